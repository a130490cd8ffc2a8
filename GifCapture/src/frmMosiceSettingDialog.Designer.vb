<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMosiceSettingDialog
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblBlockWidth = New System.Windows.Forms.Label()
        Me.txtBlockWidth = New System.Windows.Forms.TextBox()
        Me.lblBlockHeight = New System.Windows.Forms.Label()
        Me.txtBlockHeight = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(162, 80)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'lblBlockWidth
        '
        Me.lblBlockWidth.AutoSize = True
        Me.lblBlockWidth.Location = New System.Drawing.Point(12, 15)
        Me.lblBlockWidth.Name = "lblBlockWidth"
        Me.lblBlockWidth.Size = New System.Drawing.Size(0, 12)
        Me.lblBlockWidth.TabIndex = 0
        '
        'txtBlockWidth
        '
        Me.txtBlockWidth.Location = New System.Drawing.Point(190, 12)
        Me.txtBlockWidth.Name = "txtBlockWidth"
        Me.txtBlockWidth.Size = New System.Drawing.Size(76, 19)
        Me.txtBlockWidth.TabIndex = 1
        '
        'lblBlockHeight
        '
        Me.lblBlockHeight.AutoSize = True
        Me.lblBlockHeight.Location = New System.Drawing.Point(12, 43)
        Me.lblBlockHeight.Name = "lblBlockHeight"
        Me.lblBlockHeight.Size = New System.Drawing.Size(0, 12)
        Me.lblBlockHeight.TabIndex = 2
        '
        'txtBlockHeight
        '
        Me.txtBlockHeight.Location = New System.Drawing.Point(190, 40)
        Me.txtBlockHeight.Name = "txtBlockHeight"
        Me.txtBlockHeight.Size = New System.Drawing.Size(76, 19)
        Me.txtBlockHeight.TabIndex = 3
        '
        'frmMosiceSettingDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(320, 118)
        Me.Controls.Add(Me.txtBlockHeight)
        Me.Controls.Add(Me.lblBlockHeight)
        Me.Controls.Add(Me.txtBlockWidth)
        Me.Controls.Add(Me.lblBlockWidth)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMosiceSettingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmMosiceSettingDialog"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblBlockWidth As System.Windows.Forms.Label
    Friend WithEvents txtBlockWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblBlockHeight As System.Windows.Forms.Label
    Friend WithEvents txtBlockHeight As System.Windows.Forms.TextBox
End Class
