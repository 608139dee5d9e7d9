' Reverse conversion always throws NotImplementedException, so any binding that uses this
' multi-value converter must stay one-way.
Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
Partial Friend Class TimeSpanSubtractionValueConverter
    Implements IMultiValueConverter
#Region "IMultiValueConverter Implementation"
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

#End Region
End Class
End Namespace
