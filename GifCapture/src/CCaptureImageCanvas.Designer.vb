<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CCaptureImageCanvas
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.objVScrollBar = New System.Windows.Forms.VScrollBar
        Me.objHScrollBar = New System.Windows.Forms.HScrollBar
        Me._GuiCanvas = New CustomGUI.CGUICanvas
        Me.SuspendLayout()
        '
        'objVScrollBar
        '
        Me.objVScrollBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.objVScrollBar.Enabled = False
        Me.objVScrollBar.Location = New System.Drawing.Point(1108, 0)
        Me.objVScrollBar.Name = "objVScrollBar"
        Me.objVScrollBar.Size = New System.Drawing.Size(17, 519)
        Me.objVScrollBar.TabIndex = 10
        '
        'objHScrollBar
        '
        Me.objHScrollBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.objHScrollBar.Enabled = False
        Me.objHScrollBar.Location = New System.Drawing.Point(0, 519)
        Me.objHScrollBar.Name = "objHScrollBar"
        Me.objHScrollBar.Size = New System.Drawing.Size(1108, 18)
        Me.objHScrollBar.TabIndex = 9
        '
        '_GuiCanvas
        '
        Me._GuiCanvas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._GuiCanvas.BackColor = System.Drawing.SystemColors.ControlDark
        Me._GuiCanvas.Cursor = System.Windows.Forms.Cursors.Default
        Me._GuiCanvas.ImagePosition = New System.Drawing.Point(0, 0)
        Me._GuiCanvas.DisplayRatio = New Decimal(New Integer() {1, 0, 0, 0})
        Me._GuiCanvas.ImageSize = New System.Drawing.Size(0, 0)
        Me._GuiCanvas.DoubleBuffered = True
        Me._GuiCanvas.LayoutSuspened = False
        Me._GuiCanvas.Location = New System.Drawing.Point(0, 0)
        Me._GuiCanvas.Margin = New System.Windows.Forms.Padding(0)
        Me._GuiCanvas.Name = "_GuiCanvas"
        Me._GuiCanvas.Size = New System.Drawing.Size(1108, 519)
        Me._GuiCanvas.TabIndex = 8
        '
        'CCaptureImageCanvas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._GuiCanvas)
        Me.Controls.Add(Me.objVScrollBar)
        Me.Controls.Add(Me.objHScrollBar)
        Me.Name = "CCaptureImageCanvas"
        Me.Size = New System.Drawing.Size(1125, 537)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _GuiCanvas As CustomGUI.CGUICanvas
    Friend WithEvents objVScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents objHScrollBar As System.Windows.Forms.HScrollBar

End Class
