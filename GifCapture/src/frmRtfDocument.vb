''' <summary>
''' Shows an RTF document from the program's folder, read-only. When the file cannot be read, the
''' error message is shown and the window does not stay open.
''' </summary>
Public Class frmRtfDocument

    ''' <summary>表示するドキュメントのファイル名（実行ファイルと同じフォルダ）</summary>
    Public Property DocumentFilename As String = ""

    ''' <summary>ファイルが開けない場合のメッセージ。{0} はファイル名</summary>
    Public Property OpenErrorMessage As String = ""

    Private Sub frmRtfDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '' 自分自身の実行ディレクトリ
        Dim strAssemblyDir As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        Try
            rtbDocument.LoadFile(IO.Path.Combine(strAssemblyDir, DocumentFilename), RichTextBoxStreamType.RichText)
        Catch ex As Exception
            MessageBox.Show(String.Format(OpenErrorMessage, DocumentFilename), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Me.Close()
        End Try

    End Sub

End Class
