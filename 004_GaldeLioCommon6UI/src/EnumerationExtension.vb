' XAML markup extension that turns an enum type into an array of value and description pairs, for
' example as an ItemsSource. The constructor stores the enum type, unwrapping Nullable.
' ProvideValue lists every member sorted by value, labelling each with its DescriptionAttribute
' text or else its name. The non-negative variant drops members below zero and keeps the order
' Enum.GetValues returns.
Imports System
Imports System.Linq
Imports System.Collections.Generic
Imports System.Windows.Markup
Imports System.ComponentModel

Public Class EnumerationExtension
    Inherits MarkupExtension
    Public Sub New(ByVal newEnumType As Type)
        If newEnumType Is Nothing Then
            Throw New ArgumentNullException("newEnumType")
        End If
        EnumType = newEnumType
    End Sub

    Private _enumType As Type
    Public Property EnumType() As Type
        Get
            Return _enumType
        End Get

        Private Set(ByVal value As Type)
            ' The enum check runs only when the type changes, so a non-enum type throws during
            ' construction. The check looks through Nullable, and the underlying enum type is stored.
            If Not (_enumType = value) Then
                ' Nullable(Of MyEnum) becomes MyEnum, so both forms are accepted.
                Dim underlyingType As Type = If(Nullable.GetUnderlyingType(value), value)
                If Not underlyingType.IsEnum Then
                    Throw New ArgumentException("Type must be an Enum.")
                End If
                _enumType = underlyingType
            End If
        End Set
    End Property

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim EnumValues As IEnumerable(Of Object) = [Enum].GetValues(EnumType).Cast(Of Object)()

        ' Order By compares the boxed enum values, so members appear by numeric value rather than
        ' by name.
        Return (From enumValue As Object In EnumValues Order By enumValue).[Select](Function(enumValue) New EnumerationMember() With {
                .Value = enumValue,
                .Description = GetDescription(enumValue)
            }).ToArray()
    End Function

    Protected Function GetDescription(enumValue As Object) As String
        ' Finds the field by the member's name and reads only a DescriptionAttribute declared on
        ' it directly.
        Dim DescriptionAttribute As DescriptionAttribute = TryCast(EnumType.GetField(enumValue.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False).FirstOrDefault(), DescriptionAttribute)
        If DescriptionAttribute Is Nothing Then
            Return enumValue.ToString()
        End If
        Return DescriptionAttribute.Description
    End Function

    Public Class EnumerationMember
        Public Property Description As String
        Public Property Value As Object

        ''' <summary>
        ''' This constructor labels members through EnumFunctions.GetEnumDescription; ProvideValue
        ''' instead uses the parameterless one with GetDescription.
        ''' </summary>
        Public Sub New(ByVal enumValue As Object)
            Value = enumValue
            Description = EnumFunctions.GetEnumDescription(DirectCast(Value, [Enum]))
        End Sub

        Public Sub New()
        End Sub
    End Class
End Class

Public Class EnumerationExtensionNonNegative
    Inherits EnumerationExtension
    Public Sub New(ByVal newEnumType As Type)
        MyBase.New(newEnumType)
    End Sub

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim EnumValues As IEnumerable(Of Object) = [Enum].GetValues(EnumType).Cast(Of Object)()

        ' Each boxed member is compared with zero through late binding, so negative members are
        ' left out.
        Return (From enumValue As Object In EnumValues Where enumValue >= 0).[Select](Function(enumValue) New EnumerationMember() With {
                .Value = enumValue,
                .Description = GetDescription(enumValue)
            }).ToArray()
    End Function

End Class
