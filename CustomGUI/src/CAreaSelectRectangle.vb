''' <summary>
''' Rubber-band area selection on the canvas. After Start, a left-button drag draws the rectangle
''' with Pen and shades the rest of the canvas with ExcludeBrush; releasing the button raises
''' EvOperationModeChanged with ECancelSelectPos, and ImageRectangle holds the dragged area.
''' The drag is taken from the canvas's mouse events and cancelled there, so the canvas does not
''' pan while selecting.
''' </summary>
Public Class CAreaSelectRectangle
    Inherits CGUIRectangleBase

    '操作状態
    Public Enum EOperationMode
        ENon                    '選択操作なし
        EWaitLBtn               '左ボタン押下待ち
        ESelecting              'ドラッグ中
        ECancelSelectPos        '選択位置確定（選択操作終了）
    End Enum

    Public Event EvOperationModeChanged(ByVal sender As Object, ByVal argOperationMode As EOperationMode)

    Public Property Pen As Pen = Pens.Yellow
    Public Property ExcludeBrush As Brush = Nothing

    Private _OperationMode As EOperationMode = EOperationMode.ENon
    ''' <summary>ドラッグ開始位置（表示座標）</summary>
    Private _DragStartPos As Point

    Public Sub New(ByVal Parent As CGUICanvas)
        MyBase.New(Parent)
        ' The element takes no hit test of its own; it listens to the canvas instead.
        MouseEnable = False
    End Sub

    ''' <summary>エリア選択を開始する（左ボタン押下待ち）</summary>
    Public Sub Start()
        Visible = False
        SetOperationMode(EOperationMode.EWaitLBtn)
    End Sub

    ''' <summary>エリア選択を中止する。イベントは発生しない</summary>
    Public Sub Cancel()
        _OperationMode = EOperationMode.ENon
        If Visible Then
            Visible = False
            Refresh()
        End If
    End Sub

    Private Sub SetOperationMode(ByVal argOperationMode As EOperationMode)
        If _OperationMode <> argOperationMode Then
            _OperationMode = argOperationMode
            RaiseEvent EvOperationModeChanged(Me, argOperationMode)
        End If
    End Sub

    Private Sub _Parent_MouseDownWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs) Handles _Parent.MouseDownWithCancel
        If _OperationMode = EOperationMode.EWaitLBtn And e.Button = MouseButtons.Left Then
            e.Canceled = True
            _DragStartPos = e.Location
            DisplayRectangle = New Rectangle(e.Location, Size.Empty)
            Visible = True
            SetOperationMode(EOperationMode.ESelecting)
            Refresh()
        End If
    End Sub

    Private Sub _Parent_MouseMoveWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs) Handles _Parent.MouseMoveWithCancel
        If _OperationMode = EOperationMode.ESelecting Then
            e.Canceled = True
            ' Dragging left or up from the start point still gives a positive size.
            DisplayRectangle = Rectangle.FromLTRB(Math.Min(_DragStartPos.X, e.X), Math.Min(_DragStartPos.Y, e.Y),
                                                  Math.Max(_DragStartPos.X, e.X), Math.Max(_DragStartPos.Y, e.Y))
            Refresh()
        End If
    End Sub

    Private Sub _Parent_MouseUpWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs) Handles _Parent.MouseUpWithCancel
        If _OperationMode = EOperationMode.ESelecting And e.Button = MouseButtons.Left Then
            e.Canceled = True
            ' A handler may call Cancel, which ends the operation; otherwise it ends here.
            SetOperationMode(EOperationMode.ECancelSelectPos)
            Cancel()
        End If
    End Sub

    Protected Overrides Sub PaintProc(ByVal e As PaintEventArgs)
        If Pen IsNot Nothing Then
            e.Graphics.DrawRectangle(Pen, DisplayRectangle)
        End If
        If ExcludeBrush IsNot Nothing Then
            ' As in CSimpleRectangle, the container undoes the excluded clip afterwards.
            Dim g = e.Graphics.BeginContainer
            e.Graphics.ExcludeClip(DisplayRectangle)
            e.Graphics.FillRectangle(ExcludeBrush, Parent.Area)
            e.Graphics.EndContainer(g)
        End If
    End Sub

End Class
