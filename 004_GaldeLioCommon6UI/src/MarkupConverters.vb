Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows.Media

' Converters that XAML writes in place as markup extensions, each one set up by its properties:
' {UI:LogicalSwitch TrueValue=..., FalseValue=...} and the like.

''' <summary>
''' Base of the converters written in place: the extension hands out itself.
''' </summary>
Public MustInherit Class MarkupValueConverter
    Inherits MarkupExtension
    Implements IValueConverter

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public MustOverride Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

    Public Overridable Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' True only for a Boolean True, or a text that reads as True.
    ''' </summary>
    Protected Shared Function IsTrue(value As Object) As Boolean
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim result As Boolean
        Return value IsNot Nothing AndAlso Boolean.TryParse(value.ToString(), result) AndAlso result
    End Function
End Class

''' <summary>
''' Formats the bound value and the converter parameter with <see cref="[String]"/>: the value is
''' {0} and the parameter {1}, or the other way round when NumberLast is set.
''' </summary>
Public Class StringResourceConverter
    Inherits MarkupValueConverter

    Public Property [String] As String = "{0}"
    Public Property NumberLast As Boolean

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        If NumberLast Then Return String.Format(culture, [String], parameter, value)
        Return String.Format(culture, [String], value, parameter)
    End Function
End Class

''' <summary>
''' The bound Boolean, inverted when ValueNot is set, and-ed with IsEnabled.
''' </summary>
Public Class LogicalCombiner
    Inherits MarkupValueConverter

    Public Property ValueNot As Boolean
    Public Property IsEnabled As Boolean = True

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Dim result As Boolean = IsTrue(value)
        If ValueNot Then result = Not result
        Return result AndAlso IsEnabled
    End Function
End Class

''' <summary>
''' TrueValue for a True binding, else FalseValue.
''' </summary>
Public Class LogicalSwitch
    Inherits MarkupValueConverter

    Public Property TrueValue As Object
    Public Property FalseValue As Object

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return If(IsTrue(value), TrueValue, FalseValue)
    End Function
End Class

''' <summary>
''' The inverse of the bound Boolean.
''' </summary>
Public Class ValueNotConverter
    Inherits MarkupValueConverter

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return Not IsTrue(value)
    End Function

    Public Overrides Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return Not IsTrue(value)
    End Function
End Class

''' <summary>
''' Shows what belongs to the local engine only: visible when the binding is True, else collapsed.
''' </summary>
Public Class LocalVisibilityConverter
    Inherits MarkupValueConverter

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return If(IsTrue(value), Visibility.Visible, Visibility.Collapsed)
    End Function
End Class

''' <summary>
''' Nothing collapses the element; any other value shows it.
''' </summary>
Public Class NullToVisibilityCollapsedConverter
    Inherits MarkupValueConverter

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return If(value Is Nothing, Visibility.Collapsed, Visibility.Visible)
    End Function
End Class

''' <summary>
''' A blank or missing string collapses the element; text shows it.
''' </summary>
Public Class HasStringToVisibilityCollapsedConverter
    Inherits MarkupValueConverter

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        Return If(String.IsNullOrWhiteSpace(TryCast(value, String)), Visibility.Collapsed, Visibility.Visible)
    End Function
End Class

''' <summary>
''' The items of a model for an ItemsControl: a list gives its items, any other model is the one
''' item.
''' </summary>
Public Class ModelItemsConverter
    Inherits MarkupValueConverter

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        If value Is Nothing Then Return Nothing
        If TypeOf value Is IEnumerable AndAlso TypeOf value IsNot String Then Return value
        Return New Object() {value}
    End Function
End Class

