Imports System.Windows
Imports System.Globalization
Imports System

Namespace Converters
    ''' <summary>
    ''' True when the value is an instance of the parameter type, or of a subclass or implementer of
    ''' that type.
    ''' </summary>
    Public Class ObjectIsTypeOfToBooleanConverter
        Inherits ValueConverterBase(Of ObjectIsTypeOfToBooleanConverter)

        ''' <summary>
        ''' Test whether first object is a type or instance of the second object.
        ''' </summary>
        ''' <param name="value">Value to be tested.</param>
        ''' <param name="parameter">Type or instance to be tested against.</param>
        Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
            If value Is Nothing Then
                Return False
            End If

            ' Try to cast to Type and if it fails, call GetType instead
            Dim toBeCheckedType As Type = TryCast(parameter, Type)
            ' A parameter that isn't a Type is tested by its runtime type, so passing an instance
            ' matches that class and its subclasses.
            If toBeCheckedType Is Nothing AndAlso parameter IsNot Nothing Then
                toBeCheckedType = parameter.[GetType]()
            End If

            ' A parameter of Nothing gives False.
            Return If(toBeCheckedType IsNot Nothing, toBeCheckedType.IsInstanceOfType(value), False)
        End Function
    End Class

End Namespace
