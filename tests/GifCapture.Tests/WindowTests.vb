''' <summary>
''' Checks where the editor window goes. The global ctrl+shift+Print hotkey, the minimise button and
''' a close request each send it to the tray without disposing it, and the tray menu's open item
''' brings it back. A second frmMain shown in the same program must warn that its hotkeys are taken.
''' Its shutdown item must dispose it and write the settings to user.config.
''' </summary>
<Collection("Program")>
Public Class WindowTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    Private Sub WaitForState(ByVal objState As FormWindowState)
        ' The state's name goes into the timeout message.
        _Fx.WaitFor(Function() _Fx.Main.WindowState = objState, objState.ToString())
    End Sub

    <Fact>
    Public Sub CtrlShiftPrtScnCloseAndTheCloseButtonGoToTheTrayAndTheTrayMenuBringsItBack()
        ' Sent to the X display through xdotool so it arrives as a real hotkey; pressing the same
        ' keys again brings the editor back.
        Shell("xdotool", "key ctrl+shift+Print")
        WaitForState(FormWindowState.Minimized)
        Shell("xdotool", "key ctrl+shift+Print")
        WaitForState(FormWindowState.Normal)

        _Fx.Run(Sub() _Fx.Main.btnMinimaize.PerformClick())
        WaitForState(FormWindowState.Minimized)
        _Fx.Run(Sub() _Fx.Main.objNotifyContextMenuStrip_OpenForm.PerformClick())
        WaitForState(FormWindowState.Normal)

        _Fx.Run(Sub() _Fx.Main.Close())
        WaitForState(FormWindowState.Minimized)
        Assert.False(_Fx.Run(Function() _Fx.Main.IsDisposed))
        _Fx.Run(Sub() _Fx.Main.objNotifyContextMenuStrip_OpenForm.PerformClick())
        WaitForState(FormWindowState.Normal)
    End Sub

    ''' <summary>
    ''' A second editor: its hotkeys are taken by the first, as with a second running copy. Ending it
    ''' closes it and saves the settings.
    ''' </summary>
    <Fact>
    Public Sub ASecondCopyWarnsOfItsHotkeysAndEndingItSavesTheSettings()
        Dim strWarning As String = Nothing
        Dim objSecond As frmMain = _Fx.Run(Function()
                                               ' Set before the form is created, since the warning
                                               ' can appear while it is built or shown.
                                               WhenMessageBox(Sub(m) strWarning = m)
                                               Dim f As New frmMain()
                                               f.Show()
                                               Return f
                                           End Function)
        Assert.Equal("ホットキーの登録に失敗しました。", strWarning)

        _Fx.Run(Sub()
                    ' A marker value to look for in the saved file; it is put back to 20 at the
                    ' end.
                    GifCapture.My.Settings.MaxUndoCount = 42
                    objSecond.objToolStripMenuItem_Shutdown.PerformClick()
                End Sub)
        Assert.True(_Fx.Run(Function() objSecond.IsDisposed))
        ' Single throws unless the run's HOME holds exactly one user.config.
        Dim strConfig As String = Directory.GetFiles(Environment.GetEnvironmentVariable("HOME"), "user.config", SearchOption.AllDirectories).Single()
        Assert.Contains("<value>42</value>", File.ReadAllText(strConfig))
        _Fx.Run(Sub() GifCapture.My.Settings.MaxUndoCount = 20)
    End Sub

End Class
