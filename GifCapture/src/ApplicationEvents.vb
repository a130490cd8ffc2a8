Namespace My

    ' 次のイベントは MyApplication に対して利用できます:
    ' Startup: アプリケーションが開始されたとき、スタートアップ フォームが作成される前に発生します。
    Partial Friend Class MyApplication

        ''' <summary>
        ''' The licence gate runs before any form: Cancel ends the program, a trial or a licence
        ''' goes on to frmMain.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            If CLicenseGate.Gate(My.Application.Info.ProductName,
                                 CLicenseInfo.C_LICENSE_CODE,
                                 CLicenseInfo.C_LICENSE_TRIAL_DAY,
                                 CLicenseInfo.C_TEMP_FILENAME) = CLicenseGate.ELicenseApproval.ECancel Then
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace
