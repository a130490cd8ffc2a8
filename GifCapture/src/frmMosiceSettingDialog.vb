''' <summary>
''' Edits the MosicBlockWidth and MosicBlockHeight settings. On load the stored values appear in the
''' text boxes. OK parses each as a whole number and checks it against its CConst minimum and
''' maximum, width first; the first failure shows that field's error and keeps the dialog open,
''' saving neither value. Only when both pass are the settings written and DialogResult set to OK.
''' Cancel closes with DialogResult Cancel and leaves the settings unchanged.
''' </summary>
Public Class frmMosiceSettingDialog

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim intBlockWidth As Integer
        Dim intBlockHeight As Integer

        ' Each size must be a whole number in its range; otherwise the dialog stays open.
        If Integer.TryParse(txtBlockWidth.Text, intBlockWidth) = False OrElse
           intBlockWidth < CConst.MOSIC_BLOCK_WIDTH_MIN Or intBlockWidth > CConst.MOSIC_BLOCK_WIDTH_MAX Then
            MessageBox.Show(CConst.MOSIC_ERROR_WIDTH, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If Integer.TryParse(txtBlockHeight.Text, intBlockHeight) = False OrElse
           intBlockHeight < CConst.MOSIC_BLOCK_HEIGHT_MIN Or intBlockHeight > CConst.MOSIC_BLOCK_HEIGHT_MAX Then
            MessageBox.Show(CConst.MOSIC_ERROR_HEIGHT, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        My.Settings.MosicBlockWidth = intBlockWidth
        My.Settings.MosicBlockHeight = intBlockHeight
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmMosiceSettingDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblBlockWidth.Text = CConst.MOSICE_TEXT_MSG_WIDTH
        lblBlockHeight.Text = CConst.MOSICE_TEXT_MSG_HEIGHT
        txtBlockWidth.Text = My.Settings.MosicBlockWidth.ToString
        txtBlockHeight.Text = My.Settings.MosicBlockHeight.ToString
    End Sub
End Class
