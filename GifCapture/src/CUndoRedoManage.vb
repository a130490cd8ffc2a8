''' <summary>
''' Keeps a bounded undo/redo history of CUndoRedoObject snapshots in a list, with _CurrentPosIndex
''' marking the snapshot currently shown. SetNewObject disposes every entry after the cursor,
''' appends the new snapshot and drops the oldest entries beyond MaxListCount. Undo and Redo only
''' move the cursor one step and return the entry it lands on. Lowering MaxListCount trims through
''' DeleteOverMax, and Dispose releases every stored entry, so the list owns the objects given to
''' it.
''' </summary>
Public Class CUndoRedoManage
	Implements IDisposable

	Private _UndoRedoList As List(Of CUndoRedoObject)

	Private _CurrentPosIndex As Integer = 0
	Public ReadOnly Property CurrentPosIndex As Integer
		Get
			Return _CurrentPosIndex
		End Get
	End Property

	Private _MaxListCount As Integer = 0
	Public Property MaxListCount As Integer
		Get
			Return _MaxListCount
		End Get
		Set(value As Integer)
			_MaxListCount = value
			Me.DeleteOverMax()
		End Set
	End Property

	Public Sub New(intMaxListCount As Integer)
		_MaxListCount = intMaxListCount
		_UndoRedoList = New List(Of CUndoRedoObject)
	End Sub

	''' <summary>
	''' At index 0 the cursor stays put and item 0 is returned again with the flag False, so callers
	''' check the flag to see whether anything changed; an empty list returns Nothing.
	''' </summary>
	Public Function Undo(ByRef blnCurrentPosChanged) As CUndoRedoObject
		If _UndoRedoList.Count = 0 Then
			blnCurrentPosChanged = False
			Return Nothing
		End If
		If _CurrentPosIndex <= 0 Then
			_CurrentPosIndex = 0
			blnCurrentPosChanged = False
		Else
			_CurrentPosIndex = _CurrentPosIndex - 1
			blnCurrentPosChanged = True
		End If
		Return _UndoRedoList.Item(_CurrentPosIndex)
	End Function

	''' <summary>
	''' Mirrors Undo: at the last entry the cursor is clamped and that same entry comes back with
	''' the flag False.
	''' </summary>
	Public Function Redo(ByRef blnCurrentPosChanged) As CUndoRedoObject
		If _UndoRedoList.Count = 0 Then
			blnCurrentPosChanged = False
			Return Nothing
		End If
		If _CurrentPosIndex >= _UndoRedoList.Count - 1 Then
			_CurrentPosIndex = _UndoRedoList.Count - 1
			blnCurrentPosChanged = False
		Else
			_CurrentPosIndex = _CurrentPosIndex + 1
			blnCurrentPosChanged = True
		End If
		Return _UndoRedoList.Item(_CurrentPosIndex)
	End Function

	Public Sub SetNewObject(objUndoRedoObject As CUndoRedoObject)
		Dim i As Integer
		Dim objUndoRedOb As CUndoRedoObject

		'現在位置以降のオブジェクトをリストから削除する
		For i = _UndoRedoList.Count - 1 To _CurrentPosIndex + 1 Step -1
			objUndoRedOb = _UndoRedoList.Item(i)
			CustomGUI.CSafeDispose.SafeDispose(objUndoRedOb)
			_UndoRedoList.Item(i) = Nothing
			_UndoRedoList.RemoveAt(i)
		Next

		'新しいオブジェクトを追加する
		_UndoRedoList.Add(objUndoRedoObject)
		' The new entry becomes current; e.g. with 5 entries and the cursor at 2, entries 4 and 3
		' are disposed and removed, and the new one lands at index 3.
		_CurrentPosIndex = _UndoRedoList.Count - 1

		'最大数を超えていたら古いオブジェクトから削除する
		Do While _UndoRedoList.Count > _MaxListCount
			objUndoRedOb = _UndoRedoList.Item(0)
			CustomGUI.CSafeDispose.SafeDispose(objUndoRedOb)
			_UndoRedoList.Item(0) = Nothing
			_UndoRedoList.RemoveAt(0)
			' Each removal from the front shifts the remaining entries left, so the cursor drops
			' by one to stay on the same object.
			_CurrentPosIndex = _CurrentPosIndex - 1
		Loop
	End Sub

	Private Sub DeleteOverMax()
		Dim i As Integer
		Dim intDeleteCountEnd As Integer
		Dim intDeleteCountBackSide As Integer
		Dim objUndoRedOb As CUndoRedoObject

		' A limit of 0 or less skips trimming. Entries before the cursor go first, then any still
		' over the limit from the end, so the current entry survives. Example: 10 entries, limit
		' 6, cursor 2: 4 must go, 2 from the front (cursor becomes 0) and 2 from the end, leaving
		' 6.
		If _UndoRedoList.Count > _MaxListCount And _MaxListCount > 0 Then
			intDeleteCountEnd = _UndoRedoList.Count - _MaxListCount
			If _CurrentPosIndex >= intDeleteCountEnd Then
				intDeleteCountBackSide = intDeleteCountEnd
				intDeleteCountEnd = 0
			Else
				intDeleteCountBackSide = _CurrentPosIndex
				intDeleteCountEnd = intDeleteCountEnd - intDeleteCountBackSide
			End If

			For i = intDeleteCountBackSide - 1 To 0 Step -1
				objUndoRedOb = _UndoRedoList.Item(i)
				CustomGUI.CSafeDispose.SafeDispose(objUndoRedOb)
				_UndoRedoList.Item(i) = Nothing
				_UndoRedoList.RemoveAt(i)
			Next
			_CurrentPosIndex = _CurrentPosIndex - intDeleteCountBackSide

			If intDeleteCountEnd > 0 Then
				For i = _UndoRedoList.Count - 1 To _UndoRedoList.Count - intDeleteCountEnd Step -1
					objUndoRedOb = _UndoRedoList.Item(i)
					CustomGUI.CSafeDispose.SafeDispose(objUndoRedOb)
					_UndoRedoList.Item(i) = Nothing
					_UndoRedoList.RemoveAt(i)
				Next
			End If
		End If
	End Sub

#Region "IDisposable Support"
	Private disposedValue As Boolean ' 重複する呼び出しを検出するには

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' Disposes and removes each stored entry starting from the end; later calls do nothing
		' because disposedValue is set.
		If Not Me.disposedValue Then
			Dim i As Integer
			For i = _UndoRedoList.Count - 1 To 0 Step -1
				Dim objUndoRedoObject As CUndoRedoObject
				objUndoRedoObject = _UndoRedoList.Item(i)
				CustomGUI.CSafeDispose.SafeDispose(objUndoRedoObject)
				_UndoRedoList.Item(i) = Nothing
				_UndoRedoList.RemoveAt(i)
			Next
		End If
		Me.disposedValue = True
	End Sub

	' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
	Public Sub Dispose() Implements IDisposable.Dispose
		' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
