' Turns a player section value into a themed Brush taken from the application's resources, for WPF
' bindings. The resource key is "Player" plus a section-specific name plus "Brush", or plus
' "DarkBrush" when the Telerik dark theme is active. None yields Nothing, so no brush is drawn.
' Values that are not defined, or that do not parse as CurrentSectionEnum, yield UnsetValue so the
' binding falls back. Conversion is one-way.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState

Public Class PlayerSectionToBrushConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return DependencyProperty.UnsetValue
        ' The value is round-tripped through its member name, so any enum whose member name
        ' matches a CurrentSectionEnum name is accepted.
        If Not [Enum].IsDefined(value.GetType(), value) Then Return DependencyProperty.UnsetValue
        Dim fieldInfo = [Enum].Parse(value.GetType(), value.ToString())
        ' For example, MainSection under the dark theme looks up "PlayerMainSectionDarkBrush".
        Dim Theme = If(TelerikMethods.Current.IsDarkTheme = True, "DarkBrush", "Brush")

        Dim sectionEnum As CurrentSectionEnum
        If [Enum].TryParse(fieldInfo.ToString(), sectionEnum) Then
            Select Case sectionEnum
                Case CurrentSectionEnum.PreIntro
                    ' FindResource raises an exception when the key is absent, so every key built
                    ' here must exist in application resources.
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerPreIntro" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.DuringIntro
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerDuringIntro" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.MainSection
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerMainSection" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.PreExtroFirst
                    ' The key says "FirstStage" rather than repeating the enum name, so resources
                    ' must be named accordingly; the same applies to the second stage.
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerPreExtroFirstStage" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.PreExtroSecond
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerPreExtroSecondStage" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.PostExtro
                    Dim myResourceDictionary = CType(Application.Current.FindResource("PlayerPostExtro" & Theme), Brush)
                    If myResourceDictionary IsNot Nothing Then Return myResourceDictionary
                Case CurrentSectionEnum.None
                    ' Returning Nothing clears the brush, unlike UnsetValue, which lets the target
                    ' fall back to its default.
                    Return Nothing
            End Select
        End If
        ' Reached when the name does not parse as CurrentSectionEnum or the section has no case
        ' above.
        Return DependencyProperty.UnsetValue
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return DependencyProperty.UnsetValue
    End Function
End Class
