''' <summary>
''' Holds one undo/redo snapshot: a bitmap, a selection rectangle with its enabled flag, and a list
''' of CWindowInfo entries. The constructor copies the bitmap and clones each window entry. Both
''' getters return fresh copies again, so neither the caller's originals nor later edits to returned
''' values change the stored snapshot. Dispose releases only the stored bitmap.
''' </summary>
Public Class CUndoRedoObject
	Implements IDisposable

	Private _BitmapImage As Bitmap = Nothing
	Public ReadOnly Property BitmapImage As Bitmap
		Get
			' Each read allocates a new Bitmap, which the caller owns and should dispose.
			Return New Bitmap(_BitmapImage)
		End Get
	End Property

	Private _SelectRectangle As Rectangle

	Public Property SelectRectangle As Rectangle
		Get
			Return _SelectRectangle
		End Get
		Set(value As Rectangle)
			_SelectRectangle = value
		End Set
	End Property

	Private _SelectRectangleEnabled As Boolean
	Public Property SelectRectangleEnabled As Boolean
		Get
			Return _SelectRectangleEnabled
		End Get
		Set(value As Boolean)
			_SelectRectangleEnabled = value
		End Set
	End Property

	Private _WindowInfoList As List(Of CWindowInfo)

	Public ReadOnly Property WindowInfoList As List(Of CWindowInfo)
		Get
			Dim lstLastInfo As List(Of CWindowInfo)
			If (_WindowInfoList IsNot Nothing AndAlso _WindowInfoList.Count > 0) Then
				' Every item is cloned, so the returned list and its entries can be changed
				' freely; a missing or empty list yields a new empty list.
				lstLastInfo = (From objItem In _WindowInfoList Select CType(objItem.Clone, CWindowInfo)).ToList
			Else
				lstLastInfo = New List(Of CWindowInfo)
			End If
			Return lstLastInfo
		End Get
	End Property

	Public Sub New()
		Me.SelectRectangleEnabled = False
		_BitmapImage = Nothing
		' Assigning Nothing to a Structure gives its default, an empty rectangle at the origin.
		_SelectRectangle = Nothing
		_SelectRectangleEnabled = False
		_WindowInfoList = New List(Of CWindowInfo)
	End Sub

	Public Sub New(objBitmapImage As Bitmap,
				   objSelectRectangle As Rectangle, objSelectRectangleEnabled As Boolean,
				   objWindowInfoList As List(Of CWindowInfo))
		Me.SelectRectangleEnabled = False
		' objBitmapImage must not be Nothing here; because it is copied, the caller may dispose
		' its own bitmap afterwards.
		_BitmapImage = New Bitmap(objBitmapImage)
		_SelectRectangle = objSelectRectangle
		_SelectRectangleEnabled = objSelectRectangleEnabled
		If (objWindowInfoList IsNot Nothing AndAlso objWindowInfoList.Count > 0) Then
			_WindowInfoList = (From objItem In objWindowInfoList Select CType(objItem.Clone, CWindowInfo)).ToList()
		Else
			_WindowInfoList = New List(Of CWindowInfo)
		End If
	End Sub


#Region "IDisposable Support"
	Private disposedValue As Boolean ' 重複する呼び出しを検出するには

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			CustomGUI.CSafeDispose.SafeDispose(_BitmapImage)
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
