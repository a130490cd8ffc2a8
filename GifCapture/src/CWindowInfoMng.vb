Imports System.Runtime.InteropServices

''' <summary>
''' Reads the desktop's windows for a capture through the Windows window functions.
''' </summary>
Public Class CWindowInfoMng

    ''' <summary>
    ''' Index passed to GetWindowLong to read the window style bits, which end up in WindowStyles
    ''' and are tested against WS_VISIBLE.
    ''' </summary>
    Private Const GWL_STYLE As Integer = -16

    ''' <summary>
    ''' Sequential layout matches the Windows RECT that GetWindowRect writes into: four integers in
    ''' Left, Top, Right, Bottom order, later turned into a Rectangle with FromLTRB.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" () As IntPtr

    ''' <summary>デスクトップ背景（全画面キャプチャの範囲）</summary>
    Public Shared Function GetDeskTopBackWindowRectangle() As CWindowInfo
        ' The virtual screen spans every monitor, so its location can be negative when a monitor
        ' lies left of or above the primary one.
        Return New CWindowInfo(SystemInformation.VirtualScreen)
    End Function

    ''' <summary>トップレベルウインドウ一覧（前面から背面の順、スクリーン座標）</summary>
    Public Shared Function GetWindowInfoList() As List(Of CWindowInfo)
        Return GetWindowInfoList(New Point(0, 0), True)
    End Function

    ''' <summary>
    ''' トップレベルウインドウ一覧（前面から背面の順）。各矩形は -objOrigin だけ移動する。
    ''' blnAllWindows が False の場合は表示状態のウインドウのみ
    ''' </summary>
    Public Shared Function GetWindowInfoList(ByVal objOrigin As Point, ByVal blnAllWindows As Boolean) As List(Of CWindowInfo)
        Dim objHandles As New List(Of IntPtr)
        ' Handles are gathered before any window is read; returning True keeps EnumWindows going
        ' to the last top-level window, which it lists in Z order, front to back.
        Call EnumWindows(Function(hWnd As IntPtr, lParam As IntPtr) As Boolean
                             objHandles.Add(hWnd)
                             Return True
                         End Function, IntPtr.Zero)

        Dim objList As New List(Of CWindowInfo)
        For Each hWnd As IntPtr In objHandles
            Dim objInfo As CWindowInfo = GetWindowInfo(hWnd)
            ' With blnAllWindows True every window whose rectangle could be read is kept, hidden
            ' ones included; otherwise only windows with WS_VISIBLE set.
            If objInfo IsNot Nothing AndAlso (blnAllWindows Or (objInfo.WindowStyles And CWindowInfo.WS_VISIBLE) <> 0) Then
                Dim objRect As Rectangle = objInfo.Rectangle
                ' Moves the rectangle into the coordinates of an image taken from objOrigin:
                ' origin (100, 50) and window at (150, 80) give (50, 30). BorderRectangle is reset
                ' to the same moved rectangle.
                objRect.Offset(-objOrigin.X, -objOrigin.Y)
                objInfo.Rectangle = objRect
                objInfo.BorderRectangle = objRect
                objList.Add(objInfo)
            End If
        Next

        Return objList
    End Function

    ''' <summary>アクティブ（フォアグラウンド）ウインドウ。無い場合は Nothing</summary>
    Public Shared Function GetActiveWindowBorderRectMng() As CWindowInfo
        Dim hWnd As IntPtr = GetForegroundWindow()
        ' No foreground window gives Nothing; so does a window whose rectangle cannot be read.
        If hWnd = IntPtr.Zero Then Return Nothing
        Return GetWindowInfo(hWnd)
    End Function

    Private Shared Function GetWindowInfo(ByVal hWnd As IntPtr) As CWindowInfo
        Dim objRect As RECT
        ' A failed GetWindowRect yields Nothing, which GetWindowInfoList skips.
        If Not GetWindowRect(hWnd, objRect) Then Return Nothing

        Dim objInfo As New CWindowInfo(Rectangle.FromLTRB(objRect.Left, objRect.Top, objRect.Right, objRect.Bottom))
        ' The constructor marked the info WS_VISIBLE; this replaces that with the window's real
        ' style bits.
        objInfo.WindowStyles = GetWindowLong(hWnd, GWL_STYLE)
        Return objInfo
    End Function

End Class
