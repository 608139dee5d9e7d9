Imports System.Windows

''' <summary>
''' Gives windows the theme's background and text colours, following later changes of theme.
''' </summary>
Public NotInheritable Class BackgroundColourManager

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The window takes its background and foreground from the theme brushes.
    ''' </summary>
    Public Shared Sub HookWindowForBackground(ByVal window As Window)
        If window Is Nothing Then Return
        window.SetResourceReference(Window.BackgroundProperty, ThemeResourceKeys.MainBackgroundBrushKey)
        window.SetResourceReference(Window.ForegroundProperty, ThemeResourceKeys.MainForegroundBrushKey)
    End Sub

End Class
