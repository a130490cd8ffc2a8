' A grip handle that starts hidden: it adds no painting code and relies on the base class for
' dragging and clamping. Its four constructors forward to the matching base constructors, reset
' the drag flag and cursor, and end by setting Visible to False. The two without an area argument
' set the 7 by 7 hit area again.
Option Strict On
Option Explicit On

Public Class CGUIGripHandleNon
    Inherits CGUIGripHandleBase

    '*****************************************************************************
    '* コンストラクタ.
    '*****************************************************************************
    ''' <summary>
    ''' オブジェクトのインスタンスを生成
    ''' </summary>
    ''' <remarks>初期値を設定</remarks>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush)
        MyBase.New(argParent, objBorderPen, objBackBrush)
        IsDragging = False
        ' Same 7 by 7 hit area as the base default, three pixels on each side of the handle
        ' position.
        MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(-3, -3), New System.Drawing.Size(7, 7))
        Cursor = Nothing
        ' Visible stays False until a caller changes it.
        Visible = False
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        ' The area argument passes through to the base as the hit area.
        MyBase.New(argParent, objBorderPen, objBackBrush, objArea)
        IsDragging = False
        Cursor = Nothing
        Visible = False
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush)
        MyBase.New(argParent, objBorderPen, objBackBrush, objExcludeBrush)
        IsDragging = False
        MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(-3, -3), New System.Drawing.Size(7, 7))
        Cursor = Nothing
        Visible = False
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        ' The exclude brush and the area both pass through to the base; the handle still starts
        ' hidden.
        MyBase.New(argParent, objBorderPen, objBackBrush, objExcludeBrush, objArea)
        IsDragging = False
        Cursor = Nothing
        Visible = False
    End Sub
End Class
