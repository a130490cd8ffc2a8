''' <summary>
''' Opens and saves image files through the program's file menu, with each file dialog answered by
''' WhenFileDialog, and checks the messages for a file that cannot be read and for an extension with
''' no supported format.
''' </summary>
<Collection("Program")>
Public Class FileTests

    Private ReadOnly _Fx As ProgramFixture
    ''' <summary>
    ''' A new GUID per test instance gives each test its own folder, so files from one test never
    ''' meet another's.
    ''' </summary>
    Private ReadOnly _Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
        Directory.CreateDirectory(_Dir)
    End Sub

    <Fact>
    Public Sub OpenShowsAnImageFileAndAnUnreadableFileItsMessage()
        Dim strPng As String = Path.Combine(_Dir, "green.png")
        Filled(40, 30, Color.Green).Save(strPng, Imaging.ImageFormat.Png)
        _Fx.Run(Sub()
                    WhenFileDialog(strPng)
                    _Fx.Main.objToolStripMenuItem_FileOpen.PerformClick()
                End Sub)
        CaptureTests.AssertSamePixels(Filled(40, 30, Color.Green), _Fx.EditorImage())

        Dim strBad As String = Path.Combine(_Dir, "broken.bmp")
        ' Text under a .bmp name: the extension looks like an image, the content cannot be read as
        ' one.
        File.WriteAllText(strBad, "not an image")
        Dim strMessage As String = Nothing
        _Fx.Run(Sub()
                    WhenFileDialog(strBad)
                    WhenMessageBox(Sub(m) strMessage = m)
                    _Fx.Main.objToolStripMenuItem_FileOpen.PerformClick()
                End Sub)
        Assert.Equal(String.Format("画像ファイル ""{0}"" が開けません。", strBad), strMessage)
        ' The failed open must leave the 40 x 30 image shown before it.
        Assert.Equal(New Size(40, 30), _Fx.Run(Function() _Fx.Canvas.DisplaySize))
    End Sub

    <Fact>
    Public Sub SaveAsPicksTheFormatByExtensionAndRefusesAnUnknownOne()
        _Fx.LoadImage(Filled(50, 20, Color.Orange))

        ' The extension is upper case, and the file must still come out as PNG.
        Dim strPng As String = Path.Combine(_Dir, "shot.PNG")
        _Fx.Run(Sub()
                    _Fx.Main.objSaveFileDialog_SaveAsImage.FilterIndex = 1
                    WhenFileDialog(strPng)
                    _Fx.Main.objToolStripMenuItem_SaveAs.PerformClick()
                End Sub)
        Using objSaved As Image = Image.FromFile(strPng)
            Assert.Equal(Imaging.ImageFormat.Png.Guid, objSaved.RawFormat.Guid)
            CaptureTests.AssertSamePixels(Filled(50, 20, Color.Orange), New Bitmap(objSaved))
        End Using

        Dim strTiff As String = Path.Combine(_Dir, "shot.tif")
        Dim strMessage As String = Nothing
        _Fx.Run(Sub()
                    WhenFileDialog(strTiff)
                    WhenMessageBox(Sub(m) strMessage = m)
                    _Fx.Main.objToolStripMenuItem_SaveAs.PerformClick()
                End Sub)
        Assert.Equal("指定ファイルの拡張子 "".tif"" は対応していない形式です。", strMessage)
        ' The refused save must write no file at all.
        Assert.False(File.Exists(strTiff))
    End Sub

End Class
