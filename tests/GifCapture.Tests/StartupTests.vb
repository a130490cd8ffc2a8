''' <summary>
''' Checks how the shared program started and how its licence gate behaves. StartupTests reads what
''' the fixture recorded at start: the trial gate's message and button text, and whether the editor
''' went to the tray. LicenceGateTests starts the application a second time on the UI thread, where
''' the gate refuses a blank key, warns of a wrong one and ends when cancelled. It also opens the
''' licence dialog from the menu and checks that cancelling leaves the registry file as it was.
''' </summary>
<Collection("Program")>
Public Class StartupTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    <Fact>
    Public Sub StartsBehindTheGateInTrialIntoTheTray()
        ' Only the start of the gate text is checked: the sentence about the trial length.
        Assert.StartsWith("本製品の試用期間は30日です。", _Fx.GateMessage)
        Assert.Equal("使用開始", _Fx.GateButtonText)
        Assert.True(_Fx.StartedInTray)
        ' The fixture's tray-menu click is expected to have left the editor visible and normal.
        Assert.True(_Fx.Run(Function() _Fx.Main.Visible AndAlso _Fx.Main.WindowState = FormWindowState.Normal))
    End Sub

End Class

<Collection("Program")>
Public Class LicenceGateTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    ''' <summary>
    ''' A second start after the trial was recorded: the stored date can't be read back with the
    ''' placeholder key, so the trial counts as over.
    ''' </summary>
    <Fact>
    Public Sub AfterTheTrialABlankKeyIsRefusedAWrongKeyWarnsAndCancelEndsBeforeTheEditor()
        ' Starts True so the assertion fails if the dialog never shows.
        Dim blnBlankAccepted As Boolean = True
        Dim strWarning As String = Nothing
        ' Counts gate dialogs: the first one, and the one shown again after the warning.
        Dim intShown As Integer
        ' On the program's UI thread, as a second start: the gate cancels before any message loop.
        _Fx.Run(Sub()
                    WhenShown(Of frmLicenceDialog)(Sub(d)
                                                        intShown += 1
                                                        blnBlankAccepted = d.btnOK.Enabled
                                                        d.LicenceCode = "WRONG-KEY"
                                                        ' Watches are chained in the order the screens
                                                        ' appear: the warning for the wrong key, then the
                                                        ' reopened gate, where Button1 cancels.
                                                        WhenMessageBox(Sub(m)
                                                                           strWarning = m
                                                                           WhenShown(Of frmLicenceDialog)(Sub(again)
                                                                                                               intShown += 1
                                                                                                               again.Button1.PerformClick()
                                                                                                           End Sub)
                                                                       End Sub)
                                                        d.btnOK.PerformClick()
                                                    End Sub)
                    ' A fresh application object with no arguments; it is expected to return once
                    ' the gate is cancelled, without opening a second editor.
                    Call New GifCapture.My.MyApplication().Run(New String() {})
                End Sub)

        Assert.False(blnBlankAccepted)
        Assert.Equal("このライセンスキーは無効です。" & vbCrLf & "正しいライセンスキーを入力してください。", strWarning)
        Assert.Equal(2, intShown)
        ' Only the fixture's editor is open, so the cancelled start made no frmMain.
        Assert.Equal(1, _Fx.Run(Function() Application.OpenForms.OfType(Of frmMain)().Count()))
    End Sub

    <Fact>
    Public Sub LicenceKeyFromTheMenuOpensInMenuModeAndCancelChangesNothing()
        Dim strButton As String = Nothing
        ' A text snapshot of the Mono registry store, compared after the dialog is cancelled.
        Dim strBefore As String = RegistryText()
        _Fx.Run(Sub()
                    WhenShown(Of frmLicenceDialog)(Sub(d)
                                                        strButton = d.btnOK.Text
                                                        d.Button1.PerformClick()
                                                    End Sub)
                    _Fx.Main.objToolStripMenuItem_InputLicenceCode.PerformClick()
                End Sub)
        ' 登録 instead of 使用開始 on the same button shows that the dialog opened in menu mode.
        Assert.Equal("登録", strButton)
        Assert.Equal(strBefore, RegistryText())
    End Sub

    Private Shared Function RegistryText() As String
        ' Single throws unless the run's HOME holds exactly one Mono values.xml.
        Dim strFile As String = Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".mono", "registry"), "values.xml", SearchOption.AllDirectories).Single()
        Return File.ReadAllText(strFile)
    End Function

End Class
