' Decides whether the application starts as licensed, as a trial, or not at all, and lets the user
' enter a license key from a menu. GateSub reads an RSA-encrypted start date and license code from
' a per-version registry key under the current user, or from a temp-folder file when that key is
' missing, and sorts the result into an ELicenseCond. It then shows frmLicenceDialog, except at
' startup with a matching stored code. Unless the user cancels, it creates missing storage and
' records an accepted code. Encrypt and Decrypt turn values into and out of Base64 ciphertext.
Imports Microsoft.Win32
Imports System
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary> ライセンスゲートクラス </summary>
Public Class CLicenseGate

    ''' <summary> ライセンスの承認状況の列挙体 </summary>
    Enum ELicenseApproval
        ''' <summary>
        ''' Set when the dialog is closed with Cancel; nothing is then written to the registry or
        ''' the temp file.
        ''' </summary>
        ECancel
        ''' <summary>
        ''' Set when the dialog is closed other than by Cancel with an entry that is empty after
        ''' trimming, whatever the trial state was.
        ''' </summary>
        ETrial
        ''' <summary>
        ''' Set at startup when the stored code matches, or when the typed key equals the expected
        ''' code exactly.
        ''' </summary>
        ELicensed
    End Enum

    ''' <summary> ライセンス条件の列挙体 </summary>
    Private Enum ELicenseCond
        ''' <summary>
        ''' Trial limited in days and the end moment has not yet passed.
        ''' </summary>
        ECanTiral
        ''' <summary>
        ''' Chosen when intTrialDay is -1, meaning no end to the trial.
        ''' </summary>
        ECanTiralForever
        ''' <summary>
        ''' Trial period has ended, or the stored start date could not be parsed.
        ''' </summary>
        EOverDate
        ''' <summary>
        ''' Chosen for intTrialDay 0 or any negative other than -1.
        ''' </summary>
        ENoTrial
        ''' <summary>
        ''' Decrypted stored code equals the expected code.
        ''' </summary>
        ELicensed
    End Enum

    ''' <summary>
    ''' Startup messages. {0} is the trial length in days and {1} the end moment, formatted as
    ''' "yyyy/M/d HH:mm".
    ''' </summary>
    Private Const C_MSG_GATE_CAN_TRIAL_USE As String = "本製品の試用期間は{0}日です。{1}まで試用できます。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_GATE_CAN_TRIAL_USE_FOREVER As String = "本製品に試用期間の制限はありません。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_GATE_OVERDATE As String = "本製品の試用期間{0}を過ぎました。" & ControlChars.CrLf & "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_GATE_NO_TRIAL As String = "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"

    ''' <summary>
    ''' Menu messages, chosen by the same ELicenseCond as the startup ones but shown with the
    ''' register button text.
    ''' </summary>
    Private Const C_MSG_MENU_LICENCED As String = "ライセンスキー入力済みです。正式ライセンスされています。"
    Private Const C_MSG_MENU_CAN_TRIAL_USE As String = "本製品の試用期間は{0}日です。{1}まで試用できます。" & ControlChars.CrLf & "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_MENU_CAN_TRIAL_USE_FOREVER As String = "本製品に試用期間の制限はありません。" & ControlChars.CrLf & "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_MENU_OVERDATE As String = "本製品の試用期間{0}を過ぎました。" & ControlChars.CrLf & "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"
    Private Const C_MSG_MENU_NO_TRIAL As String = "ライセンスキーを入力してください。" & ControlChars.CrLf & "ライセンスキーを入力すると次回からこの画面は表示されません。"

    ''' <summary>
    ''' Shown after a wrong key, after which the same dialog opens again.
    ''' </summary>
    Private Const C_MSG_FAIL_LICENSE_CODE As String = "このライセンスキーは無効です。" & ControlChars.CrLf & "正しいライセンスキーを入力してください。"

    ''' <summary>
    ''' GateSub appends the product name and the major.minor version to this head, so each
    ''' major.minor version keeps its own start date and code.
    ''' </summary>
    Private Const C_REGKEYHEAD As String = "Software\EltaNo\"
    ''' <summary>
    ''' Value holding the encrypted license code; it is written empty when the key is first created.
    ''' </summary>
    Private Const C_REGNAME_LICENCECODE As String = "cl"
    ''' <summary>
    ''' Value holding the encrypted trial start date.
    ''' </summary>
    Private Const C_REGNAME_STARTDATE As String = "ts"

    ''' <summary>
    ''' Public-only key XML handed to Encrypt for everything GateSub writes.
    ''' </summary>
    Private Const C_PUBLIC_KEY As String = "<RSAKeyValue><Modulus>pviGaWQiFy9hDDMzOXFaZHYm6mSEEKthf8n0u/u5Rlb1isuZCFXX6QWCHRnSgJ0FeZ8CATbltpZERugLCwLDTUixFBJoiVa+k32O4Csp3Ht8xh/Io/btc8hOEYz/dsn6Ae04PZhHxJISXjrK54b58l3GlH3F+vxlbD7uy5NsnxE=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
    ''' <summary>
    ''' Key XML handed to Decrypt for everything GateSub reads; if it cannot decrypt a value, that
    ''' value reads as an empty string.
    ''' </summary>
    Private Const C_PRIVATE_KEY As String = "<RSAKeyValue>PRIVATE_KEY_PLACEHOLDER</RSAKeyValue>"

    ''' <summary> OKボタンのテキスト(初期起動) </summary>
    Private Const C_OKBUTTONTEXT_INITGATE As String = "使用開始"

    ''' <summary> OKボタンのテキスト(メニュー入力) </summary>
    Private Const C_OKBUTTONTEXT_MENUINPUT As String = "登録"

    ''' <summary> ライセンス ゲート通過チェック（試用期間が有効であればパス） </summary>
    ''' <param name="strAppCaption">アプリケーションのキャプション</param>
    ''' <param name="strLicenceCode">ライセンス文字列</param>
    ''' <param name="intTrialDay">試用期間を日単位。制限期間がない場合は-1</param>
    ''' <param name="strTempFileName">代行読込ファイル名</param>
    ''' <returns>ライセンス承認区分</returns>
    ''' <remarks></remarks>
    Public Shared Function Gate(ByVal strAppCaption As String, _
                                ByVal strLicenceCode As String, _
                                ByVal intTrialDay As Integer, _
                                ByVal strTempFileName As String) As ELicenseApproval


        ' False selects startup mode, where a matching stored code returns ELicensed without any
        ' dialog.
        Return GateSub(False, _
                       strAppCaption, _
                       strLicenceCode, _
                       intTrialDay, _
                       strTempFileName)


    End Function

    ''' <summary> ライセンス入力 </summary>
    ''' <param name="strAppCaption">アプリケーションのキャプション</param>
    ''' <param name="strLicenceCode">ライセンス文字列</param>
    ''' <param name="intTrialDay">試用期間を日単位。制限期間がない場合は-1</param>
    ''' <param name="strTempFileName">代行読込ファイル名</param>
    ''' <returns>ライセンス承認区分</returns>
    ''' <remarks></remarks>
    Public Shared Function InputLicenceCode(ByVal strAppCaption As String, _
                                            ByVal strLicenceCode As String, _
                                            ByVal intTrialDay As Integer, _
                                            ByVal strTempFileName As String) As ELicenseApproval


        ' True selects menu mode, where the dialog is always shown, even when the stored code
        ' already matches.
        Return GateSub(True, _
                       strAppCaption, _
                       strLicenceCode, _
                       intTrialDay, _
                       strTempFileName)


    End Function


    ''' <summary> ライセンス ゲート通過チェック（試用期間が有効であればパス） </summary>
    ''' <param name="blnLicenceMenuInput">True:メニュー起動 False:初期起動</param>
    ''' <param name="strAppCaption">アプリケーションのキャプション</param>
    ''' <param name="strLicenceCode">ライセンス文字列</param>
    ''' <param name="intTrialDay">試用期間を日単位。制限期間がない場合は-1</param>
    ''' <param name="strTempFileName">代行読込ファイル名</param>
    ''' <returns>ライセンス承認区分</returns>
    ''' <remarks></remarks>
    Private Shared Function GateSub(ByVal blnLicenceMenuInput As Boolean, _
                                    ByVal strAppCaption As String, _
                                    ByVal strLicenceCode As String, _
                                    ByVal intTrialDay As Integer, _
                                    ByVal strTempFileName As String) As ELicenseApproval

        ' For version 2.3 the key path ends in the product name followed by "\2.3"; a new minor
        ' version therefore starts a fresh trial unless the temp file supplies the old start date.
        Dim strKeyHead As String = C_REGKEYHEAD & My.Application.Info.ProductName & "\" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        Dim objReg As RegistryKey = Nothing
        ' Fallback copy of the start date and code, read only when the registry key is absent,
        ' which lets a removed key resume from the earlier trial start.
        Dim strFilePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, strTempFileName)

        Dim strLicensedCode As String
        Dim strStartDate As String

        Dim enuLicenseCond As ELicenseCond
        Dim enuLicenseApproval As ELicenseApproval
        Dim dtmStartDate As Date
        Dim dtmTrialEnd As Date
        Dim blnTryParse As Boolean

        ' The Try/Finally exists so that the registry key opened or created below is closed on
        ' every path, including exceptions.
        Try

            '======================================
            'レジストリキー有無判定
            '======================================
            objReg = My.Computer.Registry.CurrentUser.OpenSubKey(strKeyHead, RegistryKeyPermissionCheck.ReadWriteSubTree)

            '======================================
            'レジストリキーがない場合
            '======================================
            If objReg Is Nothing Then

                '初期値
                strStartDate = DateTime.Now.ToString
                ' With neither registry key nor file, the trial starts now and no code is held.
                strLicensedCode = ""

                '指定パスにファイルがあればそれを読込
                If System.IO.File.Exists(strFilePath) Then
                    ' The file holds the encrypted start date on its first line and the encrypted
                    ' code on its second, the layout written near the end of this method.
                    Dim strReadBuffer As String = My.Computer.FileSystem.ReadAllText(strFilePath)
                    ' Each piece is decrypted on its own; one that fails to decrypt gives an empty
                    ' string and leaves the other value usable.
                    Dim strs() As String = strReadBuffer.Split(ControlChars.CrLf)
                    If strs.Length >= 1 Then
                        strStartDate = Decrypt(strs(0), C_PRIVATE_KEY)
                    End If
                    If strs.Length >= 2 Then
                        strLicensedCode = Decrypt(strs(1), C_PRIVATE_KEY)
                    End If
                End If

                'レジストリキーがある場合
            Else

                ' Absent or undecryptable values come back as empty strings from Decrypt; an
                ' unreadable start date then ends up as EOverDate below.
                strLicensedCode = Decrypt(CStr(objReg.GetValue(C_REGNAME_LICENCECODE)), C_PRIVATE_KEY)
                strStartDate = Decrypt(CStr(objReg.GetValue(C_REGNAME_STARTDATE)), C_PRIVATE_KEY)

            End If

            '======================================
            'ライセンス期間・ライセンス状況の判定
            '======================================
            'ライセンス済みか？
            If strLicensedCode = strLicenceCode Then
                ' Checked before the trial branches, so a stored matching code wins even with
                ' intTrialDay 0.
                enuLicenseCond = ELicenseCond.ELicensed
                '期間制限がない試用かを判定
            ElseIf intTrialDay = -1 Then
                ' Tested before the "<= 0" branch because -1 would otherwise be read as "no
                ' trial".
                enuLicenseCond = ELicenseCond.ECanTiralForever
                '試用がない場合
            ElseIf intTrialDay <= 0 Then
                enuLicenseCond = ELicenseCond.ENoTrial
            Else
                '===========================================
                '試用期間の判定
                ' 検証日付 <= (開始日付 + 試用期間) であれば試用可能
                ' *検証日付は システムから獲得した日付
                ' *開始日付は 初めてインストールされたとき
                ' *試用期間は 制限された試用期間(日)
                '===========================================
                blnTryParse = DateTime.TryParse(strStartDate, dtmStartDate)
                ' A start date that does not parse in the current culture is treated as an expired
                ' trial rather than granting a new one.
                If blnTryParse = False Then
                    enuLicenseCond = ELicenseCond.EOverDate
                Else
                    ' With intTrialDay 30, the end is the start plus 30 days at the same time of
                    ' day; the check is inclusive, so running at exactly that moment is still in
                    ' trial.
                    dtmTrialEnd = dtmStartDate.AddDays(intTrialDay)
                    If DateTime.Now <= dtmTrialEnd Then
                        enuLicenseCond = ELicenseCond.ECanTiral
                    Else
                        enuLicenseCond = ELicenseCond.EOverDate
                    End If
                End If
            End If

            '======================================
            'ライセンス承認区分の判定
            '======================================
            enuLicenseApproval = ELicenseApproval.ECancel

            ' Only this branch skips the dialog; every other case, including a licensed user in
            ' menu mode, shows it.
            If enuLicenseCond = ELicenseCond.ELicensed And blnLicenceMenuInput = False Then

                '-----------------------------------------
                '承認済みであり入力操作でない場合はライセンス済みを返す
                '-----------------------------------------
                enuLicenseApproval = ELicenseApproval.ELicensed

            Else

                '======================================
                'ライセンスダイアログ
                '======================================
                Dim objLicenceDialog As frmLicenceDialog
                Dim objDR As DialogResult

                '-----------------------------------------
                'ダイアログ取得
                '-----------------------------------------
                objLicenceDialog = New frmLicenceDialog
                ' The entry box always starts empty; a stored key is never shown back to the user.
                objLicenceDialog.LicenceCode = ""
                objLicenceDialog.Caption = strAppCaption

                '-----------------------------------------
                '入力か？
                '-----------------------------------------
                If blnLicenceMenuInput Then
                    'ダイアログの設定
                    objLicenceDialog.OKButtonText = C_OKBUTTONTEXT_MENUINPUT
                    '承認済みの場合
                    If enuLicenseCond = ELicenseCond.ELicensed Then
                        ' In menu mode a matching code gives the dialog its licensed message and
                        ' flag instead of a MustLicense setting.
                        objLicenceDialog.Message = C_MSG_MENU_LICENCED
                        objLicenceDialog.Licensed = True
                    Else
                        ' Every unlicensed case in menu mode sets MustLicense to True, unlike
                        ' startup, where only two cases do.
                        Select Case enuLicenseCond
                            Case ELicenseCond.ECanTiral
                                ' dtmTrialEnd is only computed in the dated-trial branch above,
                                ' which is where ECanTiral comes from.
                                objLicenceDialog.Message = String.Format(C_MSG_MENU_CAN_TRIAL_USE, intTrialDay.ToString, dtmTrialEnd.ToString("yyyy/M/d HH:mm"))
                                objLicenceDialog.MustLicense = True
                            Case ELicenseCond.ECanTiralForever
                                objLicenceDialog.Message = C_MSG_MENU_CAN_TRIAL_USE_FOREVER
                                objLicenceDialog.MustLicense = True
                            Case ELicenseCond.EOverDate
                                objLicenceDialog.Message = String.Format(C_MSG_MENU_OVERDATE, dtmTrialEnd.ToString("yyyy/M/d HH:mm"))
                                objLicenceDialog.MustLicense = True
                            Case ELicenseCond.ENoTrial
                                objLicenceDialog.Message = C_MSG_MENU_NO_TRIAL
                                objLicenceDialog.MustLicense = True
                        End Select
                    End If
                Else
                    'ダイアログの設定
                    objLicenceDialog.OKButtonText = C_OKBUTTONTEXT_INITGATE
                    ' At startup MustLicense is False only while a trial remains (dated or
                    ' unlimited); an ended or absent trial sets it True.
                    Select Case enuLicenseCond
                        Case ELicenseCond.ECanTiral
                            objLicenceDialog.Message = String.Format(C_MSG_GATE_CAN_TRIAL_USE, intTrialDay.ToString, dtmTrialEnd.ToString("yyyy/M/d HH:mm"))
                            objLicenceDialog.MustLicense = False

                        Case ELicenseCond.ECanTiralForever
                            objLicenceDialog.Message = C_MSG_GATE_CAN_TRIAL_USE_FOREVER
                            objLicenceDialog.MustLicense = False

                        Case ELicenseCond.EOverDate
                            objLicenceDialog.Message = String.Format(C_MSG_GATE_OVERDATE, dtmTrialEnd.ToString("yyyy/M/d HH:mm"))
                            objLicenceDialog.MustLicense = True

                        Case ELicenseCond.ENoTrial
                            objLicenceDialog.Message = C_MSG_GATE_NO_TRIAL
                            objLicenceDialog.MustLicense = True

                    End Select
                End If

                ' Repeats until Cancel, an empty entry or the exact expected code; any other entry
                ' shows the error box and reopens the same dialog instance.
                Do
                    objDR = objLicenceDialog.ShowDialog()

                    '-----------------------------------------
                    'キャンセル
                    '-----------------------------------------
                    If objDR = Windows.Forms.DialogResult.Cancel Then
                        enuLicenseApproval = ELicenseApproval.ECancel
                        Exit Do
                    End If

                    '-----------------------------------------
                    '空欄
                    '-----------------------------------------
                    If objLicenceDialog.LicenceCode.Trim = "" Then
                        enuLicenseApproval = ELicenseApproval.ETrial
                        Exit Do
                    End If

                    '-----------------------------------------
                    'ライセンスコードの判定
                    '-----------------------------------------
                    If objLicenceDialog.LicenceCode = strLicenceCode Then
                        enuLicenseApproval = ELicenseApproval.ELicensed
                        Exit Do
                    End If

                    '-----------------------------------------
                    '鍵がちがう旨のメッセージ
                    '-----------------------------------------
                    MessageBox.Show(C_MSG_FAIL_LICENSE_CODE, strAppCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Loop

            End If

            '======================================
            'レジストリキー書込
            '======================================
            If enuLicenseApproval <> ELicenseApproval.ECancel Then

                'レジストリ新規作成
                If objReg Is Nothing Then
                    ' Creating the key records the start date that decided this run, either the
                    ' current moment or the one read from the temp file, with an empty code.
                    Try
                        ' Errors here are swallowed; if objReg stays Nothing, the SetValue further
                        ' down throws and that Try swallows it as well.
                        objReg = My.Computer.Registry.CurrentUser.CreateSubKey(strKeyHead, RegistryKeyPermissionCheck.ReadWriteSubTree)
                        objReg.SetValue(C_REGNAME_STARTDATE, Encrypt(strStartDate, C_PUBLIC_KEY), RegistryValueKind.String)
                        objReg.SetValue(C_REGNAME_LICENCECODE, "", RegistryValueKind.String)
                    Catch ex As Exception
                        '取得できない
                    End Try
                End If

                '承認済みの場合にはライセンス済みとする
                If enuLicenseApproval = ELicenseApproval.ELicensed Then
                    Try
                        ' Only an accepted code is written; a trial run keeps whatever code was
                        ' already stored.
                        objReg.SetValue(C_REGNAME_LICENCECODE, Encrypt(strLicenceCode, C_PUBLIC_KEY), RegistryValueKind.String)
                    Catch ex As Exception
                        '取得できない
                    End Try
                End If

                'ファイルに書き込み
                If System.IO.File.Exists(strFilePath) = False Then
                    Dim strWrite As String
                    ' Line one is the encrypted start date, then CrLf, then the encrypted code or
                    ' nothing; the reading branch above expects this order.
                    strWrite = Encrypt(strStartDate, C_PUBLIC_KEY) & vbCrLf
                    If enuLicenseApproval = ELicenseApproval.ELicensed Then
                        strWrite &= Encrypt(strLicenceCode, C_PUBLIC_KEY)
                    Else
                        strWrite &= ""
                    End If
                    Try
                        My.Computer.FileSystem.WriteAllText(strFilePath, strWrite, False)
                    Catch ex As Exception

                    End Try
                End If

            End If

        Finally

            ' objReg is Nothing when the key was absent and could not be created.
            If objReg IsNot Nothing Then
                Try
                    objReg.Close()
                Catch ex As Exception
                    '取得できない
                End Try
            End If

        End Try

        '------------------------------
        '返り値の設定
        '------------------------------
        Return enuLicenseApproval

    End Function


    ''' <summary> キー生成 </summary>
    ''' <param name="strPublicKey">暗号化キー（公開鍵）</param>
    ''' <param name="strPrivateKey">復号化キー（秘密鍵）</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateKeys(ByRef strPublicKey As String, ByRef strPrivateKey As String)
        ' Generates a new key pair in memory; the False/True arguments decide whether the private
        ' parameters are included in the XML.
        Dim objRSA As New RSACryptoServiceProvider()

        '公開鍵と秘密鍵をXML形式で取得する
        strPublicKey = objRSA.ToXmlString(False)
        strPrivateKey = objRSA.ToXmlString(True)

    End Sub


    ''' <summary> 暗号化 </summary>
    ''' <param name="strText">暗号化する文字列</param>
    ''' <param name="strPublicKey">暗号化キー（公開鍵）</param>
    ''' <returns>暗号化された文字列（Base64）</returns>
    ''' <remarks></remarks>
    Private Shared Function Encrypt(ByVal strText As String, _
                                    ByVal strPublicKey As String) As String
        ' Any failure, such as unusable key XML or text too long for one RSA block, yields an
        ' empty string instead of an exception.
        Dim result As String

        Try
            Dim bytesEncrypted As Byte()

            '暗号化する
            Dim rsa As New RSACryptoServiceProvider()
            ' Loading key XML replaces the random key the provider would otherwise create for
            ' itself.
            rsa.FromXmlString(strPublicKey)

            '文字列をバイト型配列にする
            Dim bytesData As Byte() = System.Text.Encoding.UTF8.GetBytes(strText)

            ' False selects PKCS#1 v1.5 padding; Decrypt uses the same setting, so the two must
            ' stay in step.
            bytesEncrypted = rsa.Encrypt(bytesData, False)

            '暗号化された文字列をBase64で返す
            result = Convert.ToBase64String(bytesEncrypted)
        Catch ex As Exception
            'キーが無効なとき、暗号化に失敗したとき
            result = ""
        End Try

        Return result
    End Function


    ''' <summary> 復号化 </summary>
    ''' <param name="strEncryptedString">暗号化された文字列</param>
    ''' <param name="strPrivateKey">復号化キー（秘密鍵）</param>
    ''' <returns>復号化された文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function Decrypt(ByVal strEncryptedString As String, ByVal strPrivateKey As String) As String
        ' Any failure, such as unusable key XML, malformed Base64 or a wrong key, yields an empty
        ' string instead of an exception.
        Dim result As String

        Try
            Dim bytesDecrypted As Byte()

            '復号化する
            Dim rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(strPrivateKey)

            'Base64で文字列をバイト型配列に戻す
            Dim bytesEncrypted As Byte() = Convert.FromBase64String(strEncryptedString)

            ' Decrypting needs the private parameters in the loaded XML; public-only XML makes
            ' this call throw.
            bytesDecrypted = rsa.Decrypt(bytesEncrypted, False)

            '復号化された文字列を取得する
            result = Encoding.UTF8.GetString(bytesDecrypted)
        Catch ex As Exception
            'キーやBase64文字列が無効なとき、復号化に失敗したとき
            result = ""
        End Try

        Return result
    End Function


End Class