''' <summary>
''' The resource named by the property whose name is the bound value: V5 or V6. A name is looked
''' up from the element the binding is on; any other value is given as it is.
''' </summary>
Public Class StaticResourceConverter
    Inherits MarkupValueConverter

    Public Property V5 As Object
    Public Property V6 As Object

    Private _Target As WeakReference

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim target = TryCast(serviceProvider?.GetService(GetType(IProvideValueTarget)), IProvideValueTarget)
        If target IsNot Nothing AndAlso TypeOf target.TargetObject Is FrameworkElement Then _Target = New WeakReference(target.TargetObject)
        Return Me
    End Function

    Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
        If value Is Nothing Then Return Nothing
        Dim key As Object
        Select Case value.ToString()
            Case "V5"
                key = V5
            Case "V6"
                key = V6
            Case Else
                Return Nothing
        End Select
        If TypeOf key IsNot String Then Return key
        Dim element = TryCast(_Target?.Target, FrameworkElement)
        If element IsNot Nothing Then Return element.TryFindResource(key)
        Return Application.Current?.TryFindResource(key)
    End Function
End Class

Public Enum MathOperation
    Add
    Subtract
    Multiply
    Divide
End Enum

''' <summary>
''' {UI:MathOperation Divide} in XAML: the operation as a value.
''' </summary>
Public Class MathOperationExtension
    Inherits MarkupExtension

    Public Sub New()
    End Sub

    Public Sub New(operation As MathOperation)
        Me.Operation = operation
    End Sub

    <ConstructorArgument("operation")>
    Public Property Operation As MathOperation

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Operation
    End Function
End Class

''' <summary>
''' {UI:Double 0.9} in XAML: the number as a Double.
''' </summary>
Public Class DoubleExtension
    Inherits MarkupExtension

    Public Sub New()
    End Sub

    Public Sub New(value As Double)
        Me.Value = value
    End Sub

    <ConstructorArgument("value")>
    Public Property Value As Double

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Value
    End Function
End Class

''' <summary>
''' {UI:Image Resource=Key} in XAML: an Image showing the image resource of that key.
''' </summary>
Public Class ImageExtension
    Inherits MarkupExtension

    Public Property Resource As Object

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim image As New System.Windows.Controls.Image With {.Stretch = Stretch.None}
        If Resource IsNot Nothing Then image.SetResourceReference(System.Windows.Controls.Image.SourceProperty, Resource)
        Return image
    End Function
End Class

''' <summary>
''' Applies the operation of the third value to the first by the second: numbers, colours and
''' solid brushes (each colour channel, kept within 0 to 255).
''' </summary>
Public Class MathConverter
    Inherits MarkupExtension
    Implements IMultiValueConverter

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values Is Nothing OrElse values.Length < 3 OrElse TypeOf values(2) IsNot MathOperation Then Return DependencyProperty.UnsetValue
        Dim operand As Double
        If values(1) Is Nothing OrElse values(1) Is DependencyProperty.UnsetValue OrElse Not Double.TryParse(System.Convert.ToString(values(1), CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, operand) Then Return DependencyProperty.UnsetValue
        Dim operation As MathOperation = DirectCast(values(2), MathOperation)

        Dim brush = TryCast(values(0), SolidColorBrush)
        If brush IsNot Nothing Then Return New SolidColorBrush(Apply(brush.Color, operand, operation))
        If TypeOf values(0) Is Color Then Return Apply(DirectCast(values(0), Color), operand, operation)
        Dim number As Double
        If values(0) IsNot Nothing AndAlso Double.TryParse(System.Convert.ToString(values(0), CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return Apply(number, operand, operation)
        Return DependencyProperty.UnsetValue
    End Function

    Private Shared Function Apply(value As Double, operand As Double, operation As MathOperation) As Double
        Select Case operation
            Case MathOperation.Add
                Return value + operand
            Case MathOperation.Subtract
                Return value - operand
            Case MathOperation.Multiply
                Return value * operand
            Case Else
                Return value / operand
        End Select
    End Function

    Private Shared Function Apply(colour As Color, operand As Double, operation As MathOperation) As Color
        Dim channel = Function(c As Byte) CByte(Math.Max(0, Math.Min(255, Math.Round(Apply(c, operand, operation)))))
        Return Color.FromArgb(colour.A, channel(colour.R), channel(colour.G), channel(colour.B))
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
