Imports System.Windows
Imports GaldeLio.Common6.UI

''' <summary>
''' True shows the element and False collapses it; XAML takes the shared Instance.
''' </summary>
Public Class BooleanToVisibilityConverter
    Inherits BooleanConverter(Of Visibility)

    Public Shared ReadOnly Property Instance As New BooleanToVisibilityConverter

    Public Sub New()
        MyBase.New(Visibility.Visible, Visibility.Collapsed)
    End Sub
End Class
