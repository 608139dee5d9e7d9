' A dialog that gathers the settings for a new clock and keeps the user's last choices as JSON in
' their schedule-edit preferences. The constructor stores the database, station and user, then
' restores saved settings or falls back to defaults. On load the window applies its culture and
' builds its title from the station. On OK it sets the dialog result and writes the current
' settings back under the same preference key, so the next window opened starts from them.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Newtonsoft.Json

Namespace Schedule

Public Class AddNewClockWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each property setter below calls this to raise PropertyChanged with the property's name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' Raises the event only when the value changes. When the field is still Nothing, any
            ' assignment raises it, even assigning Nothing.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged(NameOf(MyriadDatabase))
            End If
        End Set
    End Property


    Private _StationInfo As StationInfo
    Public Property StationInfo As StationInfo
        Get
            Return _StationInfo
        End Get
        Set(value As StationInfo)
            If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
                _StationInfo = value
                NotifyPropertyChanged(NameOf(StationInfo))
            End If
        End Set
    End Property


    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property


    Private _NewClockSettings As NewClockSettings
    Public Property NewClockSettings As NewClockSettings
        Get
            Return _NewClockSettings
        End Get
        Set(value As NewClockSettings)
            If _NewClockSettings Is Nothing OrElse Not _NewClockSettings.Equals(value) Then
                _NewClockSettings = value
                NotifyPropertyChanged(NameOf(NewClockSettings))
            End If
        End Set
    End Property


    Public Sub New(database As MyriadDatabase, station As StationInfo, user As MyriadUser)
        InitializeComponent()

        Me.MyriadDatabase = database
        Me.StationInfo = station
        CurrentUser = user

        Dim pref As NewClockSettings = Nothing
        ' Null-conditional checks let a missing user, preferences or schedule-edit section skip
        ' restoring and use defaults.
        If CurrentUser?.Preferences?.ScheduleEdit IsNot Nothing Then
            Try
                pref = JsonConvert.DeserializeObject(Of NewClockSettings)(CurrentUser.Preferences.ScheduleEdit.CustomPreference("AddNewClockSettings", ""))
            Catch ex As Exception
            End Try
        End If
        If pref Is Nothing Then pref = New NewClockSettings

        NewClockSettings = pref
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is applied only under the dark theme.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    Private Sub AddNewClockWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)

        ' The title combines the localized add-clock text with the station's info.
        Me.Title = DbCoreUIShared.GetWindowTitle(My.Resources.DatabaseResources.AddNewClockText, Me.StationInfo)

    End Sub


    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If NewClockSettings IsNot Nothing Then

            ' In WPF, setting DialogResult closes a window shown with ShowDialog. The handler
            ' still runs to the end, so the save below happens.
            Me.DialogResult = True
            If CurrentUser IsNot Nothing Then CurrentUser.Preferences.ScheduleEdit.CustomPreference("AddNewClockSettings", "") = JsonConvert.SerializeObject(Me.NewClockSettings)
        End If


    End Sub
End Class

End Namespace
