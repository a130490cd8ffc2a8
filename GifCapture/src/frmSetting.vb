''' <summary>
''' Loads three user settings into the controls on Load and writes them back only when OK passes the
''' undo-count checks, while Cancel closes without writing anything. The outcome is reported through
''' DialogResult, so a caller showing the form modally can tell whether settings changed.
''' </summary>
Public Class frmSetting

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim MaxUndoCount As Integer

        ' Empty or non-numeric text fails parsing, and the dialog stays open with nothing saved.
        If Integer.TryParse(txtMaxUndoCount.Text, MaxUndoCount) = False Then
            MessageBox.Show(CConst.UNDO_MAX_COUNT_ERROR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Both bounds are inclusive, so a value equal to either limit is accepted.
        If MaxUndoCount < CConst.UNDO_MAX_COUNT_MIN Or MaxUndoCount > CConst.UNDO_MAX_COUNT_MAX Then
            MessageBox.Show(CConst.UNDO_MAX_COUNT_ERROR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Settings are written only after both checks pass, so a rejected entry leaves every
        ' stored value unchanged.
        My.Settings.MaxUndoCount = MaxUndoCount
        My.Settings.ConvGif = chkConvGif.Checked
        My.Settings.CaptureTimeZoomAll = chkCaptureTimeZoomAll.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtMaxUndoCount.Text = My.Settings.MaxUndoCount.ToString
        chkConvGif.Checked = My.Settings.ConvGif
        chkCaptureTimeZoomAll.Checked = My.Settings.CaptureTimeZoomAll
    End Sub
End Class
