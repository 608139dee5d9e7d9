' WPF value converters for bindings: booleans mapped to chosen values (mostly Visibility), boolean
' inversion, busy-to-cursor, and enum comparison and description. BooleanConverter(Of T) holds a
' pair of values picked by a boolean, and the inverted Visibility converters are preset pairs of
' it. The converters keep no state beyond that pair, so one instance can serve many bindings.
' Several Convert methods return DependencyProperty.UnsetValue for input they cannot handle, which
' makes WPF use the binding's FallbackValue or the target's default.
Imports System.Windows.Controls
Imports System.Windows
Imports Prism.Mvvm

''' <summary>
''' Convert picks [True] only for a boxed True; False, Nothing and any non-Boolean value all give
''' [False].
''' </summary>
Public Class BooleanConverter(Of T)
    Implements System.Windows.Data.IValueConverter

    ''' <summary>
    ''' Subclasses fix the pair here; the properties can still be changed afterwards.
    ''' </summary>
    Public Sub New(ByVal trueValue As T, ByVal falseValue As T)
        Me.True = trueValue
        Me.False = falseValue
    End Sub

    Private _True As T
    Public Property [True]() As T
        Get
            Return _True
        End Get

        Set(ByVal value As T)
            _True = value
        End Set
    End Property
    Private _False As T
    Public Property [False]() As T
        Get
            Return _False
        End Get
        Set(ByVal value As T)
            _False = value
        End Set
    End Property


    Public Overridable Function [Convert](ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value Is Nothing Then
            Return Me.False
        End If

        ' For example, the string "True" is not a Boolean, so it yields [False].
        Return If(TypeOf value Is Boolean AndAlso CBool(value), Me.True, Me.False)
    End Function

    Public Overridable Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Gives True only when the value is of type T and equals [True]. With
        ' InvertBooleanToVisibilityConverter, Collapsed gives True and Hidden gives False.
        Return TypeOf value Is T AndAlso EqualityComparer(Of T).Default.Equals(DirectCast(value, T), Me.True)
    End Function
End Class

''' <summary>
''' True collapses the element; False or Nothing shows it.
''' </summary>
Public Class InvertBooleanToVisibilityConverter
    Inherits BooleanConverter(Of Visibility)
    Public Sub New()
        MyBase.New(Visibility.Collapsed, Visibility.Visible)
    End Sub
End Class

''' <summary>
''' Like the collapsed variant, but Hidden keeps the element's layout space.
''' </summary>
Public Class InvertBooleanToVisibilityHiddenConverter
    Inherits BooleanConverter(Of Visibility)
    Public Sub New()
        MyBase.New(Visibility.Hidden, Visibility.Visible)
    End Sub
End Class

Public Class BooleanToVisibilityHiddenConverter
    Implements System.Windows.Data.IValueConverter
    ''' <summary>
    ''' The parameter picks which boolean counts as visible. For example, value False with parameter
    ''' "False" sets trueValue to False, both sides match, and the result is Visible.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.Convert
        ' Try to parse value and work out the behaviour we want for our output.  We default to false and true.
        Dim valueBool As Boolean = False
        Dim trueValue As Boolean = True

        ' If we have a parameter then we should use that as our truth
        If parameter IsNot Nothing Then
            ' When the text does not parse, TryParse sets trueValue to False, so an unparseable
            ' parameter inverts the mapping just as "False" does.
            Boolean.TryParse(CType(parameter, String), trueValue)
        End If

        ' The "output" visibility is a standard visibility so that if we have data we display that data.  Otherwise we hide it
        If value Is Nothing Then
            valueBool = False
        ElseIf TypeOf value Is Boolean Then
            valueBool = CType(value, Boolean)
        ElseIf TypeOf value Is Boolean? Then
            Dim filledValue = CType(value, Boolean?)
            If filledValue.HasValue Then
                valueBool = filledValue.Value
            Else
                valueBool = False
            End If
        End If

        ' Values of other types leave valueBool False. A mismatch gives Hidden, not Collapsed, so
        ' the element keeps its layout space.
        Return If(valueBool = trueValue, Visibility.Visible, Visibility.Hidden)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.ConvertBack
        Dim trueValue As Boolean = True

        ' If we have a parameter then we should use that.  If not we should use our type default.
        If parameter IsNot Nothing Then
            Boolean.TryParse(CType(parameter, String), trueValue)
        End If

        ' Just return whether the visibility has the same state as our desired state
        Return If(TypeOf value Is Visibility, CType(value, Visibility) = Visibility.Visible = trueValue, False)
    End Function
End Class

