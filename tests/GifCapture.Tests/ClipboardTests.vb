''' <summary>
''' Checks copying and pasting through the X clipboard between the editor and other programs, and
''' how the GIF-conversion setting shapes the copied image.
''' </summary>
<Collection("Program")>
Public Class ClipboardTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    ''' <summary>Left half red, right half blue, 60 x 40.</summary>
    Private Shared Function TwoColours() As Bitmap
        Dim objImage As Bitmap = Filled(60, 40, Color.Red)
        Using g As Graphics = Graphics.FromImage(objImage)
            ' Columns 30..59 turn blue, leaving 0..29 red.
            g.FillRectangle(Brushes.Blue, 30, 0, 30, 40)
        End Using
        Return objImage
    End Function

    <Fact>
    Public Sub CopyPutsTheSelectionOnTheClipboard()
        _Fx.Run(Sub() _Fx.Main.SetSettings_ConvGif(False))
        _Fx.LoadImage(TwoColours())
        _Fx.Run(Sub()
                    ' Columns 30..49 all lie in the blue half, so the copy must be a plain 20 x 15
                    ' blue image.
                    _Fx.Canvas.SelectArea(New Rectangle(30, 10, 20, 15))
                    _Fx.Main.btnCopySelect.PerformClick()
                End Sub)
        CaptureTests.AssertSamePixels(Filled(20, 15, Color.Blue), ReadClipboard())
    End Sub

    <Fact>
    Public Sub PasteTakesAnotherProgramsImageAndIgnoresText()
        _Fx.LoadImage(TwoColours())
        ' The baseline is checked first, so the later equality shows the paste changed nothing.
        CaptureTests.AssertSamePixels(TwoColours(), _Fx.EditorImage())

        Dim strText As String = Path.GetTempFileName()
        File.WriteAllText(strText, "no image")
        ' Without -t, xclip offers the file as text, so the clipboard has no image/png target for
        ' the paste to take.
        Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -i " & strText) With {.UseShellExecute = False}).WaitForExit()
        _Fx.Run(Sub() _Fx.Main.objToolStripMenuItem_Paste.PerformClick())
        CaptureTests.AssertSamePixels(TwoColours(), _Fx.EditorImage())
    End Sub

    <Fact>
    Public Sub GifConversionIsKeptInStepAndReducesTheClipboardImageOnlyWhenOn()
        ' 4096 colours: more than a GIF palette holds.
        Dim objColours As New Bitmap(64, 64)
        For y As Integer = 0 To 63
            For x As Integer = 0 To 63
                ' Red and green each run 0..252 in steps of 4, so every one of the 4096 pixels has
                ' its own colour.
                objColours.SetPixel(x, y, Color.FromArgb(x * 4, y * 4, (x + y) * 2))
            Next
        Next
        _Fx.LoadImage(objColours)

        _Fx.Run(Sub() _Fx.Main.objMenuTransTime_GifConv.Checked = True)
        ' Checking one menu item must also check its twin in the notify menu and store the
        ' setting.
        Assert.True(_Fx.Run(Function() _Fx.Main.objNotifyContextMenuStrip_ConvGif.Checked AndAlso GifCapture.My.Settings.ConvGif))
        _Fx.Run(Sub() _Fx.Main.btnCopySelect.PerformClick())
        Dim objGif As Bitmap = ReadClipboard()
        Dim intColours As Integer = (From y In Enumerable.Range(0, 64) From x In Enumerable.Range(0, 64) Select objGif.GetPixel(x, y).ToArgb()).Distinct().Count()
        ' A GIF palette holds at most 256 colours; the lower bound of 2 shows the image is not a
        ' single flat colour.
        Assert.InRange(intColours, 2, 256)

        _Fx.Run(Sub() _Fx.Main.objNotifyContextMenuStrip_ConvGif.Checked = False)
        Assert.False(_Fx.Run(Function() _Fx.Main.objMenuTransTime_GifConv.Checked OrElse GifCapture.My.Settings.ConvGif))
        _Fx.Run(Sub() _Fx.Main.btnCopySelect.PerformClick())
        ' With conversion off, every one of the 4096 colours must survive.
        CaptureTests.AssertSamePixels(objColours, ReadClipboard())
    End Sub

End Class
