' Converts a bound object to its runtime System.Type, or Nothing when the value is Nothing.
Imports System.Windows
Imports System.Globalization
Imports System

Namespace Converters
    Public Class ObjectToTypeConverter
        Inherits ValueConverterBase(Of ObjectToTypeConverter)

        Public Overrides Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object
            ' A boxed 5 gives System.Int32.
            Return If(value Is Nothing, Nothing, value.[GetType]())
        End Function
    End Class

End Namespace
