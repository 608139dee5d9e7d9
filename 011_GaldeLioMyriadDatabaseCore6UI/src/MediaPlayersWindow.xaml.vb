' Hosts the media players view for a given engine. The constructor gives the engine to the view
' and starts its tile; closing stops the tile and detaches the engine. Loading applies the current
' culture as the UI language and removes the window's control boxes.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Markup
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaPlayersWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _MediaEngine As MediaEngine

    Sub New(engine As MediaEngine)
        InitializeComponent()
        _MediaEngine = engine
        MediaPlayersViewControl.MediaEngine = engine
        MediaPlayersViewControl.StartTile()
    End Sub

    ''' <summary>
    ''' Loaded can fire more than once, so this flag makes sure the control boxes are removed only
    ''' on the first load.
    ''' </summary>
    Private _BoxesRemoved As Boolean = False
    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Setting Language from the thread's culture makes WPF bindings format values the way the
        ' user's culture expects.
        Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        If Not _BoxesRemoved Then
            _BoxesRemoved = True
            HelperWPF.RemoveWindowControlBoxes(Me)
        End If
    End Sub

    ''' <summary>
    ''' The tile is stopped first, and only then is the engine reference cleared, so the view no
    ''' longer holds the engine after the window closes.
    ''' </summary>
    Private Sub MediaPlayersWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        MediaPlayersViewControl.StopTile(True)
        MediaPlayersViewControl.MediaEngine = Nothing
    End Sub
    ''' <summary>
    ''' Runs once the window's native source exists. Only under a dark theme is the window hooked
    ''' for background handling.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub
End Class
