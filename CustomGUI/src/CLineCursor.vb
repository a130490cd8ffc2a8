' A draggable line cursor, horizontal or vertical, that spans a move area and is built on the
' grip-handle base. The constructors pick the orientation, set a 7-pixel-thick hit band along the
' full length of the move area, and choose the matching resize cursor. CheckNewLocation then pins
' one coordinate, so the line moves only across its own direction. Changing MoveArea or CursorType
' repaints through UpDate, which skips Refresh while LayoutSuspened is True. PaintProc draws the
' line at the current X or Y.
Option Strict On
Option Explicit On

Imports System.Drawing

Public Class CLineCursor
    Inherits CGUIGripHandleBase

    '*****************************************************************************
    '* 定数宣言.
    '*****************************************************************************
    Private Const C_MOUSE_AREA_OFFSET As Integer = -3
    ''' <summary>
    ''' With C_MOUSE_AREA_OFFSET at -3, the band covers three pixels on either side of the line plus
    ''' the line's own pixel.
    ''' </summary>
    Private Const C_MOUSE_AREA_WIDTH As Integer = 7

    '*****************************************************************************
    '* 列挙型宣言.
    '*****************************************************************************
    ''' <summary>Line種別</summary>
    Public Enum ECursorType
        VerticalLine = 0
        HorizontalLine = 1
    End Enum

    '*****************************************************************************
    '* メンバー変数.
    '*****************************************************************************
    Private _CursorType As ECursorType

    '*****************************************************************************
    '* プロパティ定義.
    '*****************************************************************************


    Public Overrides Property MoveArea() As System.Drawing.Rectangle
        Get
            Return MyBase.MoveArea
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            ' The base setter also moves the cursor to the area's top-left corner before the
            ' repaint.
            MyBase.MoveArea = Value
            UpDate()
        End Set
    End Property


    ''' <summary>Lineカーソルの種別を取得・設定する</summary>
    Public Property CursorType() As ECursorType
        Get
            Return _CursorType
        End Get
        Set(ByVal Value As ECursorType)
            _CursorType = Value
            ' Setting the type repaints, but it does not rebuild MouseArea or Cursor; only the
            ' constructors set those.
            UpDate()
        End Set
    End Property

    '*****************************************************************************
    '* コンストラクタ.
    '*****************************************************************************
    ''' <summary>
    ''' オブジェクトのインスタンスを生成
    ''' </summary>
    ''' <remarks>初期値を設定</remarks>
    Public Sub New(ByVal argParent As CGUICanvas, _
                   ByVal intCursorType As ECursorType, _
                   ByVal objLinePen As System.Drawing.Pen)

        ' Nothing is passed as the back brush, so PaintProc draws only the line.
        MyBase.New(argParent, objLinePen, Nothing)
        CursorType = intCursorType
        IsDragging = False
        ' MouseArea below is sized from this area at construction only; later MoveArea assignments
        ' leave the band's length unchanged.
        MoveArea = Parent.Area

        Select Case CursorType
            Case ECursorType.HorizontalLine
                ' Horizontal line: the band runs the full MoveArea width and is 7 pixels tall,
                ' from 3 above to 3 below the line.
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(0, C_MOUSE_AREA_OFFSET), New System.Drawing.Size(MoveArea.Width, C_MOUSE_AREA_WIDTH))
                Cursor = Cursors.SizeNS
            Case ECursorType.VerticalLine
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
            ' Any value outside the enum gets the vertical hit band and cursor, although PaintProc
            ' then draws no line.
            Case Else
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
        End Select
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal intCursorType As ECursorType, ByVal objLinePen As System.Drawing.Pen, ByVal objMoveArea As Rectangle)
        MyBase.New(argParent, objLinePen, Nothing)
        CursorType = intCursorType
        IsDragging = False
        ' Caller-supplied area; the hit band below is sized from it.
        MoveArea = objMoveArea

        Select Case CursorType
            Case ECursorType.HorizontalLine
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(0, C_MOUSE_AREA_OFFSET), New System.Drawing.Size(MoveArea.Width, C_MOUSE_AREA_WIDTH))
                Cursor = Cursors.SizeNS
            Case ECursorType.VerticalLine
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
            Case Else
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
        End Select
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal intCursorType As ECursorType, ByVal objLinePen As System.Drawing.Pen, ByVal objAreaBrush As System.Drawing.Brush, ByVal objMoveArea As Rectangle)
        ' Only this overload accepts a back brush, which PaintProc uses to fill the hit band under
        ' the line.
        MyBase.New(argParent, objLinePen, objAreaBrush)
        CursorType = intCursorType
        IsDragging = False
        MoveArea = objMoveArea

        Select Case CursorType
            Case ECursorType.HorizontalLine
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(0, C_MOUSE_AREA_OFFSET), New System.Drawing.Size(MoveArea.Width, C_MOUSE_AREA_WIDTH))
                Cursor = Cursors.SizeNS
            Case ECursorType.VerticalLine
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
            Case Else
                MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(C_MOUSE_AREA_OFFSET, 0), New System.Drawing.Size(C_MOUSE_AREA_WIDTH, MoveArea.Height))
                Cursor = Cursors.SizeWE
        End Select
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：PaintProc
    '* 機能説明：描画処理を記述する
    '*****************************************************************************
    Protected Overrides Sub PaintProc(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim objAbsMouseArea As System.Drawing.Rectangle

        objAbsMouseArea = GetAbsMouseArea()
        If Not BackBrush Is Nothing Then
            ' The fill is inset by one pixel on every side of the band.
            e.Graphics.FillRectangle(BackBrush, objAbsMouseArea.X + 1, objAbsMouseArea.Y + 1, objAbsMouseArea.Width - 2, objAbsMouseArea.Height - 2)
        End If

        If Not BorderPen Is Nothing Then
            Select Case CursorType
                Case ECursorType.HorizontalLine
                    ' Drawn at the handle's own Y, from the band's left edge to its last pixel;
                    ' the band's width came from MoveArea.Width.
                    e.Graphics.DrawLine(BorderPen, objAbsMouseArea.Left, Y, objAbsMouseArea.Right - 1, Y)
                Case ECursorType.VerticalLine
                    e.Graphics.DrawLine(BorderPen, X, objAbsMouseArea.Top, X, objAbsMouseArea.Bottom - 1)
            End Select
        End If
    End Sub

    Public Sub UpDate()
        ' The repaint is skipped while LayoutSuspened is True, so changes made in that state show
        ' only when something refreshes later.
        If Not LayoutSuspened Then Refresh()
    End Sub

    Protected Overrides Sub CheckNewLocation(ByRef objNewPoint As System.Drawing.Point)
        ' Clamping to the move area comes first, and the orientation then pins the other axis.
        ' Example: a vertical line with MoveArea (0, 0, 200, 100) dragged to (250, 40) is clamped
        ' to (199, 40) and then pinned to (199, 0).
        MyBase.CheckNewLocation(objNewPoint)

        Select Case CursorType
            Case ECursorType.HorizontalLine
                ' A horizontal line may move only vertically, so X stays at the area's left edge,
                ' where its hit band begins.
                objNewPoint.X = MoveArea.X
            Case ECursorType.VerticalLine
                objNewPoint.Y = MoveArea.Y
        End Select
    End Sub

End Class
