' A visible grip handle drawn as a filled square whose outline skips the four corner pixels,
' giving a rounded look. Dragging and clamping come from the base class. PaintProc fills the
' interior, optionally shades the rest of the parent area with ExcludeBrush, and draws the outline
' last. The constructors mirror those of CGUIGripHandleBox, forwarding to the matching base
' constructor and setting Visible to True.
Option Strict On
Option Explicit On

Public Class CGUIGripHandleRoundBox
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
        ' Same 7 by 7 hit area as the base default.
        MouseArea = New System.Drawing.Rectangle(New System.Drawing.Point(-3, -3), New System.Drawing.Size(7, 7))
        Cursor = Nothing
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        MyBase.New(argParent, objBorderPen, objBackBrush, objArea)
        IsDragging = False
        Cursor = Nothing
        Visible = True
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
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '* 機能説明：New
    '*****************************************************************************
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objBorderPen As System.Drawing.Pen, ByVal objBackBrush As System.Drawing.Brush, ByVal objExcludeBrush As System.Drawing.Brush, ByVal objArea As Rectangle)
        MyBase.New(argParent, objBorderPen, objBackBrush, objExcludeBrush, objArea)
        IsDragging = False
        Cursor = Nothing
        Visible = True
    End Sub

    '*****************************************************************************
    '* メソッド名：PaintProc
    '* 機能説明：描画処理を記述する
    '*****************************************************************************
    Protected Overrides Sub PaintProc(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim objAbsMouseArea As System.Drawing.Rectangle
        Dim objOriginState As Drawing2D.GraphicsContainer

        objAbsMouseArea = GetAbsMouseArea()
        If Not BackBrush Is Nothing Then
            ' The one-pixel inset keeps the fill off the outline. A 7 by 7 area at (97, 47) is
            ' filled from (98, 48) with a size of 5 by 5. Corner pixels such as (97, 47) are
            ' therefore painted by neither the brush nor the pen.
            e.Graphics.FillRectangle(BackBrush, objAbsMouseArea.X + 1, objAbsMouseArea.Y + 1, objAbsMouseArea.Width - 2, objAbsMouseArea.Height - 2)
        End If

        If Not ExcludeBrush Is Nothing Then
            ' Saving state in a container confines the ExcludeClip to the shading fill; the
            ' outline below is drawn with the clip restored.
            objOriginState = e.Graphics.BeginContainer()
            e.Graphics.ExcludeClip(objAbsMouseArea)
            ' Fills all of the parent area outside the handle's area.
            e.Graphics.FillRectangle(ExcludeBrush, Parent.Area)
            e.Graphics.EndContainer(objOriginState)
        End If

        If Not BorderPen Is Nothing Then
            ' Each side stops one pixel short of both corners. In the example, the top edge runs
            ' from x 98 to 102 on y 47 and the left edge from y 48 to 52 on x 97.
            e.Graphics.DrawLine(BorderPen, objAbsMouseArea.Left + 1, objAbsMouseArea.Top, objAbsMouseArea.Right - 2, objAbsMouseArea.Top)
            e.Graphics.DrawLine(BorderPen, objAbsMouseArea.Left + 1, objAbsMouseArea.Bottom - 1, objAbsMouseArea.Right - 2, objAbsMouseArea.Bottom - 1)
            e.Graphics.DrawLine(BorderPen, objAbsMouseArea.Left, objAbsMouseArea.Top + 1, objAbsMouseArea.Left, objAbsMouseArea.Bottom - 2)
            e.Graphics.DrawLine(BorderPen, objAbsMouseArea.Right - 1, objAbsMouseArea.Top + 1, objAbsMouseArea.Right - 1, objAbsMouseArea.Bottom - 2)

        End If
    End Sub
End Class
