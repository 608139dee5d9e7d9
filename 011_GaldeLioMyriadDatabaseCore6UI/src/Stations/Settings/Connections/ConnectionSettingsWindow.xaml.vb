' Edits one connection's settings in a modal dialog by working on a JSON-cloned copy, so the
' caller's object changes only when the user confirms. Each Edit function sets ConnectionType,
' clones its argument, assigns the clone to Settings and calls ShowDialog. The OK handler
' validates and sets DialogResult, and on True the function copies the edited values back onto the
' original. The window is meant to be shown through one of these functions, because the OK handler
' reads Settings, which stays Nothing otherwise.
Imports System.ComponentModel
Imports System.Windows
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections

Namespace Stations.Settings.Connections
Public Class SettingsWindow
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Declared without a type, so calls on it bind late; it is told of OK and Cancel by the button
    ''' handlers.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New Metrics.WindowWatcher(Me)
    Private _ConnectionType As ConnectionTypeEnum
    Private _Settings As SettingsBase

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        MyBase.OnSourceInitialized(e)
        ' The hook is attached only under the dark theme, and here because the window's native
        ' handle exists once the source is initialized.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub
    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Only remote database connections need extra steps. The password is read from the details
        ' view into the working copy before validation, so GetSettingsErrors sees it.
        Select Case ConnectionType
            Case ConnectionTypeEnum.VirtualDatabase
                'Retrieve password from password box.
                RemoteDatabaseSettings.Password = RemoteDatabaseDetailsView.GetPassword
                ' Description.
                If String.IsNullOrWhiteSpace(Settings.Description) Then
                    MessageBox.Show(My.Resources.GeneralResources.PleaseEnterADescriptionForThisConnectionText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
        End Select

        Dim settingsErrors As String = Settings.GetSettingsErrors
        ' In Visual Basic, Nothing compares equal to "", so a null or empty error string means
        ' valid, and any text at all blocks OK; setting DialogResult to True closes the dialog and
        ' makes ShowDialog return True.
        If Not settingsErrors > "" Then
            _WindowWatcher.UserClickedOk()
            DialogResult = True
        Else
            ' The resource text receives a line break and the error list as its format arguments;
            ' the dialog stays open for correction.
            MessageBox.Show(String.Format(My.Resources.DatabaseResources.ThisConnectionHasNotBeenFullyConfiguredErrorText, vbCrLf, settingsErrors), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' DialogResult is not set here, so ShowDialog yields False or Nothing and the Edit
        ' functions discard the working copy.
        _WindowWatcher.UserClickedCancel()
    End Sub
    Public Property ConnectionType As ConnectionTypeEnum
        Get
            Return _ConnectionType
        End Get
        Set(value As ConnectionTypeEnum)
            ' Skips notification when the type is unchanged, so bindings refresh only on a real
            ' change.
            If Not _ConnectionType.Equals(value) Then
                _ConnectionType = value
                NotifyPropertyChanged("ConnectionType")
            End If
        End Set
    End Property
    Public Property Settings As SettingsBase
        Get
            Return _Settings
        End Get
        Set(value As SettingsBase)
            ' The three typed views are computed from _Settings, so they are notified alongside
            ' Settings; at most one is non-null at a time.
            If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
                NotifyPropertyChanged("EncoderSettings")
                NotifyPropertyChanged("OcpSettings")
                NotifyPropertyChanged("RemoteDatabaseSettings")
            End If
        End Set
    End Property
    ''' <summary>
    ''' TryCast yields Nothing when the current settings are another type, letting bindings for
    ''' other types stay empty.
    ''' </summary>
    Public ReadOnly Property EncoderSettings As EncoderSettings
        Get
            Return TryCast(_Settings, EncoderSettings)
        End Get
    End Property
    Public ReadOnly Property OcpSettings As OcpSettings
        Get
            Return TryCast(_Settings, OcpSettings)
        End Get
    End Property
    Public ReadOnly Property RemoteDatabaseSettings As RemoteDatabaseSettings
        Get
            Return TryCast(_Settings, RemoteDatabaseSettings)
        End Get
    End Property

    Public Function EditEncoderSettings(ByRef encoderSettings As EncoderSettings) As Boolean
        ConnectionType = ConnectionTypeEnum.Encoder

        Dim result As Boolean
        ' Holds the same reference as the argument, so the caller's object is updated in place on
        ' OK.
        Dim workingSettingsElement As EncoderSettings = encoderSettings
        ' A serialize-then-deserialize round trip gives an independent copy, so Cancel leaves the
        ' original untouched.
        Dim workingSettings As EncoderSettings = JsonConvert.DeserializeObject(Of EncoderSettings)(JsonConvert.SerializeObject(encoderSettings))
        Settings = workingSettings

        ' GetValueOrDefault maps a Nothing result, such as closing without a DialogResult, to
        ' False.
        Dim settingsOk As Boolean = ShowDialog().GetValueOrDefault
        If settingsOk Then
            workingSettingsElement.Description = Settings.Description
            workingSettingsElement.IsEnabled = Settings.IsEnabled
            workingSettingsElement.ComputerAddress = Settings.ComputerAddress
            workingSettingsElement.ComputerPort = Settings.ComputerPort
            ' Type-specific fields not copied above travel through the settings string round trip.
            workingSettingsElement.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            result = True
        Else
            Close()
            result = False
        End If

        Return result
    End Function
    Public Function EditOcpSettings(ByRef ocpSettings As OcpSettings) As Boolean
        ConnectionType = ConnectionTypeEnum.Ocp

        Dim result As Boolean
        Dim workingSettingsElement As OcpSettings = ocpSettings
        Dim workingSettings As OcpSettings = JsonConvert.DeserializeObject(Of OcpSettings)(JsonConvert.SerializeObject(ocpSettings))
        Settings = workingSettings

        Dim settingsOk As Boolean = ShowDialog().GetValueOrDefault
        If settingsOk Then
            workingSettingsElement.Description = Settings.Description
            workingSettingsElement.IsEnabled = Settings.IsEnabled
            workingSettingsElement.ComputerAddress = Settings.ComputerAddress
            workingSettingsElement.ComputerPort = Settings.ComputerPort
            workingSettingsElement.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            result = True
        Else
            Close()
            result = False
        End If

        Return result
    End Function
    Public Function EditRemoteDatabaseSettings(ByRef remoteSettings As RemoteDatabaseSettings) As Boolean
        ConnectionType = ConnectionTypeEnum.VirtualDatabase

        Dim result As Boolean
        Dim workingSettings As RemoteDatabaseSettings = JsonConvert.DeserializeObject(Of RemoteDatabaseSettings)(JsonConvert.SerializeObject(remoteSettings))
        ' Username and Password are copied by hand after the clone, so the working copy has them
        ' whatever the JSON round trip carries.
        workingSettings.Username = remoteSettings.Username
        workingSettings.Password = remoteSettings.Password
        Settings = workingSettings
        ' The password field in the view is filled separately, as it is read back from the view
        ' rather than from Settings.
        RemoteDatabaseDetailsView.SetPassword(remoteSettings.Password)

        Dim settingsOk As Boolean = ShowDialog().GetValueOrDefault
        If settingsOk Then
            ' Each field is copied back explicitly, so a new RemoteDatabaseSettings property is
            ' not returned unless added here.
            remoteSettings.ConnectByProfile = workingSettings.ConnectByProfile
            remoteSettings.ProfileName = workingSettings.ProfileName
            remoteSettings.DatabaseName = workingSettings.DatabaseName
            remoteSettings.Description = workingSettings.Description
            remoteSettings.IsEnabled = workingSettings.IsEnabled
            remoteSettings.ComputerAddress = workingSettings.ComputerAddress
            remoteSettings.ComputerPort = workingSettings.ComputerPort
            remoteSettings.FullReplication = workingSettings.FullReplication
            remoteSettings.RemoteMediaBrowsing = workingSettings.RemoteMediaBrowsing
            remoteSettings.Username = workingSettings.Username
            ' The password comes from the view, which holds the user's latest entry.
            remoteSettings.Password = RemoteDatabaseDetailsView.GetPassword
            Close()
            result = True
        Else
            Close()
            result = False
        End If

        Return result
    End Function
End Class
End Namespace
