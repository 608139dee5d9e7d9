Imports System.Windows.Media
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converters a Color Value Into a <see cref="LinearGradientBrush"/></summary>
''' <remarks></remarks>
Public Class ColorToGradientBrushValueConverter
    Implements IValueConverter
    ''' <summary>
    ''' There is one cache per gradient type, keyed by colour. Each brush is built once and the same
    ''' instance is returned to every binding that asks for that colour.
    ''' </summary>
    Private Shared ReadOnly SimpleBrushCache As New Dictionary(Of Color, Brush)
    Private Shared ReadOnly CenterBrushCache As New Dictionary(Of Color, Brush)
    Private Shared ReadOnly CenterBumpBrushCache As New Dictionary(Of Color, Brush)

    ''' <summary>Used to determine how to create a brush</summary>
    Public Enum GradientType
        ''' <summary>Simple gradient from a color to its lighter equivalent.</summary>
        SimpleSweep = 1
        ''' <summary>Gradient from a light color In the center to a darker shade at the start and end</summary>
        CenterHighlight = 2
        ''' <summary>Simillar to  <see cref="CenterHighlight" /> but with a more ''bump ''</summary>
        CenterBump = 3
    End Enum

    ''' <summary> Converts the value to a <see cref="LinearGradientBrush" /> </summary>
    ''' <param name="value">The value To Convert. AS a color</param>
    ''' <param name="parameter">A <see cref="GradientType" />enum used to determine the type of brush to create</param>
    ''' <returns> Returns the value As a <see cref="LinearGradientBrush" /> or Nothing.</returns>
    ''' <exception cref="InvalidOperationException"> Thrown if the conversion is not supported.</exception>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Nothing passes through, and any other value that is not a Color throws.
        If value Is Nothing Then Return Nothing

        ' A missing parameter, or one that is not a GradientType, gives SimpleSweep. A plain XAML
        ' string such as "CenterBump" is not a GradientType, so it also gets SimpleSweep.
        Dim g As GradientType = GradientType.SimpleSweep
        If TypeOf (parameter) Is GradientType Then
            g = CType(parameter, GradientType)
        End If
        If TypeOf (value) Is Color Then
            Dim c As Color = CType(value, Color)
            Dim grad As Dictionary(Of Color, Brush)
            Select Case g
                Case GradientType.SimpleSweep
                    grad = SimpleBrushCache
                Case GradientType.CenterHighlight
                    grad = CenterBrushCache
                ' Any other GradientType value, including undefined numbers, uses the CenterBump
                ' cache and shape.
                Case Else
                    grad = CenterBumpBrushCache
            End Select
            Dim Brush As LinearGradientBrush = Nothing
            If Not grad.TryGetValue(c, Brush) Then
                Brush = New LinearGradientBrush()
                With Brush
                    ' Color.Multiply scales alpha along with the colour, so an opaque colour would
                    ' drop to alpha 191 at 0.75; alpha is forced back to 255.
                    Dim Color0 As Color = Color.Multiply(c, 0.75F)
                    Color0.A = 255
                    Select Case g
                        Case GradientType.SimpleSweep
                            ' Diagonal sweep from the full colour at the top-left to the darker
                            ' shade at the bottom-right.
                            .StartPoint = New Point(0, 0)
                            .EndPoint = New Point(1, 1)
                            .GradientStops.Add(New GradientStop(c, 0))
                            .GradientStops.Add(New GradientStop(Color0, 1))
                        Case GradientType.CenterHighlight
                            ' Vertical gradient that is darker at the top and bottom, with the
                            ' full colour at the middle.
                            .StartPoint = New Point(0.5, 0)
                            .EndPoint = New Point(0.5, 1)
                            .GradientStops.Add(New GradientStop(Color0, 0))
                            .GradientStops.Add(New GradientStop(c, 0.5))
                            .GradientStops.Add(New GradientStop(Color0, 1))
                        Case Else
                            .StartPoint = New Point(0.5, 0)
                            .EndPoint = New Point(0.5, 1)
                            ' Color1 is a half-strength shade with alpha reset the same way. Stops
                            ' at 0, 0.1, 0.5, 0.9 and 1 give dark edges, a quick step to the 75%
                            ' shade, then a rise to the full colour at the centre.
                            Dim Color1 As Color = Color.Multiply(c, 0.5F)
                            Color1.A = 255
                            .GradientStops.Add(New GradientStop(Color1, 0))
                            .GradientStops.Add(New GradientStop(Color0, 0.1))
                            .GradientStops.Add(New GradientStop(c, 0.5))
                            .GradientStops.Add(New GradientStop(Color0, 0.9))
                            .GradientStops.Add(New GradientStop(Color1, 1))
                    End Select
                End With
                ' Cached brushes are shared, so changing one would change every element using that
                ' colour and type.
                grad.Add(c, Brush)
            End If
            Return Brush
        Else
            Dim valueType As Type = value.GetType()
            Throw New InvalidOperationException("Unsupported type [" & valueType.Name & "]")
        End If
    End Function

    ''' <summary>Not currently Implemented</summary>
    ''' <exception cref="NotImplementedException">Not currently implemented</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
