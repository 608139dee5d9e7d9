Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports Telerik.Windows.Controls

''' <summary>
''' The programs' colour theme: which theme is in use, and setting it, which loads the control
''' palette's colours and puts the theme brushes in the application's resources.
''' </summary>
Public Class TelerikMethods

    Public Enum ThemeEnum
        Office14
        Light
        Dark
    End Enum

    Private Shared ReadOnly _Current As New TelerikMethods

    ''' <summary>
    ''' The theme in use by this program.
    ''' </summary>
    Public Shared ReadOnly Property Current As TelerikMethods
        Get
            Return _Current
        End Get
    End Property

    Private Sub New()
    End Sub

    Public Property Theme As ThemeEnum = ThemeEnum.Office14

    Public ReadOnly Property IsDarkTheme As Boolean
        Get
            Return Theme = ThemeEnum.Dark
        End Get
    End Property

    ''' <summary>
    ''' The dictionary of theme brushes last added, replaced by the next call.
    ''' </summary>
    Private Shared _ThemeDictionary As ResourceDictionary

    ''' <summary>
    ''' Makes the theme current: the palette takes its colours, and a dictionary of the theme's
    ''' brushes under <see cref="ThemeResourceKeys"/> replaces the one added before.
    ''' </summary>
    Public Shared Sub SetTheme(ByVal theme As ThemeEnum, ByVal mergedDictionaries As Collection(Of ResourceDictionary))
        Current.Theme = theme

        Dim palette As Office2019Palette = Office2019Palette.Palette
        Dim accentForeground As Color
        If theme = ThemeEnum.Dark Then
            palette.MainBackgroundColor = Color.FromRgb(&H26, &H26, &H26)
            palette.MainForegroundColor = Color.FromRgb(&HFF, &HFF, &HFF)
            palette.AlternativeBackgroundColor = Color.FromRgb(&H32, &H32, &H32)
            palette.SecondaryBackgroundColor = Color.FromRgb(&H44, &H44, &H44)
            palette.AccentBackgroundColor = Color.FromRgb(&H2B, &H57, &H9A)
            palette.ButtonBackgroundColor = Color.FromRgb(&H3C, &H3C, &H3C)
            accentForeground = Colors.White
        Else
            palette.MainBackgroundColor = Color.FromRgb(&HFF, &HFF, &HFF)
            palette.MainForegroundColor = Color.FromRgb(&H26, &H26, &H26)
            palette.AlternativeBackgroundColor = Color.FromRgb(&HF3, &HF3, &HF3)
            palette.SecondaryBackgroundColor = Color.FromRgb(&HE1, &HE1, &HE1)
            palette.AccentBackgroundColor = Color.FromRgb(&H2B, &H57, &H9A)
            palette.ButtonBackgroundColor = Color.FromRgb(&HFD, &HFD, &HFD)
            accentForeground = Color.FromRgb(&H26, &H26, &H26)
        End If

        Dim themeDictionary As New ResourceDictionary
        themeDictionary(ThemeResourceKeys.MainBackgroundBrushKey) = New SolidColorBrush(palette.MainBackgroundColor)
        themeDictionary(ThemeResourceKeys.MainForegroundBrushKey) = New SolidColorBrush(palette.MainForegroundColor)
        themeDictionary(ThemeResourceKeys.AccentColours.LightBrushKey) = New SolidColorBrush(Color.FromArgb(&H40, palette.AccentBackgroundColor.R, palette.AccentBackgroundColor.G, palette.AccentBackgroundColor.B))
        themeDictionary(ThemeResourceKeys.AccentColours.LightForegroundBrushKey) = New SolidColorBrush(accentForeground)

        If mergedDictionaries IsNot Nothing Then
            If _ThemeDictionary IsNot Nothing Then mergedDictionaries.Remove(_ThemeDictionary)
            mergedDictionaries.Add(themeDictionary)
        End If
        _ThemeDictionary = themeDictionary
    End Sub

End Class
