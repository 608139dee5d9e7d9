' Draws a small black triangle near the right edge of the adorned element. It points up for
' ascending order and down for descending. The direction can only be set when the adorner is
' created, so showing a different direction takes a new adorner.
Imports System.Windows.Documents
Imports System.Windows.Media

Namespace MyriadNewsDatabaseCore6
Public Class SortAdorner
    Inherits Adorner

    Private m_Direction As System.ComponentModel.ListSortDirection
    Public Property Direction() As System.ComponentModel.ListSortDirection
        Get
            Return m_Direction
        End Get
        Private Set(ByVal value As System.ComponentModel.ListSortDirection)
            m_Direction = value
        End Set
    End Property

    Public Sub New(ByVal element As System.Windows.UIElement, ByVal dir As System.ComponentModel.ListSortDirection)
        MyBase.New(element)
        Direction = dir
    End Sub



    ''' <summary>
    ''' Each triangle is 7 units wide and 4 tall. Both are parsed once and shared by every instance.
    ''' </summary>
    Private Shared ReadOnly ascGeometry As Geometry = Geometry.Parse("M 0 4 L 3.5 0 L 7 4 Z")
    Private Shared ReadOnly descGeometry As Geometry = Geometry.Parse("M 0 0 L 3.5 4 L 7 0 Z")

    Protected Overrides Sub OnRender(ByVal drawingContext As System.Windows.Media.DrawingContext)
        MyBase.OnRender(drawingContext)

        ' Elements narrower than 20 get no arrow at all.
        If Me.AdornedElement.RenderSize.Width < 20 Then Exit Sub

        ' With a width of 100 and a height of 25, the arrow's origin moves to (85, 10), so the
        ' triangle covers x 85–92 and y 10–14.
        Dim transform As New TranslateTransform(Me.AdornedElement.RenderSize.Width - 15, (Me.AdornedElement.RenderSize.Height - 5) / 2)
        drawingContext.PushTransform(transform)

        Dim arrow As Geometry = ascGeometry
        If Me.Direction = System.ComponentModel.ListSortDirection.Descending Then
            arrow = descGeometry
        End If
        drawingContext.DrawGeometry(Brushes.Black, Nothing, arrow)

        ' Pop undoes the transform pushed above, so anything drawn afterwards is not shifted.
        drawingContext.Pop()
    End Sub
End Class
End Namespace
