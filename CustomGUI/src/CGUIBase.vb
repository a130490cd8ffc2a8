' Draws elements on a CGUICanvas parent: CGUIBase holds a position, visibility, a mouse area and
' cursor swapping, and CGUIBitmapImage draws a bitmap. The parent's paint reaches InvokePaint,
' then OnPaint, which calls the overridable PaintProc only when the element is visible and its
' layout is not suspended. Mouse handlers switch the parent's cursor before raising their events.
' CGUIBitmapImage clips its image to the part of the parent's screen area that is visible. It
' scales that part into a cached bitmap and rebuilds the cache only when the destination or source
' rectangle changes.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Public Class CGUIBase
	Implements IDisposable

	''' <summary>
	''' Backing fields shared by DisplayLocation and the X and Y properties, so a change through
	''' either path shows in both.
	''' </summary>
	Dim _X As Integer
	Dim _Y As Integer

	''' <summary>
	''' Stays Nothing after the parameterless constructor, yet ImageLocation, Refresh, ResumeLayout
	''' and the cursor handling all use it, so it must be set before those run.
	''' </summary>
	Protected WithEvents _Parent As CGUICanvas = Nothing
	Private _Visible As Boolean
	''' <summary>
	''' Parent cursor saved when the mouse enters, and put back when it leaves.
	''' </summary>
	Private _DefaultCursor As Cursor = Nothing
	Public Overridable Property LayoutSuspened() As Boolean = False
	''' <summary>
	''' Relative to DisplayLocation; GetAbsMouseArea turns it into parent coordinates.
	''' </summary>
	Public Overridable Property MouseArea() As Rectangle
	Public Overridable Property MouseEnable() As Boolean = True
	Public Overridable Shadows Property Visible() As Boolean
		Get
			Return _Visible
		End Get
		Set(ByVal value As Boolean)
			' The old value is kept so VisibleChanged is raised only on a real change; setting the
			' same value raises nothing.
			Dim ChangedVal As Boolean = Me._Visible
			Me._Visible = value
			If Me._Visible <> ChangedVal Then
				Me.OnVisibleChanged()
			End If
		End Set
	End Property
	Public Overridable Property Parent() As CGUICanvas
		Get
			Return Me._Parent
		End Get
		Set(ByVal value As CGUICanvas)
			Me._Parent = value
		End Set
	End Property

	Public Overridable Property DisplayLocation() As Point
		Get
			Return New Point(Me._X, Me._Y)
		End Get
		Set(ByVal value As Point)
			Me._X = value.X
			Me._Y = value.Y
		End Set
	End Property
	''' <summary>
	''' Stored in display coordinates; the parent converts in both directions.
	''' </summary>
	Public Overridable Property ImageLocation() As Point
		Get
			Return Me._Parent.ConvPointDispToImage(Me.DisplayLocation)
		End Get
		Set(ByVal value As Point)
			Me.DisplayLocation = Me._Parent.ConvPointImageToDisp(value)
		End Set
	End Property

	Public Property X() As Integer
		Get
			Return Me._X
		End Get
		Set(ByVal value As Integer)
			Me._X = value
		End Set
	End Property
	Public Property Y() As Integer
		Get
			Return Me._Y
		End Get
		Set(ByVal value As Integer)
			Me._Y = value
		End Set
	End Property

	Public Overridable Property Cursor() As Cursor = Nothing

	Public Sub New()

	End Sub

	Public Sub New(ByVal argParent As CGUICanvas)
		Me._Parent = argParent
		' Only this constructor adds the element to the parent's GUICollection.
		Me._Parent.GUICollection.Add(Me)
	End Sub

	Public Overridable Sub SuspendLayout()
		Me.LayoutSuspened = True
	End Sub

	Public Overridable Sub ResumeLayout()
		Me.LayoutSuspened = False
		Me.Parent.Refresh()
	End Sub
	''' <summary>
	''' LayoutSuspened is cleared only for the duration of the parent's Refresh call and then
	''' restored, so a suspended element is still suspended afterwards.
	''' </summary>
	Public Overridable Sub Refresh()
		Dim RegistVal As Boolean = Me.LayoutSuspened
		Me.LayoutSuspened = False
		Me.Parent.Refresh()
		Me.LayoutSuspened = RegistVal
	End Sub

	Public Overridable Sub InvokePaint(ByVal sender As Object, ByVal e As PaintEventArgs)
		Me.OnPaint(e)
	End Sub
	Public Overridable Sub OnPaint(ByVal e As PaintEventArgs)
		' PrePaint and AfterPaint are raised only when PaintProc actually runs.
		If Me.Visible = True And Me.LayoutSuspened = False Then
			RaiseEvent PrePaint(Me, e)
			Me.PaintProc(e)
			RaiseEvent AfterPaint(Me, e)
		End If
	End Sub
	Public Event PrePaint(ByVal sender As CGUIBase, ByVal e As PaintEventArgs)
	Public Event AfterPaint(ByVal sender As CGUIBase, ByVal e As PaintEventArgs)

	''' <summary>
	''' Draws nothing here; derived elements override it.
	''' </summary>
	Protected Overridable Sub PaintProc(ByVal e As PaintEventArgs)

	End Sub

	Public Event VisibleChanged(ByVal sender As CGUIBase)
	Public Overridable Sub OnVisibleChanged()
		RaiseEvent VisibleChanged(Me)
	End Sub

	Public Event MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
	Public Overridable Sub OnMouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs)
		' The cursor is switched before handlers see the event.
		Me.ProcEnterArea()
		RaiseEvent MouseEnter(sender, e)
	End Sub
	Public Event MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
	Public Overridable Sub OnMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
		Me.ProcLeaveArea()
		RaiseEvent MouseLeave(sender, e)
	End Sub
	Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Overridable Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
		Me.ProcMoveArea()
		RaiseEvent MouseMove(sender, e)
	End Sub
	Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Overridable Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseEvent MouseDown(sender, e)
	End Sub
	Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Overridable Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseEvent MouseUp(sender, e)
	End Sub

	Public Event MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Sub OnMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseEvent MouseClick(sender, e)
	End Sub
	Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Sub OnMouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseEvent MouseDoubleClick(sender, e)
	End Sub

	''' <summary>
	''' Offsets MouseArea by DisplayLocation; e.g. location (10,20) and area (5,5,30,40) give
	''' (15,25,30,40).
	''' </summary>
	Public Function GetAbsMouseArea() As Rectangle
		Dim objGetRect As Rectangle = Me.MouseArea
		objGetRect.X = Me.DisplayLocation.X + Me.MouseArea.X
		objGetRect.Y = Me.DisplayLocation.Y + Me.MouseArea.Y
		Return objGetRect
	End Function
	Public Overridable Function Contains(ByVal objPoint As Point) As Boolean
		Return Me.GetAbsMouseArea.Contains(objPoint)
	End Function

	Private Sub ProcEnterArea()
		' The parent's current cursor is saved even when this element has no cursor of its own.
		Me._DefaultCursor = Me.Parent.Cursor
		If Not Me.Cursor Is Nothing Then
			Me.Parent.Cursor = Me.Cursor
		End If
	End Sub
	Private Sub ProcLeaveArea()
		' Nothing is restored unless a cursor was saved on entry.
		If Not Me._DefaultCursor Is Nothing Then
			Me.Parent.Cursor = Me._DefaultCursor
		End If
	End Sub
	Private Sub ProcMoveArea()
		' Reapplied on every move, so the element's cursor is set again after any other change to
		' the parent's cursor.
		If Not Me.Cursor Is Nothing Then
			Me.Parent.Cursor = Me.Cursor
		End If
	End Sub

