<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRtfDocument
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtbDocument = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'rtbDocument
        '
        Me.rtbDocument.BackColor = System.Drawing.SystemColors.Window
        Me.rtbDocument.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbDocument.Location = New System.Drawing.Point(0, 0)
        Me.rtbDocument.Name = "rtbDocument"
        Me.rtbDocument.ReadOnly = True
        Me.rtbDocument.Size = New System.Drawing.Size(624, 441)
        Me.rtbDocument.TabIndex = 0
        Me.rtbDocument.Text = ""
        '
        'frmRtfDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.rtbDocument)
        Me.Name = "frmRtfDocument"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRtfDocument"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbDocument As System.Windows.Forms.RichTextBox
End Class
