' Turns a WPF Color into a LinearGradientBrush in one of three styles, chosen by a GradientType
' converter parameter. Brushes are built once for each colour and style, then served from shared
' per-style dictionaries. Later conversions of the same colour get the same brush instance.
' Nothing passes through as Nothing, and any other non-Color value throws.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace MyriadNewsDatabaseCore6
Public Class ColorToGradientBrushValueConverter
    Implements IValueConverter

    Public Enum GradientType
        SimpleSweep = 1
        CenterHighlight = 2
        CenterBump = 3
    End Enum

    ''' <summary>
    ''' The three caches are Shared, so every converter instance reuses them. Each distinct colour
    ''' adds one entry, and the shown code never removes one.
    ''' </summary>
    Private Shared ReadOnly SimpleBrushCache As New Dictionary(Of Color, Brush)
    Private Shared ReadOnly CenterBrushCache As New Dictionary(Of Color, Brush)
    Private Shared ReadOnly CenterBumpBrushCache As New Dictionary(Of Color, Brush)

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value Is Nothing Then Return Nothing

        ' SimpleSweep is used when the parameter is missing or is not an actual GradientType. For
        ' example, a plain string such as "2" written in XAML falls back to SimpleSweep.
        Dim gradType = GradientType.SimpleSweep
        If parameter IsNot Nothing AndAlso TypeOf parameter Is GradientType Then
            gradType = DirectCast(parameter, GradientType)
        End If

        If TypeOf value Is Color Then
            Dim valueColor = DirectCast(value, Color)

            Dim cache As Dictionary(Of Color, Brush)
            ' Case Else covers CenterBump and also any number cast to GradientType that is not 1
            ' or 2, so such values share the CenterBump cache and style.
            Select Case gradType
                Case GradientType.SimpleSweep
                    cache = SimpleBrushCache
                Case GradientType.CenterHighlight
                    cache = CenterBrushCache
                Case Else
                    cache = CenterBumpBrushCache
            End Select

            Dim lBrush As LinearGradientBrush = Nothing

            ' On a cache miss the brush is built and then added below. On a hit the stored brush
            ' is returned unchanged.
            If Not cache.TryGetValue(valueColor, lBrush) Then
                'They are 2 different coloured brushes with different opacity.. start and end are always transparent checkcolor to colour..

                lBrush = New LinearGradientBrush()

                ' Color.Multiply scales every channel by 0.75, alpha included, which gives a
                ' darker shade. Alpha is then put back to 255, so this shade is always fully
                ' opaque, whatever the input's opacity.
                Dim transparentColor = Color.Multiply(valueColor, 0.75F)
                transparentColor.A = 255

                With lBrush
                    Select Case gradType
                        ' The gradient runs diagonally from the top-left corner (the base colour)
                        ' to the bottom-right corner (the darker shade).
                        Case GradientType.SimpleSweep
                            .StartPoint = New Point(0, 0)
                            .EndPoint = New Point(1, 1)
                            .GradientStops.Add(New GradientStop(valueColor, 0))
                            .GradientStops.Add(New GradientStop(transparentColor, 1))
                        ' A vertical band with the darker shade at the top and bottom edges and
                        ' the base colour at the middle.
                        Case GradientType.CenterHighlight
                            .StartPoint = New Point(0.5, 0)
                            .EndPoint = New Point(0.5, 1)
                            .GradientStops.Add(New GradientStop(transparentColor, 0))
                            .GradientStops.Add(New GradientStop(valueColor, 0.5))
                            .GradientStops.Add(New GradientStop(transparentColor, 1))
                        ' Five vertical stops: the half-scaled colour at both edges, the 0.75
                        ' shade at 10% and 90%, and the base colour at the centre.
                        Case Else
                            .StartPoint = New Point(0.5, 0)
                            .EndPoint = New Point(0.5, 1)
                            ' Alpha is never reset for startColor, so Multiply halves it too. An
                            ' opaque input therefore gives edges at about half opacity.
                            Dim startColor = Color.Multiply(valueColor, 0.5F)
                            transparentColor.A = 255
                            .GradientStops.Add(New GradientStop(startColor, 0))
                            .GradientStops.Add(New GradientStop(transparentColor, 0.1))
                            .GradientStops.Add(New GradientStop(valueColor, 0.5))
                            .GradientStops.Add(New GradientStop(transparentColor, 0.9))
                            .GradientStops.Add(New GradientStop(startColor, 1))
                    End Select
                End With

                ' The brush is stored before it is returned, so the next request for this colour
                ' and style skips the build.
                cache.Add(valueColor, lBrush)
            End If

            ' The same brush object goes to every binding that asks for this colour and style, so
            ' a change made to it shows everywhere it is used.
            Return lBrush
        Else
            ' Values that are neither Nothing nor a Color throw InvalidOperationException naming
            ' their runtime type, for example "Unsupported type [String]".
            Dim sourceType = value.GetType
            Throw New InvalidOperationException("Unsupported type [" & sourceType.Name & "]")
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function


End Class
End Namespace
