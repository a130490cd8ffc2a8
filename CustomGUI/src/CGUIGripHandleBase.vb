' Lets a small handle on a CGUICanvas be dragged with the left mouse button inside a clamp
' rectangle, and raises events around each move. MouseDown records the grab offset and MouseMove
' feeds ProcDragging. MouseUp or MouseLeave normally end the drag. All three share the _IsDragging
' flag and _DragStartOffset. ProcDragging rounds the candidate point through image coordinates and
' clamps it with the overridable CheckNewLocation. It then moves the handle, raises
' LocationChangingByMouse, refreshes the parent and raises LocationChangedByMouse. Pens and
' brushes are only stored here, for derived classes to paint with.
Option Strict On
Option Explicit On

Partial Public Class CGUIGripHandleBase
    Inherits CGUIBase

    '* ハンドルの位置が変化した場合に発生する
    Public Event LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
    ''' <summary>
    ''' Raised by ProcDragging after the parent's Refresh call returns. The Changing event above is
    ''' raised once X and Y hold the new position but before that refresh. Both events carry
    ''' DisplayLocation.
    ''' </summary>
    Public Event LocationChangedByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)

    '*****************************************************************************
    '* メンバー変数.
    '*****************************************************************************
    Private _MoveArea As Rectangle
    Private _BorderPen As System.Drawing.Pen
    Private _BackBrush As System.Drawing.Brush
    ''' <summary>
    ''' Optional brush that is Nothing in the overloads without an exclude argument. Derived
    ''' painters that check it use it to fill the parent area outside the handle.
    ''' </summary>
    Private _ExcludeBrush As System.Drawing.Brush
    ''' <summary>
    ''' Pointer position minus DisplayLocation at the moment of the press. StartDrag sets it and
    ''' ProcDragging subtracts it, so the handle keeps the point where it was grabbed instead of
    ''' jumping to the pointer.
    ''' </summary>
    Private _DragStartOffset As System.Drawing.Point
    ''' <summary>
    ''' True from a left-button press until EndDrag runs; ProcDragging does nothing while it is
    ''' False.
    ''' </summary>
    Private _IsDragging As Boolean

    '*****************************************************************************
    '* プロパティ定義.
    '*****************************************************************************
    ''' <summary>外枠描画に使用するペン</summary>
    Public Overridable Property BorderPen() As System.Drawing.Pen
        Get
            Return _BorderPen
        End Get
        Set(ByVal Value As System.Drawing.Pen)
            _BorderPen = Value
        End Set
    End Property

    Public Overridable Property BackBrush() As System.Drawing.Brush
        Get
            Return _BackBrush
        End Get
        Set(ByVal Value As System.Drawing.Brush)
            _BackBrush = Value
        End Set
    End Property

    Public Overridable Property ExcludeBrush() As System.Drawing.Brush
        Get
            Return _ExcludeBrush
        End Get
        Set(ByVal Value As System.Drawing.Brush)
            _ExcludeBrush = Value
        End Set
    End Property

    Public Overridable Property DragStartOffset() As System.Drawing.Point
        Get
            Return _DragStartOffset
        End Get
        Set(ByVal Value As System.Drawing.Point)
            _DragStartOffset = Value
        End Set
    End Property

    Public Overridable Property IsDragging() As Boolean
        Get
            Return _IsDragging
        End Get
        Set(ByVal Value As Boolean)
            _IsDragging = Value
        End Set
    End Property

    ''' <summary>移動範囲を取得・設定する</summary>
    Public Overridable Property MoveArea() As System.Drawing.Rectangle
        Get
            Return _MoveArea
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            _MoveArea = Value
            ' Assigning a move area also moves the handle to the area's top-left corner. For
            ' example, MoveArea = (10, 20, 100, 50) puts DisplayLocation at (10, 20).
            DisplayLocation = MoveArea.Location
        End Set
    End Property

    '*****************************************************************************
    '* コンストラクタ.
    '*****************************************************************************
    ''' <summary>
    ''' オブジェクトのインスタンスを生成
    ''' </summary>
    ''' <remarks>初期値を設定</remarks>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush)
        MyBase.New(argParent)
        BorderPen = objBorderPen
        BackBrush = objBackBrush
        ExcludeBrush = Nothing
        _IsDragging = False
        ' Default hit area of 7 by 7 pixels starting at offset (-3, -3), three pixels on each side
        ' of the handle position.
        MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(-3, -3), New System.Drawing.Size(7, 7))
        ' Until changed, the handle may move anywhere in the parent's area and starts at its
        ' top-left corner.
        MoveArea = argParent.Area
        DisplayLocation = MoveArea.Location
        Cursor = Nothing
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        MyBase.New(argParent)
        BorderPen = objBorderPen
        BackBrush = objBackBrush
        ExcludeBrush = Nothing
        IsDragging = False
        ' The caller-supplied hit area replaces the 7 by 7 default.
        MouseArea = objArea
        MoveArea = argParent.Area
        DisplayLocation = MoveArea.Location
        Cursor = Nothing
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush)
        MyBase.New(argParent)
        BorderPen = objBorderPen
        BackBrush = objBackBrush
        ExcludeBrush = objExcludeBrush
        _IsDragging = False
        MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(-3, -3), New System.Drawing.Size(7, 7))
        MoveArea = argParent.Area
        DisplayLocation = MoveArea.Location
        Cursor = Nothing
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        MyBase.New(argParent)
        BorderPen = objBorderPen
        BackBrush = objBackBrush
        ExcludeBrush = objExcludeBrush
        _IsDragging = False
        MouseArea = objArea
        MoveArea = argParent.Area
        DisplayLocation = MoveArea.Location
        Cursor = Nothing
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush, ByVal objArea As Rectangle, ByVal objMoveArea As Rectangle)
        MyBase.New(argParent)
        BorderPen = objBorderPen
        BackBrush = objBackBrush
        ExcludeBrush = objExcludeBrush
        _IsDragging = False
        MouseArea = objArea
        ' Only this overload takes an explicit clamp rectangle; the others use argParent.Area.
        MoveArea = objMoveArea
        DisplayLocation = MoveArea.Location
        Cursor = Nothing
    End Sub

    '*****************************************************************************
    '* メソッド名：CGUIGripHandle_MouseLeave
    '* 機能説明：MouseLeaveイベント
    '*****************************************************************************
    Private Sub CGUIGripHandle_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Any MouseLeave stops the drag, so later MouseMove events are ignored until the left
        ' button is pressed again.
        EndDrag()
    End Sub

    '*****************************************************************************
    '* メソッド名：CGUIGripHandle_MouseMove
    '* 機能説明：MouseMoveイベント
    '*****************************************************************************
    Private Sub CGUIGripHandle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moves are passed on unconditionally; ProcDragging itself ignores them when no drag is
        ' active.
        ProcDragging(e.Location)
    End Sub

    '*****************************************************************************
    '* メソッド名：CGUIGripHandle_MouseDown
    '* 機能説明：MouseDownイベント
    '*****************************************************************************
    Private Sub CGUIGripHandle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' 押されているマウスボタンが左ボタンか調べる
        If (System.Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then
            ' Control.MouseButtons is the live button state, and the test requires the left button
            ' alone. Left plus right held together, for example, takes the EndDrag branch.
            StartDrag(e.Location)
        Else
            EndDrag()
        End If
    End Sub

    '*****************************************************************************
    '* メソッド名：CGUIGripHandle_MouseUp
    '* 機能説明：MouseUpイベント
    '*****************************************************************************
    Private Sub CGUIGripHandle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' 押されているマウスボタンが左ボタンか調べる
        If (System.Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then
            ' When the left button itself is released it is normally no longer reported as held,
            ' so EndDrag runs. If another button was released while only the left stays down, the
            ' drag restarts with a fresh grab offset.
            StartDrag(e.Location)
        Else
            EndDrag()
        End If
    End Sub

    '*****************************************************************************
    '* メソッド名：StartDrag
    '* 機能説明：ドラッグ開始
    '*****************************************************************************
    Private Sub StartDrag(ByVal objLocation As System.Drawing.Point)
        _IsDragging = True
        ' Example: with the handle at (100, 50), a press at (102, 48) gives an offset of (2, -2).
        _DragStartOffset.X = objLocation.X - DisplayLocation.X
        _DragStartOffset.Y = objLocation.Y - DisplayLocation.Y
    End Sub

    '*****************************************************************************
    '* メソッド名：ProcDragging
    '* 機能説明：ドラッグ中の移動処理
    '*****************************************************************************
    Private Sub ProcDragging(ByVal objLocation As System.Drawing.Point)
        Dim objNewPoint As System.Drawing.Point

        If _IsDragging = False Then Exit Sub

        ' Continuing the example, a pointer at (130, 60) yields (128, 62), keeping the two-pixel
        ' grab offset.
        objNewPoint.X = objLocation.X - _DragStartOffset.X
        objNewPoint.Y = objLocation.Y - _DragStartOffset.Y

        ' ImageもGUIも含めて座標変換する（座標をImageかGUIに変換して座標チェックする方が保険になりそうなため）
        objNewPoint = _Parent.ConvPointDispToImage(objNewPoint)
        ' The second conversion brings the point back to display coordinates, so only positions
        ' that map onto image coordinates are used.
        objNewPoint = _Parent.ConvPointImageToDisp(objNewPoint)

        ' 新しい座標先の妥当性を確認する
        CheckNewLocation(objNewPoint)

        ' If the position is unchanged after clamping, as when dragging past an edge, no events
        ' are raised and no refresh happens.
        If objNewPoint.X = X And objNewPoint.Y = Y Then Return

        ' ドラッグ後の座標に変更
        X = objNewPoint.X
        Y = objNewPoint.Y

        ' DoubleBufferを使用している場合はLayoutSuspened=Trueで呼ばれる
        RaiseEvent LocationChangingByMouse(Me, DisplayLocation)

        ' Refresh イベントを発行
        _Parent.Refresh()

        ' DoubleBufferを使用している場合はLayoutSuspened=Falseで呼ばれる
        RaiseEvent LocationChangedByMouse(Me, DisplayLocation)
    End Sub

    '*****************************************************************************
    '* メソッド名：CheckNewLocation
    '* 機能説明：新しい座標を移動範囲内に収める
    '*****************************************************************************
    Protected Overridable Sub CheckNewLocation(ByRef objNewPoint As System.Drawing.Point)
        ' The caller's point is changed in place through ByRef. Right and Bottom are exclusive,
        ' hence the - 1. With MoveArea (10, 20, 100, 50), a point (150, 5) becomes (109, 20). With
        ' a zero width or height, the second test runs last and leaves the coordinate at Left - 1
        ' or Top - 1.
        If objNewPoint.X < MoveArea.Left Then objNewPoint.X = MoveArea.Left
        If objNewPoint.X >= MoveArea.Right Then objNewPoint.X = MoveArea.Right - 1
        If objNewPoint.Y < MoveArea.Top Then objNewPoint.Y = MoveArea.Top
        If objNewPoint.Y >= MoveArea.Bottom Then objNewPoint.Y = MoveArea.Bottom - 1
    End Sub

    '*****************************************************************************
    '* メソッド名：EndDrag
    '* 機能説明：ドラッグ終了
    '*****************************************************************************
    Private Sub EndDrag()
        ' Only the flag is cleared; no event is raised and the handle stays where the last move
        ' left it.
        _IsDragging = False
    End Sub

End Class
