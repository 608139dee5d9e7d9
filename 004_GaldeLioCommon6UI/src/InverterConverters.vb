Imports System.Windows

' Names under which views take the converters of BooleanToVisibilityConverter.vb.

''' <summary>
''' True shows the element and False collapses it; Default is the instance views share.
''' </summary>
Public Class BoolToVisibilityConverter
    Inherits BooleanConverter(Of Visibility)

    Public Shared ReadOnly Property [Default] As New BoolToVisibilityConverter

    Public Sub New()
        MyBase.New(Visibility.Visible, Visibility.Collapsed)
    End Sub
End Class

''' <summary>
''' The inverse of a Boolean; Default is the instance views share.
''' </summary>
Public Class LogicalInverseConverter
    Inherits BooleanValueInverter

    Public Shared ReadOnly Property [Default] As New LogicalInverseConverter
End Class

Namespace Converters
    ''' <summary>
    ''' The inverse of a Boolean.
    ''' </summary>
    Public Class BoolNegationConverter
        Inherits BooleanValueInverter
    End Class
End Namespace
