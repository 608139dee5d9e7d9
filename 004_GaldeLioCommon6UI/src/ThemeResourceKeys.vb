Imports System.Windows

''' <summary>
''' Keys of the theme brushes that <see cref="TelerikMethods.SetTheme"/> puts in the application's
''' resources; views take them as DynamicResource so they follow a change of theme.
''' </summary>
Public NotInheritable Class ThemeResourceKeys

    Private Sub New()
    End Sub

    Public Shared ReadOnly MainBackgroundBrushKey As New ComponentResourceKey(GetType(ThemeResourceKeys), "MainBackgroundBrush")
    Public Shared ReadOnly MainForegroundBrushKey As New ComponentResourceKey(GetType(ThemeResourceKeys), "MainForegroundBrush")

    ''' <summary>
    ''' The accent colours of the theme.
    ''' </summary>
    Public NotInheritable Class AccentColours

        Private Sub New()
        End Sub

        Public Shared ReadOnly LightBrushKey As New ComponentResourceKey(GetType(AccentColours), "LightBrush")
        Public Shared ReadOnly LightForegroundBrushKey As New ComponentResourceKey(GetType(AccentColours), "LightForegroundBrush")
    End Class

End Class
