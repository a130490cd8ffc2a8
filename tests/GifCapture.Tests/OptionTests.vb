''' <summary>
''' Drives the options dialog of the shared running program. Each of 0, 101 and "abc" must bring up
''' the undo-count error and leave the dialog open, then 2 is accepted with GIF conversion
''' unchecked. The test checks that the setting and the GIF-conversion menu check follow, and that
''' the canvas keeps only two undo steps. It then puts the count back to 20 and calls ChangeOption,
''' so later tests in the same program see the usual setting.
''' </summary>
<Collection("Program")>
Public Class OptionTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    <Fact>
    Public Sub OptionsTakeAnUndoCountFrom1To100AndApplyIt()
        Dim objMessages As New List(Of String)
        Dim blnStillOpen As Boolean = True
        _Fx.Run(Sub()
                    ' Registered before the menu click because the dialog runs its own modal loop;
                    ' the watch's timer finds it from inside that loop.
                    WhenShown(Of frmSetting)(Sub(d)
                                                  For Each strCount As String In {"0", "101", "abc"}
                                                      d.txtMaxUndoCount.Text = strCount
                                                      ' A new watch for each attempt, since a watch stops
                                                      ' after its first match.
                                                      WhenMessageBox(Sub(m) objMessages.Add(m))
                                                      d.OK_Button.PerformClick()
                                                      ' A single close after any rejected value turns this
                                                      ' False for good.
                                                      blnStillOpen = blnStillOpen And d.Visible
                                                  Next
                                                  d.txtMaxUndoCount.Text = "2"
                                                  d.chkConvGif.Checked = False
                                                  d.OK_Button.PerformClick()
                                              End Sub)
                    _Fx.Main.objMenuTransTime_Option.PerformClick()
                End Sub)
        Assert.Equal(Enumerable.Repeat(CConst.UNDO_MAX_COUNT_ERROR, 3), objMessages)
        Assert.True(blnStillOpen)
        Assert.Equal(2, _Fx.Run(Function() GifCapture.My.Settings.MaxUndoCount))
        Assert.False(_Fx.Run(Function() _Fx.Main.objMenuTransTime_GifConv.Checked))

        ' Three steps with room for two: undo reaches back one step only.
        _Fx.LoadImage(Filled(50, 50, Color.White))
        _Fx.Run(Sub()
                    _Fx.Canvas.SelectArea(New Rectangle(1, 1, 5, 5))
                    _Fx.Canvas.SelectArea(New Rectangle(2, 2, 5, 5))
                    _Fx.Main.objToolStripMenuItem_Undo.PerformClick()
                    _Fx.Main.objToolStripMenuItem_Undo.PerformClick()
                End Sub)
        Assert.Equal(New Rectangle(1, 1, 5, 5), _Fx.Run(Function() _Fx.Canvas.SelectRange))
        _Fx.Run(Sub() GifCapture.My.Settings.MaxUndoCount = 20)
        _Fx.Run(Sub() _Fx.Canvas.ChangeOption())
    End Sub

End Class
