' Hosts an AutoPlayerControl in a window and keeps it pointed at the view model passed to the
' constructor. The ViewModel setter forwards the same object to that control and raises
' PropertyChanged. This means InitializeComponent must run before the first assignment so the
' control exists. The constructor then shows the control's media browser and playlists.
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI

Namespace AutoPlayer
Partial Public Class EditAutoPlayerScheduleWindow
    Implements ComponentModel.INotifyPropertyChanged

    Private _WindowWatcher As New WindowWatcher(Me)

#Region " Observable Properties "

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

#Region " AutoPlayerViewModel Property "

    Private _ViewModel As AutoPlayerViewModel


    Public Property ViewModel As AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(ByVal value As AutoPlayerViewModel)
            ' The first assignment always goes through, even with Nothing. Later ones are skipped
            ' when the new value Equals the current one, so the control and listeners are not
            ' updated again.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value
                AutoPlayerControl.ViewModel = Me.ViewModel
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property


#End Region



#End Region

    Public Sub New(viewModel As AutoPlayerViewModel)

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.ViewModel = viewModel

        With Me.AutoPlayerControl
            .IsMediaBrowserVisible = True
            .IsPlaylistsVisible = True
        End With

    End Sub

    Protected Overrides Sub OnSourceInitialized(ByVal e As System.EventArgs)

        ' Runs once the window's source exists and hooks the background only while the dark theme
        ' is active.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)

    End Sub
End Class
End Namespace
