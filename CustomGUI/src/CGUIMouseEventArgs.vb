' Mouse event data with an extra Canceled flag, which a receiver can set to True to report that
' the event was cancelled; nothing in the class reads it. Both constructors start the flag at
' False. One takes raw button, click, position and wheel values, and the other copies those five
' values from an existing MouseEventArgs.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class CGUIMouseEventArgs
    Inherits MouseEventArgs

    '*****************************************************************************
    '* メンバー変数.
    '*****************************************************************************
    Private _Canceled As Boolean

    '*****************************************************************************
    '* プロパティ定義.
    '*****************************************************************************
    ''' <summary>イベントをキャンセルされたか取得・設定する</summary>
    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal Value As Boolean)
            _Canceled = Value
        End Set
    End Property

    '*****************************************************************************
    '* コンストラクタ.
    '*****************************************************************************

    '*****************************************************************************
    '* メソッド名：New
    '*****************************************************************************
    Public Sub New(ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer)
        MyBase.New(button, clicks, x, y, delta)
        Canceled = False
    End Sub

    '*****************************************************************************
    '* メソッド名：New
    '*****************************************************************************
    Public Sub New(ByVal e As MouseEventArgs)
        ' Only these five values are taken from e. The new object starts uncancelled even if e is
        ' itself a CGUIMouseEventArgs marked Canceled.
        MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        Canceled = False
    End Sub
End Class
