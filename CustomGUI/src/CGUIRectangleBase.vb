' A GUI element described by a rectangle held in display coordinates and exposed in image
' coordinates through the parent canvas's conversions. Each display rectangle assigned is first
' rounded through image coordinates. The element's DisplayLocation is kept equal to the
' rectangle's corner.
Option Strict On
Option Explicit On

Imports System.Drawing

Public Class CGUIRectangleBase
    Inherits CGUIBase

    '*****************************************************************************
    '* プロパティ定義.
    '*****************************************************************************
    ''' <summary>領域を取得・設定する（Image）</summary>
    Public Overridable Property ImageRectangle() As System.Drawing.Rectangle
        Get
            ' Computed on each read from the stored display rectangle; there is no separate
            ' image-coordinate field.
            Return _Parent.ConvRectangleDispToImage(DisplayRectangle)
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            DisplayRectangle = _Parent.ConvRectangleImageToDisp(Value)
        End Set
    End Property
    Private _DisplayRectangle As System.Drawing.Rectangle
    ''' <summary>領域を取得・設定する（Disp）</summary>
    Public Property DisplayRectangle() As System.Drawing.Rectangle
        Get
            Return _DisplayRectangle
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            Dim objImageRect As System.Drawing.Rectangle

            ' こうすることで画面上の１ドラットずれる事がなくなった
            objImageRect = _Parent.ConvRectangleDispToImage(Value)
            ' Storing the round-tripped rectangle means only rectangles that come back from image
            ' coordinates are kept.
            _DisplayRectangle = _Parent.ConvRectangleImageToDisp(objImageRect)
            DisplayLocation = _DisplayRectangle.Location
        End Set
    End Property

    '*****************************************************************************
    '* コンストラクタ.
    '*****************************************************************************
    ''' <summary>
    ''' オブジェクトのインスタンスを生成
    ''' </summary>
    ''' <remarks>初期値を設定</remarks>
    Public Sub New(ByVal Parent As CGUICanvas)
        MyBase.New(Parent)
    End Sub

End Class
