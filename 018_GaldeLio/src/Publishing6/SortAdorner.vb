' Draws a small filled black triangle near the right edge of an adorned element, such as a column
' header. It points up for ascending and down for descending. Both shapes are parsed once in the
' shared constructor and reused by every instance. The direction can only be set at construction.
Imports System.ComponentModel
Imports System.Windows.Documents
Imports System.Windows.Media

Namespace Publishing6
Public Class SortAdorner
    Inherits Adorner

#Region "Public Properties"
    Public Property Direction As ListSortDirection
        Get
            Return m_Direction
        End Get
        Private Set(ByVal value As ListSortDirection)
            m_Direction = value
        End Set
    End Property
    Private m_Direction As ListSortDirection
#End Region

#Region "Private Members"
    Private Shared ascGeometry As Geometry
    Private Shared descGeometry As Geometry
#End Region


    Public Sub New(element As System.Windows.UIElement, dir As ListSortDirection)
        MyBase.New(element)
        Me.Direction = dir
    End Sub

    Shared Sub New()
        ascGeometry = Geometry.Parse("M 0 4 L 3.5 0 L 7 4 Z")
        descGeometry = Geometry.Parse("M 0 0 L 3.5 4 L 7 0 Z")
    End Sub

    Protected Overrides Sub OnRender(drawingContext As System.Windows.Media.DrawingContext)
        MyBase.OnRender(drawingContext)

        ' Elements narrower than 20 units get no arrow. Otherwise the 7-by-4 triangle is offset 15
        ' units from the right edge and roughly centred vertically; a 100-by-25 element puts it at
        ' (85, 10).
        If (AdornedElement.RenderSize.Width < 20) Then Return
        Dim transform As New TranslateTransform(AdornedElement.RenderSize.Width - 15,
           (AdornedElement.RenderSize.Height - 5) / 2)
        drawingContext.PushTransform(transform)

        Dim geometry As Geometry = ascGeometry
        If (Me.Direction = ListSortDirection.Descending) Then
            geometry = descGeometry
        End If
        drawingContext.DrawGeometry(Brushes.Black, Nothing, geometry)

        drawingContext.Pop()
    End Sub

End Class
End Namespace
