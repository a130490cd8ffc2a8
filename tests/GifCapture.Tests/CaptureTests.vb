''' <summary>
''' Drives the running program's capture hotkeys with real X key presses through xdotool and reads
''' the result back from the editor canvas and the X clipboard; CDrawProc is also driven directly.
''' Every test shares ProgramFixture through the "Program" collection, whose tests xUnit runs one at
''' a time. The tests that open a window close it in a Finally, so the next capture sees the desktop
''' as before. AssertSamePixels is the comparison the other test classes also call.
''' </summary>
<Collection("Program")>
Public Class CaptureTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
        ' xUnit builds a new instance for each test, so GIF conversion is switched off before
        ' every one; with it on, the clipboard image would be reduced to a palette and the exact
        ' pixel checks would fail.
        _Fx.Run(Sub() _Fx.Main.SetSettings_ConvGif(False))
    End Sub

    <Fact>
    Public Sub PrtScnCapturesTheWholeDesktopIntoTheEditorAndTheClipboard()
        Dim objWindow As Form = _Fx.ShowWindow(New Rectangle(100, 700, 300, 200), Color.Red)
        Try
            _Fx.PressAndWaitForImage("Print")
            Dim objImage As Bitmap = _Fx.Run(Function() New Bitmap(_Fx.Canvas.GUIBitmapImage.DisplayImage))

            Assert.Equal(SystemInformation.VirtualScreen.Size, objImage.Size)
            ' (250, 800) lies within the window's 100..399 by 700..899, so a whole-desktop capture
            ' must show red there.
            Assert.Equal(Color.Red.ToArgb(), objImage.GetPixel(250, 800).ToArgb())
            Assert.Equal(CCaptureImageCanvas.EEditMode.ENormal, _Fx.Run(Function() _Fx.Canvas.EditMode))
            AssertSamePixels(objImage, ReadClipboard())
        Finally
            _Fx.Run(Sub() objWindow.Close())
        End Try
    End Sub

    <Fact>
    Public Sub CtrlPrtScnSelectsTheActiveWindowAndCopiesItsImage()
        Dim objBounds As New Rectangle(120, 680, 240, 160)
        Dim objWindow As Form = _Fx.ShowWindow(objBounds, Color.Blue)
        Try
            _Fx.PressAndWaitForImage("ctrl+Print")

            Assert.Equal(CCaptureImageCanvas.EEditMode.ESelected, _Fx.Run(Function() _Fx.Canvas.EditMode))
            ' The selection equals the window bounds exactly, so the clipboard must hold a plain
            ' 240 x 160 blue image.
            Assert.Equal(objBounds, _Fx.Run(Function() _Fx.Canvas.SelectRange))
            AssertSamePixels(Filled(objBounds.Width, objBounds.Height, Color.Blue), ReadClipboard())
        Finally
            _Fx.Run(Sub() objWindow.Close())
        End Try
    End Sub

    <Fact>
    Public Sub AHotkeyCaptureThatFailsShowsItsMessage()
        ' Without xclip on PATH, the capture can't go to the clipboard.
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Dim strMessage As String = Nothing
        ' The watch is in place before the key is sent, so a message shown at once is not missed.
        Dim objWatch As IDisposable = _Fx.Run(Function() WhenMessageBox(Sub(m) strMessage = m))
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Path.GetTempPath(), "none"))
        Try
            ' The key goes through the X server, so the program's own hotkey handling runs.
            Shell("/usr/bin/xdotool", "key Print")
            _Fx.WaitFor(Function() strMessage IsNot Nothing, "the capture's message")
        Finally
            ' Restored before the assertion, so a failing assertion cannot leave later tests
            ' without xclip.
            Environment.SetEnvironmentVariable("PATH", strPath)
            _Fx.Run(Sub() objWatch.Dispose())
        End Try
        Assert.Contains("xclip", strMessage)
    End Sub

    <Fact>
    Public Sub DrawProcCapturesTheSelectedWindowOrAfterUnSelectTheDesktop()
        Dim objBounds As New Rectangle(700, 700, 120, 90)
        Dim objWindow As Form = _Fx.ShowWindow(objBounds, Color.Lime)
        Try
            Dim objDraw As CGDIDraw.CDrawProc = _Fx.Run(Function() New CGDIDraw.CDrawProc())
            _Fx.Run(Sub()
                        ' (750, 750) lies inside the lime window, which covers 700..819 by
                        ' 700..789.
                        objDraw.SelectWindows(750, 750)
                        objDraw.DrawWindowsSelectingRect(True)
                        objDraw.DrawWindowsSelectingRect(False)
                    End Sub)
            ' The outline is gone once the window has repainted.
            Threading.Thread.Sleep(500)
            AssertSamePixels(Filled(objBounds.Width, objBounds.Height, Color.Lime), _Fx.Run(Function() objDraw.Capture()))

            _Fx.Run(Sub()
                        objDraw.UnSelect()
                        objDraw.RefreshDesktop()
                    End Sub)
            Assert.Equal(SystemInformation.VirtualScreen.Size, _Fx.Run(Function() objDraw.Capture()).Size)
            objDraw.Dispose()
        Finally
            _Fx.Run(Sub() objWindow.Close())
        End Try
    End Sub

    Public Shared Sub AssertSamePixels(ByVal objExpected As Bitmap, ByVal objActual As Bitmap)
        Assert.NotNull(objActual)
        Assert.Equal(objExpected.Size, objActual.Size)
        ' Every third pixel in each direction is compared: a 240 x 160 image gives 80 x 54 = 4320
        ' checks. The null and size checks come first, so GetPixel never leaves the actual image's
        ' bounds.
        For y As Integer = 0 To objExpected.Height - 1 Step 3
            For x As Integer = 0 To objExpected.Width - 1 Step 3
                Assert.Equal(objExpected.GetPixel(x, y).ToArgb(), objActual.GetPixel(x, y).ToArgb())
            Next
        Next
    End Sub

End Class