#Region " IDisposable Support "
	Private disposedValue As Boolean ' 重複する呼び出しを検出するには

	'disposedValue が True の場合、既に Dispose() は呼ばれています。
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
			End If
		End If
		' The base holds no resources; it only records that Dispose has run.
		Me.disposedValue = True
	End Sub

	' Visual Basic は、破棄可能なオブジェクトを実装するために追加された Dispose をこのように正しく実装できるように、この Sub を追加しました。
	Public Sub Dispose() Implements IDisposable.Dispose
		' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class	'CGUIBase

''' <summary>
''' Bitmap element that caches the scaled visible part of its image between paints.
''' </summary>
Public Class CGUIBitmapImage
	Inherits CGUIBase

	Private _DisplayImage As Bitmap = Nothing
	Private _ScreenOutImg As Bitmap = Nothing
	''' <summary>
	''' Last destination and source rectangles. While both match, the cached _ScreenOutImg is
	''' reused, and Empty forces a rebuild.
	''' </summary>
	Private _DstRect_ScreenOld As Rectangle = Rectangle.Empty
	Private _SrcRect_IntOld As Rectangle = Rectangle.Empty

	''' <summary>
	''' False for a missing image or one with zero width or height.
	''' </summary>
	Public ReadOnly Property ValidImage() As Boolean
		Get
			Dim RegistVal As Boolean = True
			If Me._DisplayImage Is Nothing = True Then
				RegistVal = False
			ElseIf Me._DisplayImage.Size.Width = 0 Or Me._DisplayImage.Size.Height = 0 Then
				RegistVal = False
			End If
			Return RegistVal
		End Get
	End Property

	Public Property DisplayImage() As Bitmap
		Get
			Return Me._DisplayImage
		End Get
		Set(ByVal value As Bitmap)
			' This object owns the bitmap it is given. Replacing it disposes the old one, and
			' Dispose also disposes the current one. The same bitmap given again is kept.
			If value IsNot Me._DisplayImage Then CSafeDispose.SafeDispose(Me._DisplayImage)
			Me._DisplayImage = value
			' Clearing both cached rectangles makes the next paint rebuild _ScreenOutImg.
			Me._DstRect_ScreenOld = Rectangle.Empty
			Me._SrcRect_IntOld = Rectangle.Empty
		End Set
	End Property

	Public ReadOnly Property Size() As Size
		Get
			' Requires a non-Nothing image.
			Return Me._DisplayImage.Size
		End Get
	End Property

	Public Sub New(ByVal Parent As CGUICanvas, ByVal argDisplayImage As Bitmap)
		MyBase.New(Parent)
		' The bitmap is taken as given and becomes owned, so Dispose disposes it.
		Me._DisplayImage = argDisplayImage
	End Sub

	Private _ForceUpdate_LockObject As New Object
	''' <summary>
	''' Runs only when CRecursiveCall.Enter returns True for this object's lock. It clears both
	''' suspension flags, drops the cache and refreshes, then restores both flags.
	''' </summary>
	Public Sub ForceUpdate()
		If CRecursiveCall.Enter(Me._ForceUpdate_LockObject) = True Then
			Dim ThisLayoutSuspened As Boolean = Me.LayoutSuspened
			Dim ParentLayoutSuspened As Boolean = Me._Parent.LayoutSuspened
			Me.LayoutSuspened = False
			Me._Parent.LayoutSuspened = False

			Me._DstRect_ScreenOld = Rectangle.Empty
			Me._SrcRect_IntOld = Rectangle.Empty

			Me.Refresh()
			Me.LayoutSuspened = ThisLayoutSuspened
			Me._Parent.LayoutSuspened = ParentLayoutSuspened

			CRecursiveCall.Leave(Me._ForceUpdate_LockObject)
		End If
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try

			' Both bitmaps are released before the base Dispose, which still runs in Finally if
			' one of them throws.
			CSafeDispose.SafeDispose(Me._DisplayImage)
			CSafeDispose.SafeDispose(Me._ScreenOutImg)
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	''' <summary>
	''' Copies the given region at 1:1 pixels into a new 32bpp bitmap that the caller then owns.
	''' </summary>
	Public Function GetSubImage(ByVal objGetRect As Rectangle) As Bitmap
		Dim objRegist As Bitmap
		objRegist = New Bitmap(objGetRect.Width, objGetRect.Height, PixelFormat.Format32bppRgb)
		Using objGraph As Graphics = Graphics.FromImage(objRegist)
			objGraph.DrawImage(Me._DisplayImage, 0, 0, objGetRect, GraphicsUnit.Pixel)
		End Using
		Return objRegist
	End Function

	Protected Overrides Sub PaintProc(ByVal e As PaintEventArgs)

		If Me._DisplayImage Is Nothing = True Then
			Return
		End If

		' A parent with no area has nothing to show.
		If Me._Parent.Size.Width = 0 Or Me._Parent.Size.Height = 0 Then
			Return
		End If

		Dim DstRect As Rectangle
		Dim SrcRect_ScreenOrg As New Rectangle()
		Dim SrcRect_Screen As New Rectangle()
		Dim SrcRect_Int As Rectangle
		SrcRect_ScreenOrg.Location = Me._Parent.ImagePosition
		' The screen size, widened by DisplayRatio in each dimension, is converted to image units.
		' For example, with a width of 800 and a ratio of 2.5, Convert.ToInt32(802.5) rounds half
		' to even, giving 802.
		SrcRect_ScreenOrg.Size = Me._Parent.ConvSizeDispToImage(New Size(Convert.ToInt32(Me._Parent.ScreenSize.Width + Me._Parent.DisplayRatio), Convert.ToInt32(Me._Parent.ScreenSize.Height + Me._Parent.DisplayRatio)), Me._Parent.DisplayRatio)

		SrcRect_Screen.Location = Me.DisplayLocation
		SrcRect_Screen.Size = Me.Size

		SrcRect_Int = Rectangle.Intersect(SrcRect_ScreenOrg, SrcRect_Screen)

		DstRect = Me._Parent.ConvRectangleImageToDisp(SrcRect_Int)
		' An element wholly outside the visible area, or one whose visible part is under one
		' screen pixel, draws nothing and leaves the cache as it is.
		If DstRect.Width > 0 And DstRect.Height > 0 Then

			' Rebuilt when the output rectangle or the visible part changed, or when no cache
			' exists yet.
			If DstRect <> Me._DstRect_ScreenOld Or SrcRect_Int <> Me._SrcRect_IntOld Or Me._ScreenOutImg Is Nothing Then
				' DCの出力サイズまたは可視領域が変わったとき
				CSafeDispose.SafeDispose(Me._ScreenOutImg)
				Me._ScreenOutImg = New Bitmap(DstRect.Size.Width, DstRect.Size.Height, PixelFormat.Format32bppRgb)

				' The source rectangle is the intersection taken relative to the element: with the
				' element at (100,50) and the intersection at (120,50), the source starts at
				' (20,0).
				Using objGrp As Graphics = Graphics.FromImage(Me._ScreenOutImg)	'スクリーン→内部
					' When enlarging, nearest neighbour with a half-pixel offset keeps each image
					' pixel a sharp block. When shrinking, the default interpolation is used.
					If Me._Parent.DisplayRatio >= 1 Then
						objGrp.InterpolationMode = InterpolationMode.NearestNeighbor
						objGrp.PixelOffsetMode = PixelOffsetMode.Half
					Else
						objGrp.InterpolationMode = InterpolationMode.Default
					End If
					' The cache starts at DstRect's corner; the source is taken from the image's own corner.
					objGrp.DrawImage(Me._DisplayImage, New Rectangle(Point.Empty, DstRect.Size), New Rectangle(SrcRect_Int.Location - New Size(SrcRect_Screen.Location), SrcRect_Int.Size), GraphicsUnit.Pixel)
				End Using

			End If

			' The cache already has the display size, so it is drawn without scaling at DstRect's
			' corner.
			e.Graphics.DrawImage(Me._ScreenOutImg, DstRect.Location)
			Me._DstRect_ScreenOld = DstRect
			Me._SrcRect_IntOld = SrcRect_Int
		End If
	End Sub


End Class
