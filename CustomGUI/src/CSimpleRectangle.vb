Imports System.Drawing
Public Class CSimpleRectangle
    Inherits CGUIBase

    Public Property Pen As Pen = Pens.Yellow
    Public Property Brush As Brush = Nothing
    ''' <summary>
    ''' When set, shades everything in Parent.Area outside Rectangle.
    ''' </summary>
    Public Property ExcludeBrush As Brush = Nothing
    Public Property Rectangle As Rectangle

    Sub New(ByVal Parent As CGUICanvas)
        MyBase.New(Parent)
    End Sub

    ''' <summary>
    ''' Steps run in order: fill, then outline, then the outside shading, and each runs only when
    ''' its pen or brush is set.
    ''' </summary>
    Protected Overrides Sub PaintProc(e As System.Windows.Forms.PaintEventArgs)
        If Brush IsNot Nothing Then
            e.Graphics.FillRectangle(Brush, Me.Rectangle)
        End If
        If Pen IsNot Nothing Then
            e.Graphics.DrawRectangle(Pen, Me.Rectangle)
        End If
        If ExcludeBrush IsNot Nothing Then
            ' EndContainer restores the clip, so the exclusion does not affect later painting.
            Dim g = e.Graphics.BeginContainer
            e.Graphics.ExcludeClip(Me.Rectangle)
            e.Graphics.FillRectangle(ExcludeBrush, Parent.Area)
            e.Graphics.EndContainer(g)
        End If
    End Sub

End Class
