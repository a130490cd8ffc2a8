''' <summary>
''' One window of a capture: its rectangle and visible frame in screen coordinates (or in the
''' captured image's coordinates, once moved there) and its Windows style bits.
''' </summary>
Public Class CWindowInfo
    Implements ICloneable

    '' ウインドウスタイル:表示状態(WS_VISIBLE)
    Public Const WS_VISIBLE As Integer = &H10000000

    Public Property Rectangle As Rectangle
    ''' <summary>
    ''' The window's visible frame; the same as Rectangle where the desktop tells no other.
    ''' </summary>
    Public Property BorderRectangle As Rectangle
    Public Property WindowStyles As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' A visible pseudo window covering objRectangle, as for an opened or pasted image.
    ''' </summary>
    Public Sub New(ByVal objRectangle As Rectangle)
        Me.Rectangle = objRectangle
        Me.BorderRectangle = objRectangle
        Me.WindowStyles = WS_VISIBLE
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
