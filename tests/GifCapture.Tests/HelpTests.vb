''' <summary>
''' Exercises the Help menu: the key-help window loaded from an RTF file beside the assembly, the
''' user manual handed to the desktop opener, and the About box. The missing-file and failing-opener
''' cases rename the file or change the environment and put it back in a Finally, so later tests see
''' the normal setup.
''' </summary>
<Collection("Program")>
Public Class HelpTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    <Fact>
    Public Sub KeyHelpShowsItsDocumentAndAMissingFileItsMessage()
        Dim objHelp As frmRtfDocument = _Fx.Run(Function()
                                                    _Fx.Main.objToolStripMenuItem_KeyAssignHelp.PerformClick()
                                                    ' Single fails unless the click opened exactly one
                                                    ' help window.
                                                    Return Application.OpenForms.OfType(Of frmRtfDocument)().Single()
                                                End Function)
        Assert.Contains("[Ctrl]+マウスホイール", _Fx.Run(Function() objHelp.rtbDocument.Text))
        _Fx.Run(Sub() objHelp.Close())

        Dim strDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        ' Renamed rather than deleted so the Finally can put it back.
        File.Move(Path.Combine(strDir, "キー操作.rtf"), Path.Combine(strDir, "キー操作.rtf.bak"))
        Try
            Dim strMessage As String = Nothing
            _Fx.Run(Sub()
                        WhenMessageBox(Sub(m) strMessage = m)
                        _Fx.Main.objToolStripMenuItem_KeyAssignHelp.PerformClick()
                    End Sub)
            _Fx.WaitFor(Function() strMessage IsNot Nothing, "the message")
            ' frmRtfDocument puts the file name into OpenErrorMessage's {0}, shows the message and
            ' closes itself from Load.
            Assert.Equal("キー操作ヘルプファイル""キー操作.rtf""が見つかりません。", strMessage)
            Assert.Empty(_Fx.Run(Function() Application.OpenForms.OfType(Of frmRtfDocument)().Where(Function(f) f.Visible).ToList()))
        Finally
            File.Move(Path.Combine(strDir, "キー操作.rtf.bak"), Path.Combine(strDir, "キー操作.rtf"))
        End Try
    End Sub

    ''' <summary>The desktop's opener is a script on PATH that records what it was handed.</summary>
    <Fact>
    Public Sub UserManualGoesToTheDesktopOpenerAndWithoutOneOrAViewerShowsTheMessage()
        Dim strBin As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "opener")).FullName
        Dim strOpened As String = Path.Combine(strBin, "opened")
        ' The script writes its first argument to "opened" and exits with OPENER_EXIT, or 0 when
        ' that is unset; the quotes put round the file name reach it as one argument.
        File.WriteAllText(Path.Combine(strBin, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & strOpened & """" & vbLf & "exit ${OPENER_EXIT:-0}" & vbLf)
        ' Without the execute bit the script could not be started.
        Shell("chmod", "+x " & Path.Combine(strBin, "xdg-open"))
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Returns the message shown while the menu item runs, or Nothing; each call disposes its
        ' watch so no call catches another's message.
        Dim OpenManual As Func(Of String) = Function()
                                                Dim strMessage As String = Nothing
                                                _Fx.Run(Sub()
                                                            Using objWatch As IDisposable = WhenMessageBox(Sub(m) strMessage = m)
                                                                _Fx.Main.objToolStripMenuItem_Usermanual.PerformClick()
                                                            End Using
                                                        End Sub)
                                                Return strMessage
                                            End Function
        Dim strCannotOpen As String = "取扱説明書が開けません。PDF閲覧するソフトがインストールされていないか、取扱説明書ファイル ""GifCapture取扱説明書.pdf"" が見つかりません。"
        Try
            ' Put in front of PATH so this script is found before any real xdg-open.
            Environment.SetEnvironmentVariable("PATH", strBin & ":" & strPath)
            Assert.Null(OpenManual())
            ' The opener must be handed the full path of the manual beside the assembly.
            Assert.Equal(Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "GifCapture取扱説明書.pdf"), File.ReadAllText(strOpened))

            ' xdg-open with no viewer for PDF ends with 3; then no xdg-open at all.
            Environment.SetEnvironmentVariable("OPENER_EXIT", "3")
            ' The script inherits OPENER_EXIT and exits 3 at once, well inside the one second
            ' frmMain's Process.Start waits for a quick failure, so the message appears.
            Assert.Equal(strCannotOpen, OpenManual())
            ' A PATH with no xdg-open makes starting it fail, which must give the same message.
            Environment.SetEnvironmentVariable("PATH", Path.Combine(strBin, "none"))
            Assert.Equal(strCannotOpen, OpenManual())
        Finally
            Environment.SetEnvironmentVariable("PATH", strPath)
            Environment.SetEnvironmentVariable("OPENER_EXIT", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub VersionInformationShowsTheProductAndItsVersion()
        Dim strProduct As String = Nothing
        Dim strVersion As String = Nothing
        _Fx.Run(Sub()
                    ' When the About box is shown its two labels are read, then OK closes it.
                    WhenShown(Of AboutBox)(Sub(f)
                                               strProduct = f.LabelProductName.Text
                                               strVersion = f.LabelVersion.Text
                                               f.OKButton.PerformClick()
                                           End Sub)
                    _Fx.Main.objToolStripMenuItem_Version.PerformClick()
                End Sub)
        Assert.Equal("GifCapture", strProduct)
        Assert.Equal("バージョン 1.0.0.0", strVersion)
    End Sub

End Class
