Imports CGDIDraw

''' <summary>
''' Has no Collection attribute and takes no fixture: these tests call CFilter, CSafeDispose and the
''' undo classes directly, without the program's window.
''' </summary>
Public Class FilterAndHistoryTests

    <Fact>
    Public Sub MosaicAveragesEachBlockAndEdgeBlocksArePartial()
        Dim objImage As Bitmap = Filled(5, 3, Color.Black)
        objImage.SetPixel(0, 0, Color.FromArgb(255, 90, 0, 0))
        objImage.SetPixel(4, 2, Color.FromArgb(255, 0, 0, 30))

        ' With 3 x 2 blocks the 5 x 3 image splits into columns 0..2 and 3..4 and rows 0..1 and 2.
        CFilter.Mosaic(objImage, New Rectangle(0, 0, 5, 3), 3, 2)

        ' Block (0..2, 0..1) holds six pixels, one of them red 90.
        Assert.Equal(Color.FromArgb(255, 15, 0, 0).ToArgb(), objImage.GetPixel(2, 1).ToArgb())
        ' Right edge block (3..4, 0..1) and the bottom row's blocks are partial.
        Assert.Equal(Color.Black.ToArgb(), objImage.GetPixel(4, 0).ToArgb())
        ' The bottom-right block holds only (3, 2) and (4, 2); blue 30 over two pixels gives 15.
        Assert.Equal(Color.FromArgb(255, 0, 0, 15).ToArgb(), objImage.GetPixel(3, 2).ToArgb())
    End Sub

    <Fact>
    Public Sub MosaicClipsTheRectangleToTheBitmapAndLeavesTheRest()
        Dim objImage As Bitmap = Filled(4, 4, Color.White)
        objImage.SetPixel(0, 0, Color.Black)
        objImage.SetPixel(3, 3, Color.Black)

        ' Of the rectangle from (-2, -2) only 0..1 by 0..1 lies in the bitmap, so one 2 x 2 block
        ' is averaged.
        CFilter.Mosaic(objImage, New Rectangle(-2, -2, 4, 4), 2, 2)

        ' Only (0..1, 0..1) lies inside: one black of four.
        Assert.Equal(Color.FromArgb(255, 191, 191, 191).ToArgb(), objImage.GetPixel(1, 1).ToArgb())
        Assert.Equal(Color.White.ToArgb(), objImage.GetPixel(2, 2).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), objImage.GetPixel(3, 3).ToArgb())
    End Sub

    Private Shared Function Entry(ByVal intNumber As Integer) As CUndoRedoObject
        ' The entry's number is kept in its selection rectangle's X, which Number reads back.
        Return New CUndoRedoObject(New Bitmap(1, 1), New Rectangle(intNumber, 0, 1, 1), True, Nothing)
    End Function

    Private Shared Function Number(ByVal objEntry As CUndoRedoObject) As Integer
        Return objEntry.SelectRectangle.X
    End Function

    Private Class CDisposedThroughItsInterfaceOnly
        Implements IDisposable
        Public Property Disposed As Boolean
        ''' <summary>
        ''' Private, so Dispose can only be reached through IDisposable.
        ''' </summary>
        Private Sub DisposeIt() Implements IDisposable.Dispose
            Disposed = True
        End Sub
    End Class

    <Fact>
    Public Sub SafeDisposeDisposesAnObjectHeldAsObjectThroughItsInterface()
        Dim objDisposable As New CDisposedThroughItsInterfaceOnly()
        Dim objHeld As Object = objDisposable
        ' objHeld must come back Nothing, so SafeDispose has to take its argument by reference.
        CustomGUI.CSafeDispose.SafeDispose(objHeld)
        Assert.True(objDisposable.Disposed)
        Assert.Null(objHeld)
    End Sub

    <Fact>
    Public Sub HistoryKeepsTheNewestEntriesAndANewEntryDropsTheRedoBranch()
        Dim objHistory As New CUndoRedoManage(3)
        For i As Integer = 1 To 4
            ' With a limit of 3, entry 1 is dropped when 4 arrives, leaving 2, 3 and 4 with the
            ' cursor on 4.
            objHistory.SetNewObject(Entry(i))
        Next
        Dim blnMoved As Boolean
        Assert.Equal(3, Number(objHistory.Undo(blnMoved)))
        Assert.Equal(2, Number(objHistory.Undo(blnMoved)))
        Assert.True(blnMoved)
        Assert.Equal(2, Number(objHistory.Undo(blnMoved)))
        Assert.False(blnMoved)

        ' Adding 5 while on entry 2 drops 3 and 4; 5 is then newest and current, so Redo cannot
        ' move and Undo goes back to 2.
        objHistory.SetNewObject(Entry(5))
        Assert.Equal(5, Number(objHistory.Redo(blnMoved)))
        Assert.False(blnMoved)
        Assert.Equal(2, Number(objHistory.Undo(blnMoved)))
    End Sub

    <Fact>
    Public Sub LoweringTheLimitTrimsTheOldestUpToTheCursorThenTheNewest()
        ' The comment's example: 10 entries, limit 6, cursor 2.
        Dim objHistory As New CUndoRedoManage(10)
        For i As Integer = 0 To 9
            objHistory.SetNewObject(Entry(i))
        Next
        Dim blnMoved As Boolean
        For i As Integer = 1 To 7
            objHistory.Undo(blnMoved)
        Next
        Assert.Equal(2, objHistory.CurrentPosIndex)

        ' The oldest entries up to the cursor, 0 and 1, go first, leaving 2..9 with the cursor at
        ' 0; then the newest, 8 and 9, go to reach six, 2..7.
        objHistory.MaxListCount = 6

        Assert.Equal(0, objHistory.CurrentPosIndex)
        Assert.Equal(2, Number(objHistory.Undo(blnMoved)))
        Assert.False(blnMoved)
        Dim objNumbers As New List(Of Integer)
        Do
            Dim intNumber As Integer = Number(objHistory.Redo(blnMoved))
            If Not blnMoved Then Exit Do
            objNumbers.Add(intNumber)
        Loop
        Assert.Equal({3, 4, 5, 6, 7}, objNumbers)
    End Sub

End Class
