''' <summary>
''' Tests the remembered selection ranges kept in the SelectionList setting. Ranges are added
''' through the editor's buttons or straight through CSelectionList. They are saved to and loaded
''' from the setting, then read back through a fresh list, the recall button or the selection-list
''' dialog.
''' </summary>
<Collection("Program")>
Public Class SelectionListTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
        ' Cleared here because xUnit builds a new instance of this class for each test, while the
        ' program and its settings stay shared.
        _Fx.Run(Sub() GifCapture.My.Settings.SelectionList = "")
    End Sub

    <Fact>
    Public Sub RememberAddsTheRangeAndRecallPrefersTheRememberedSlotThenTheNewest()
        _Fx.LoadImage(Filled(100, 100, Color.White))
        _Fx.Run(Sub()
                    _Fx.Canvas.SelectArea(New Rectangle(10, 10, 20, 20))
                    _Fx.Main.btnMemorySelectRange.PerformClick()
                    ' A second selection after remembering, so recall has to bring back the
                    ' remembered range rather than the current one.
                    _Fx.Canvas.SelectArea(New Rectangle(50, 50, 5, 5))
                End Sub)
        Dim objList As New CSelectionList()
        _Fx.Run(Sub() objList.LoadFromSetting())
        ' Single also proves the button added exactly one item to the cleared list.
        Assert.Equal(New Rectangle(10, 10, 20, 20), objList.Single().Range)

        _Fx.Run(Sub() _Fx.Main.btnCallSelectRange.PerformClick())
        Assert.Equal(New Rectangle(10, 10, 20, 20), _Fx.Run(Function() _Fx.Canvas.SelectRange))
        ' The last selection rectangle is expected to be the remembered range, not the later 50,50
        ' selection.
        Assert.Equal(New Rectangle(10, 10, 20, 20), _Fx.Run(Function() CSelectionList.GetLastSelectionRectangle()))
    End Sub

    <Fact>
    Public Sub LoadingSkipsShortLinesAndSavingKeepsTheNewest100UnprotectedItems()
        _Fx.Run(Sub()
                    ' Three tab-separated fields only: loading must drop this line rather than
                    ' fail, so the list stays empty.
                    GifCapture.My.Settings.SelectionList = "short" & vbTab & "2020/01/01 0:00:00" & vbTab & "1" & vbCrLf
                    Dim objList As New CSelectionList()
                    objList.LoadFromSetting()
                    Assert.Empty(objList)

                    ' 103 unprotected items, item0 to item102, each one minute newer than the one
                    ' before.
                    For i As Integer = 0 To 102
                        objList.AddSelection(New CSelectionItem("item" & i, New Date(2020, 1, 1).AddMinutes(i), New Rectangle(i, 0, 1, 1)))
                    Next
                    ' Older than every other item, so it can only survive trimming by its lock.
                    objList.AddSelection(New CSelectionItem("kept", New Date(2019, 1, 1), New Rectangle(0, 0, 9, 9)) With {.LockRecord = True})
                    objList.SaveToSetting()
                    objList.LoadFromSetting()

                    ' 101 is the 100 newest unprotected items (item3 to item102) plus the
                    ' protected one; item0 to item2, the oldest, are dropped.
                    Assert.Equal(101, objList.Count)
                    Assert.Contains(objList, Function(o) o.Name = "kept" AndAlso o.LockRecord)
                    Assert.DoesNotContain(objList, Function(o) o.Name = "item2")
                    Assert.Contains(objList, Function(o) o.Name = "item3")
                End Sub)
    End Sub

    <Fact>
    Public Sub ListDialogDeleteSkipsProtectedRowsAndConfirmRenumbersFromZero()
        Dim objNumbers As List(Of String) = Nothing
        Dim objNames As List(Of String) = Nothing
        Dim objChecked As Object() = Nothing
        _Fx.Run(Sub()
                    Dim objList As New CSelectionList()
                    objList.AddSelection(New CSelectionItem("a", Date.Now, New Rectangle(1, 1, 2, 2)))
                    objList.AddSelection(New CSelectionItem("b", Date.Now, New Rectangle(3, 3, 4, 4)) With {.LockRecord = True})
                    objList.AddSelection(New CSelectionItem("c", Date.Now, New Rectangle(5, 5, 6, 6)))
                    objList.SaveToSetting()

                    WhenShown(Of frmSelectionListDialog)(Sub(d)
                                                              objChecked = d.dgvSelectionList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("colLockRecord").FormattedValue).ToArray()
                                                              ' Delete with every row selected should remove a and
                                                              ' c but keep the protected b; Confirm should then
                                                              ' renumber the remaining row from 0.
                                                              d.dgvSelectionList.SelectAll()
                                                              d.btnDelete.PerformClick()
                                                              d.btnConfirm.PerformClick()
                                                              objNames = d.dgvSelectionList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colName").Value)).ToList()
                                                              objNumbers = d.dgvSelectionList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colRecordNumber").Value)).ToList()
                                                              d.Cancel_Button.PerformClick()
                                                          End Sub)
                    _Fx.Main.btnCallSelectRangeDetail.PerformClick()
                End Sub)
        ' The protected row, loaded from the settings, shows checked.
        Assert.Equal(New Object() {False, True, False}, objChecked)
        Assert.Equal({"b"}, objNames)
        Assert.Equal({"0"}, objNumbers)
        Dim objSaved As New CSelectionList()
        _Fx.Run(Sub() objSaved.LoadFromSetting())
        Assert.Equal("b", objSaved.Single().Name)
    End Sub

End Class
