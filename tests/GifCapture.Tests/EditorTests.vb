''' <summary>
''' Drives the editor with real pointer and key events sent through xdotool and with direct calls,
''' then checks selection, zoom, mosaic and undo state on the canvas. Drag and ClickControl turn
''' image or control points into screen points and pause between events so the program sees each
''' step. WaitFor is used where the program reacts to an X event later, and fixed sleeps where no
''' state change can be waited for. Element painting is checked on a canvas built in the test
''' itself.
''' </summary>
<Collection("Program")>
Public Class EditorTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    Private Sub Drag(ByVal objFrom As Point, ByVal objTo As Point)
        Dim p1 As Point = _Fx.ScreenPoint(objFrom)
        Dim p2 As Point = _Fx.ScreenPoint(objTo)
        ' The pointer stops half way before the end point, so the program sees a move while the
        ' button is down rather than a single jump.
        Shell("xdotool", String.Format("mousemove {0} {1} sleep 0.2 mousedown 1 sleep 0.2 mousemove {2} {3} sleep 0.2 mousemove {4} {5} sleep 0.2 mouseup 1 sleep 0.3",
                                       p1.X, p1.Y, (p1.X + p2.X) \ 2, (p1.Y + p2.Y) \ 2, p2.X, p2.Y))
    End Sub

    Private Sub ClickControl(ByVal objControl As Control)
        Dim p As Point = _Fx.Run(Function() objControl.PointToScreen(New Point(objControl.Width \ 2, objControl.Height \ 2)))
        Shell("xdotool", String.Format("mousemove {0} {1} sleep 0.2 click 1 sleep 0.3", p.X, p.Y))
    End Sub

    <Fact>
    Public Sub SelectDragsAnAreaGripsResizeItAndAllOrAShiftClickedWindowReplaceIt()
        _Fx.LoadImage(Filled(200, 120, Color.White))
        ' At ratio 1 one image pixel is one display pixel, so the drag from (20, 10) to (80, 50)
        ' is expected to give exactly a 60 x 40 range.
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(1D))

        ClickControl(_Fx.Main.chkSelectBoxVisible)
        _Fx.WaitFor(Function() _Fx.Canvas.EditMode = CCaptureImageCanvas.EEditMode.ESelecting, "選択")
        Drag(New Point(20, 10), New Point(80, 50))
        _Fx.WaitFor(Function() _Fx.Canvas.EditMode = CCaptureImageCanvas.EEditMode.ESelected, "the selection")
        Assert.Equal(New Rectangle(20, 10, 60, 40), _Fx.Run(Function() _Fx.Canvas.SelectRange))
        Assert.True(_Fx.Run(Function() _Fx.Main.btnMemorySelectRange.Enabled))

        ' Starting on the selection's corner (80, 50) grabs its grip instead of starting a new
        ' selection; moving 20 by 20 grows it to 80 x 60.
        Drag(New Point(80, 50), New Point(100, 70))
        _Fx.WaitFor(Function() _Fx.Canvas.SelectRange = New Rectangle(20, 10, 80, 60), "the grip to resize the selection")

        _Fx.Run(Sub() _Fx.Main.objToolStripMenuItem_SelectAll.PerformClick())
        Assert.Equal(New Rectangle(0, 0, 200, 120), _Fx.Run(Function() _Fx.Canvas.SelectRange))

        ' A pasted image is one window; Shift and a click pick it.
        _Fx.Run(Sub() _Fx.Canvas.SelectArea(New Rectangle(5, 5, 10, 10)))
        ' The range was first shrunk to 10 x 10, so getting the whole image back can only come
        ' from the Shift+click; the pointer moves the last 5 pixels with Shift held.
        Dim p As Point = _Fx.ScreenPoint(New Point(150, 100))
        Shell("xdotool", String.Format("mousemove {0} {1} sleep 0.2 keydown shift sleep 0.2 mousemove {2} {3} sleep 0.3 click 1 sleep 0.3 keyup shift", p.X - 5, p.Y - 5, p.X, p.Y))
        _Fx.WaitFor(Function() _Fx.Canvas.SelectRange = New Rectangle(0, 0, 200, 120), "Shift+click to pick the window")
    End Sub

    <Fact>
    Public Sub ZoomTakesWholePercentagesFrom5To2000AndStepsWithinItsList()
        _Fx.LoadImage(Filled(2000, 1500, Color.White))
        Dim objZoom As ToolStripComboBox = _Fx.Main.objToolStripComboxZoom

        ' Ctrl+wheel over the image zooms one step and keeps the image point under the pointer.
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(1D))
        ' A point in canvas display coordinates; the image point under it is read before zooming
        ' to compare with after.
        Dim objPointer As New Point(200, 150)
        Dim objUnder As Point = _Fx.Run(Function() _Fx.Canvas._GuiCanvas.ConvPointDispToImage(objPointer))
        Dim p As Point = _Fx.Run(Function() _Fx.Canvas._GuiCanvas.PointToScreen(objPointer))
        ' X button 4 is the wheel turned up; from ratio 1 one step is expected to reach 1.5.
        Shell("xdotool", String.Format("mousemove {0} {1} sleep 0.3 keydown ctrl sleep 0.2 click 4 sleep 0.2 keyup ctrl", p.X, p.Y))
        _Fx.WaitFor(Function() _Fx.Canvas.DisplayRatio = 1.5D, "Ctrl+wheel to zoom")
        Dim objAfter As Point = _Fx.Run(Function() _Fx.Canvas._GuiCanvas.ConvPointDispToImage(objPointer))
        ' Up to one pixel of drift allows for rounding between display and image coordinates.
        Assert.InRange(objAfter.X - objUnder.X, -1, 1)
        Assert.InRange(objAfter.Y - objUnder.Y, -1, 1)

        ' Picked from the list
        _Fx.Run(Sub() objZoom.SelectedIndex = Array.IndexOf(_Fx.Main.C_ZOOM_VALUES, 1.5D))
        Assert.Equal(1.5D, _Fx.Run(Function() _Fx.Canvas.DisplayRatio))
        ' Typed, with Enter
        For Each strTyped As String In {"3000", "4", "12.5", "abc"}
            ' Each typed value must be refused: 3000 is above 2000, 4 is below 5, 12.5 is not
            ' whole and abc is no number; the text stays as typed and the ratio stays 1.5.
            _Fx.Run(Sub()
                        objZoom.Focus()
                        objZoom.Text = strTyped
                    End Sub)
            Shell("xdotool", "key --window " & _Fx.Run(Function() _Fx.Main.Handle.ToString()) & " Return")
            ' A refused value changes nothing, so there is no state to wait for and a fixed pause
            ' is used.
            Threading.Thread.Sleep(300)
            Assert.Equal(strTyped, _Fx.Run(Function() objZoom.Text))
            Assert.Equal(1.5D, _Fx.Run(Function() _Fx.Canvas.DisplayRatio))
        Next
        ' A trailing percent sign is accepted; 2000 % is the top value, ratio 20.
        _Fx.Run(Sub() objZoom.Text = "2000%")
        Shell("xdotool", "key --window " & _Fx.Run(Function() _Fx.Main.Handle.ToString()) & " Return")
        _Fx.WaitFor(Function() _Fx.Canvas.DisplayRatio = 20D, "2000%")

        ' Ctrl+wheel steps through the list and stops at both ends.
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(New Point(10, 10), 1))
        ' A step up from the top of the list leaves the ratio at 20.
        Assert.Equal(20D, _Fx.Run(Function() _Fx.Canvas.DisplayRatio))
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(New Point(10, 10), -2))
        Assert.Equal(10D, _Fx.Run(Function() _Fx.Canvas.DisplayRatio))
        ' A step count far past the list stops at its lowest entry, 0.2, shown as "20%".
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(New Point(10, 10), -100))
        Assert.Equal(0.2D, _Fx.Run(Function() _Fx.Canvas.DisplayRatio))
        Assert.Equal("20%", _Fx.Run(Function() objZoom.Text))

        ' The shown percentage rounds half to even.
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(0.125D))
        ' 0.125 is 12.5 %, which goes to the even 12; 0.135 is 13.5 %, which goes to 14.
        Assert.Equal("12%", _Fx.Run(Function() objZoom.Text))
        _Fx.Run(Sub() _Fx.Canvas.ZoomChange(0.135D))
        Assert.Equal("14%", _Fx.Run(Function() objZoom.Text))
    End Sub

    <Fact>
    Public Sub TheImageElementDrawsFromItsOwnCornerAndSkipsAPartUnderOneScreenPixel()
        ' Canvas, screen bitmap and Graphics are made here, so the element paints into objScreen
        ' without the program's window.
        Using objCanvas As New CustomGUI.CGUICanvas() With {.Size = New Size(100, 100)},
              objScreen As Bitmap = Filled(100, 100, Color.White),
              g As Graphics = Graphics.FromImage(objScreen)
            Dim objElement As New CustomGUI.CGUIBitmapImage(objCanvas, Filled(40, 40, Color.Red)) With {.Visible = True, .DisplayLocation = New Point(30, 20)}
            objElement.InvokePaint(objCanvas, New PaintEventArgs(g, objCanvas.ClientRectangle))
            ' The 40 x 40 image at (30, 20) must cover 30..69 by 20..59 and nothing more: the
            ' inner corners are red, the pixels just outside stay white.
            Assert.Equal(Color.Red.ToArgb(), objScreen.GetPixel(30, 20).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), objScreen.GetPixel(69, 59).ToArgb())
            Assert.Equal(Color.White.ToArgb(), objScreen.GetPixel(29, 19).ToArgb())
            Assert.Equal(Color.White.ToArgb(), objScreen.GetPixel(70, 60).ToArgb())

            ' At 5 %, a 10-pixel image is under one screen pixel: the paint draws nothing and doesn't throw.
            objElement.DisplayImage = Filled(10, 10, Color.Blue)
            objCanvas.DisplayRatio = 0.05D
            objElement.InvokePaint(objCanvas, New PaintEventArgs(g, objCanvas.ClientRectangle))
            ' (2, 1) was white after the first paint, so white now shows the small image drew
            ' nothing.
            Assert.Equal(Color.White.ToArgb(), objScreen.GetPixel(2, 1).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub MosaicPixelatesTheSelectionAndUndoRedoStepThroughIt()
        Dim objStripes As New Bitmap(64, 32)
        For x As Integer = 0 To 63
            For y As Integer = 0 To 31
                ' Even columns black, odd white, so every 8-column block holds four of each.
                objStripes.SetPixel(x, y, If(x Mod 2 = 0, Color.Black, Color.White))
            Next
        Next
        _Fx.LoadImage(objStripes)
        _Fx.Run(Sub()
                    _Fx.Canvas.SelectArea(New Rectangle(16, 8, 32, 16))
                    ' The handler is registered before the button that opens the dialog is
                    ' clicked; it asks for 8 x 8 blocks and confirms.
                    WhenShown(Of frmMosiceSettingDialog)(Sub(d)
                                                              d.txtBlockWidth.Text = "8"
                                                              d.txtBlockHeight.Text = "8"
                                                              d.OK_Button.PerformClick()
                                                          End Sub)
                    _Fx.Main.btnEffectMosic.PerformClick()
                End Sub)
        Dim objMosaic As Bitmap = _Fx.EditorImage()
        ' The selection covers 16..47 by 8..23, four 8 x 8 blocks of 32 black and 32 white pixels;
        ' their mean, 127.5, is expected as 127 at both corners.
        Assert.Equal(Color.FromArgb(127, 127, 127).ToArgb(), objMosaic.GetPixel(16, 8).ToArgb())
        Assert.Equal(Color.FromArgb(127, 127, 127).ToArgb(), objMosaic.GetPixel(47, 23).ToArgb())
        ' Outside the selection, the image's top-left included, nothing changes.
        Assert.Equal(Color.Black.ToArgb(), objMosaic.GetPixel(0, 0).ToArgb())
        ' Column 48 is just right of the selection; being even it stays black, and odd 49 stays
        ' white.
        Assert.Equal(Color.Black.ToArgb(), objMosaic.GetPixel(48, 8).ToArgb())
        Assert.Equal(Color.White.ToArgb(), objMosaic.GetPixel(49, 8).ToArgb())

        _Fx.Run(Sub() _Fx.Main.objToolStripMenuItem_Undo.PerformClick())
        CaptureTests.AssertSamePixels(objStripes, _Fx.EditorImage())
        _Fx.Run(Sub() _Fx.Main.objToolStripMenuItem_Redo.PerformClick())
        CaptureTests.AssertSamePixels(objMosaic, _Fx.EditorImage())
    End Sub

    <Fact>
    Public Sub MosaicDialogRefusesBadSizesStaysOpenAndMosaicsWithItsFirstStartSizes()
        Dim objMessages As New List(Of String)
        Dim blnOpenAfterError As Boolean
        Dim objShown As String() = Nothing
        Dim objImage As Bitmap = Filled(20, 20, Color.White)
        objImage.SetPixel(0, 0, Color.Black)
        _Fx.LoadImage(objImage)
        _Fx.Run(Sub()
                    ' As on a first start: the sizes take their settings' defaults.
                    For Each strName As String In {"MosicBlockWidth", "MosicBlockHeight"}
                        ' Each size is set to its setting's default, so the dialog opens with the
                        ' values of a first start.
                        GifCapture.My.Settings(strName) = CInt(GifCapture.My.Settings.Properties(strName).DefaultValue)
                    Next
                    WhenShown(Of frmMosiceSettingDialog)(Sub(d)
                                                              ' The shown sizes are kept so they can be typed back
                                                              ' before the final OK.
                                                              objShown = {d.txtBlockWidth.Text, d.txtBlockHeight.Text}
                                                              d.txtBlockWidth.Text = "0"
                                                              WhenMessageBox(Sub(m) objMessages.Add(m))
                                                              d.OK_Button.PerformClick()
                                                              ' Read right after a refused OK: the dialog must
                                                              ' still be open.
                                                              blnOpenAfterError = d.Visible
                                                              d.txtBlockWidth.Text = "8"
                                                              d.txtBlockHeight.Text = "abc"
                                                              WhenMessageBox(Sub(m) objMessages.Add(m))
                                                              d.OK_Button.PerformClick()
                                                              d.txtBlockWidth.Text = objShown(0)
                                                              d.txtBlockHeight.Text = objShown(1)
                                                              ' Disposed by Using, since this OK is expected to
                                                              ' show no message.
                                                              Using objWatch As IDisposable = WhenMessageBox(Sub(m) objMessages.Add(m))
                                                                  d.OK_Button.PerformClick()
                                                              End Using
                                                              ' If the OK did not close the dialog, Cancel closes
                                                              ' it so the test can go on.
                                                              If d.DialogResult <> DialogResult.OK Then d.Cancel_Button.PerformClick()
                                                          End Sub)
                    _Fx.Main.btnEffectMosic.PerformClick()
                End Sub)
        ' Exactly two messages, for width 0 and then height "abc"; the final OK added none.
        Assert.Equal({CConst.MOSIC_ERROR_WIDTH, CConst.MOSIC_ERROR_HEIGHT}, objMessages)
        Assert.True(blnOpenAfterError)
        Assert.Equal({"5", "5"}, objShown)
        ' No selection: the whole image, in blocks of 5x5; one black pixel of 25 in the first.
        Dim objMosaic As Bitmap = _Fx.EditorImage()
        ' With no selection the whole 20 x 20 image is cut into 5 x 5 blocks; the first holds 24
        ' white and one black pixel, 255 x 24 / 25 = 244.8, expected as 244, while the block from
        ' (5, 5) is all white.
        Assert.Equal(Color.FromArgb(244, 244, 244).ToArgb(), objMosaic.GetPixel(4, 4).ToArgb())
        Assert.Equal(Color.White.ToArgb(), objMosaic.GetPixel(5, 5).ToArgb())
    End Sub

End Class