''' <summary>
''' Negates in both directions, so it works in two-way bindings; a non-Boolean gives UnsetValue.
''' </summary>
Public Class BooleanValueInverter
    Implements System.Windows.Data.IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.Convert
        If TypeOf value Is Boolean Then
            Return Not CBool(value)
        End If
        Return DependencyProperty.UnsetValue
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.ConvertBack
        If TypeOf value Is Boolean Then
            Return Not CBool(value)
        End If
        Return DependencyProperty.UnsetValue
    End Function
End Class

Public Class BusyToCursorConverter
    Implements System.Windows.Data.IValueConverter

    ' Handles conversion by returning hour glass or arrowhead according to whether control is busy or not
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.Convert

        ' Set default value to arrow unless 'is busy' is set to true 
        If value Is Nothing OrElse Not TypeOf value Is Boolean Then
            ' Anything other than a Boolean gives the normal arrow.
            Return Input.Cursors.Arrow

        ElseIf CType(value, Boolean) = True Then
            Return Input.Cursors.Wait

        Else
            Return Input.Cursors.Arrow
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.ConvertBack
        ' Only one-way bindings can use this converter.
        Throw New NotImplementedException()
    End Function
End Class

#Region "EnumToBoolean"

''' <summary>
''' Compares the bound value with the parameter using Equals. An enum value compared with a string
''' parameter is never equal, so the parameter must be of the enum's type. ConvertBack writes the
''' parameter when the control turns True and returns Binding.DoNothing otherwise, leaving the
''' source unchanged.
''' </summary>
Public Class EnumToBooleanConverter
    Implements System.Windows.Data.IValueConverter

    Public Overridable Function [Convert](ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.[Convert]
        Return value.Equals(parameter)
    End Function

    Public Overridable Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return If(value.Equals(True), parameter, Data.Binding.DoNothing)
    End Function
End Class

Public Class InvEnumToBooleanConverter
    Inherits EnumToBooleanConverter

    Public Overrides Function [Convert](ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object
        ' Negates the boxed Boolean the base returns.
        Return Not MyBase.Convert(value, targetType, parameter, culture)
    End Function

    Public Overrides Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object
        ' Flips the incoming flag first, so the source receives the parameter when the control
        ' turns False.
        Return MyBase.ConvertBack(value.Equals(False), targetType, parameter, culture)
    End Function
End Class

#End Region

''' <summary>
''' Converts objects to boolean values for Visibility or tests against another value and returns True or False
''' </summary>
Public Class EnumBooleanConverter
    Implements System.Windows.Data.IValueConverter

    ''' <summary>
    ''' A parameter of the value's own type is compared directly. A string parameter is parsed as a
    ''' member name of the value's enum type, so value Red with parameter "Red" gives True.
    ''' </summary>
    Public Function [Convert](ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.[Convert]
        If parameter Is Nothing Then
            Return DependencyProperty.UnsetValue
        End If

        If parameter.[GetType]() = value.GetType() Then
            Return value = parameter
        End If

        Dim ParameterString As String = TryCast(parameter, String)

        If ParameterString Is Nothing Then
            Return DependencyProperty.UnsetValue
        End If

        ' A value that is not a named member, such as a combination of flags, gives UnsetValue.
        If Not [Enum].IsDefined(value.GetType(), value) Then
            Return DependencyProperty.UnsetValue
        End If

        Dim parameterValue As Object = [Enum].Parse(value.[GetType](), ParameterString)
        Return parameterValue.Equals(value)
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Dim ParameterString As String = TryCast(parameter, String)

        If ParameterString Is Nothing Then
            Return DependencyProperty.UnsetValue
        End If

        ' The result depends only on the parameter: whatever value arrives, the source receives
        ' the member the parameter names.
        Return [Enum].Parse(targetType, ParameterString)
    End Function
End Class

''' <summary>
''' Converts an enum to extended description.
''' </summary>
Public Class EnumDescriptionConverter
    Implements System.Windows.Data.IValueConverter

    ''' <summary>
    ''' Converts enum into description contained in the DescriptionAttribute
    ''' </summary>
    ''' <returns>Description of the enum member or the name of it</returns>
    Public Function [Convert](ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.[Convert]
        ' The parameter is a composite format, so "({0})" wraps the description in brackets; blank
        ' means the plain description.
        Dim format As String = TryCast(parameter, String)

        If String.IsNullOrWhiteSpace(format) Then
            format = "{0}"
        End If

        If value Is Nothing Then
            Return ""
        End If

        Try
            ' IsDefined throws for a value that is not an enum; the catch turns that into
            ' UnsetValue as well.
            If Not [Enum].IsDefined(value.GetType(), value) Then
                Return DependencyProperty.UnsetValue
            End If
        Catch e As Exception
            Return DependencyProperty.UnsetValue
        End Try
        ' Rebuilds a typed enum value from its name so it can be cast to [Enum] below.
        Dim EnumValue As Object = [Enum].Parse(value.[GetType](), value.ToString())
        If EnumValue Is Nothing Then
            Return ""
        End If

        Return String.Format(format, EnumFunctions.GetEnumDescription(DirectCast(EnumValue, [Enum])))
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' A two-way binding would push Nothing back to the source.
        Return Nothing
    End Function
End Class
