' Two WPF value converters turn a traffic incident priority into brushes for data binding: one
' gives a horizontal gradient background for each priority, the other a text foreground brush.
' Both accept a defined value of an enum type and match it to PriorityEnum by its member name.
' Anything else yields UnsetValue. The gradient brushes are built once, on the first Convert call,
' and kept in a shared dictionary. Neither converter converts back.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic.TrafficIncident

Namespace SmartInfo.Traffic
    Public Class PriorityToGradientBrushConverter
        Implements IValueConverter

        ''' <summary>
        ''' Shared cache holding one brush for each of Critical, High, Normal and Low. None has no
        ''' entry. The Normal brush keeps the colors of whichever theme was active when the cache
        ''' was built.
        ''' </summary>
        Private Shared Brushes As Dictionary(Of PriorityEnum, Brush)

        Private Shared Sub CreateBrushes()
            Brushes = New Dictionary(Of PriorityEnum, Brush)
            Dim values() As PriorityEnum = New PriorityEnum() {PriorityEnum.Critical, PriorityEnum.High, PriorityEnum.Normal, PriorityEnum.Low}
            For Each value In values
                Dim color1, color2 As Color
                Select Case value
                    Case PriorityEnum.Critical
                        color1 = Colors.Red
                        color2 = System.Windows.Media.Color.FromArgb(&HFF, &HFF, &H3F, &H3F)
                    Case PriorityEnum.High
                        color1 = Colors.Orange
                        color2 = System.Windows.Media.Color.FromArgb(&HFF, &HFF, &HAF, &H0)
                    Case PriorityEnum.Normal
                        If TelerikMethods.Current.IsDarkTheme Then
                            color1 = Colors.Goldenrod
                            color2 = System.Windows.Media.Color.FromArgb(&HFF, &H8F, &H67, &H10)
                        Else
                            color1 = Colors.Yellow
                            color2 = System.Windows.Media.Color.FromArgb(&HFF, &HFF, &HFF, &H3F)
                        End If
                    Case PriorityEnum.Low
                        color1 = Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor
                        color2 = Telerik.Windows.Controls.Office2019Palette.Palette.SecondaryBackgroundColor
                End Select
                ' The gradient runs horizontally from the centre to the right edge. Under the
                ' default Pad spread, the left half is plain color1. At x = 0.75 the color is an
                ' even blend of both stops.
                Dim gradientbrush As New LinearGradientBrush() With {.StartPoint = New System.Windows.Point(0.5, 0.5), .EndPoint = New System.Windows.Point(1, 0.5)}
                gradientbrush.GradientStops.Add(New GradientStop(color1, 0))
                gradientbrush.GradientStops.Add(New GradientStop(color2, 1))
                Brushes.Add(value, gradientbrush)
            Next value
        End Sub

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return System.Windows.DependencyProperty.UnsetValue
            ' Rejects numeric values that name no enum member, such as 99 cast to the enum, before
            ' Parse is reached.
            If Not [Enum].IsDefined(value.GetType, value) Then Return System.Windows.DependencyProperty.UnsetValue
            ' The value is turned into its member name and parsed again into PriorityEnum. This
            ' lets another enum type whose member names match PriorityEnum bind here too.
            Dim enumeratedValue = [Enum].Parse(value.GetType, value.ToString)
            Dim result As PriorityEnum
            ' The first call fills the cache. Later calls reuse the same brush instances.
            If Brushes Is Nothing Then CreateBrushes()
            If [Enum].TryParse(Of PriorityEnum)(enumeratedValue.ToString, result) Then
                Select Case result
                    Case PriorityEnum.Critical
                        Return Brushes(PriorityEnum.Critical)
                    Case PriorityEnum.High
                        Return Brushes(PriorityEnum.High)
                    Case PriorityEnum.Normal
                        Return Brushes(PriorityEnum.Normal)
                    Case PriorityEnum.Low
                        Return Brushes(PriorityEnum.Low)
                    ' Returning Nothing clears the background. UnsetValue would instead make the
                    ' binding fall back to its FallbackValue or the property default.
                    Case PriorityEnum.None
                        Return Nothing
                End Select
            End If
            ' Reached when the name is not a PriorityEnum member.
            Return System.Windows.DependencyProperty.UnsetValue
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Works only one way, from priority to brush.
            Return System.Windows.DependencyProperty.UnsetValue
        End Function
    End Class

    Public Class PriorityToTextBrushConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return System.Windows.DependencyProperty.UnsetValue
            If Not [Enum].IsDefined(value.GetType, value) Then Return System.Windows.DependencyProperty.UnsetValue
            Dim enumeratedValue = [Enum].Parse(value.GetType, value.ToString)
            Dim result As PriorityEnum
            If [Enum].TryParse(Of PriorityEnum)(enumeratedValue.ToString, result) Then
                ' Critical text is white so it stands out on the red gradient. Every other
                ' priority gets a new brush in the palette's main foreground color on each call.
                If result = PriorityEnum.Critical Then
                    Return System.Windows.Media.Brushes.White
                Else
                    Return New SolidColorBrush(Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)
                End If
            End If
            Return System.Windows.DependencyProperty.UnsetValue
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Works only one way, from priority to brush.
            Return System.Windows.DependencyProperty.UnsetValue
        End Function
    End Class
End Namespace
