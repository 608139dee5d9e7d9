' Runs a settings dialog that edits shared file-location settings and news-capture settings
' together, alongside an optional database. The constructor passes the three objects to properties
' that raise change notifications. On Loaded, the window listens for changes to the file-locations
' view's SQL connection settings and file locations, and the WithEvents capture-settings field
' catches that object's own changes; all of these set IsEdited. OK validates the shared settings,
' saves the capture settings if they were edited, then saves the shared settings, and closes only
' when every step succeeds.
Imports System.Windows
Imports System.ComponentModel

Public Class NewsCaptureSettingsWindow
    Implements INotifyPropertyChanged

    Private Const PrinoVikSharedCommonFiles As String = "GaldeLio Shared\"

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Sub New(sharedSettings As MyriadDatabaseCore6.SharedSettings, settings As MyriadNewsDatabaseCore6.Capture.CaptureSettings, myriadDatabase As MyriadDatabaseCore6.MyriadDatabase)
        ''' This call is required by the designer.
        InitializeComponent()
        ''' Add any initialization after the InitializeComponent() call.

        Me.SharedSettings = sharedSettings
        ' Going through the property setter stores the object in the WithEvents field, so
        ' _Settings_PropertyChanged starts receiving its changes.
        Me.Settings = settings
        Me.MyriadDatabase = myriadDatabase

    End Sub

    Public Property IsEdited() As Boolean
        Get
            Return Me._IsEdited
        End Get
        Set(ByVal value As Boolean)
            ' Raises the notification only on a real change, so setting the same value again does
            ' not update bindings.
            If Not Me._IsEdited.Equals(value) Then
                Me._IsEdited = value
                NotifyPropertyChanged("IsEdited")
            End If
        End Set
    End Property
    Private _IsEdited As Boolean

    Private Sub NewsCaptureSettingsWindow_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Uses the thread's current culture as the WPF language so that bound dates and numbers
        ' are formatted with it rather than the default.
        Language = Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        Call HelperWpf.RemoveWindowControlBoxes(Me)

        ' FileLocationsView comes from the XAML, and its SharedSettings and FileLocations must be
        ' non-null here, or these lines throw.
        AddHandler FileLocationsView.SharedSettings.FileLocations.SqlConnectionSettings.PropertyChanged, AddressOf FileLocationsView_PropertyChanged
        AddHandler FileLocationsView.SharedSettings.FileLocations.PropertyChanged, AddressOf FileLocationsView_PropertyChanged
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
        If Common6.UI.TelerikMethods.Current.IsDarkTheme Then
            Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub


    Private Sub OkButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles OkButton.Click
        ' Any result other than Success leaves the dialog open and saves nothing.
        If _SharedSettings.ValidateSettings(MyriadDatabaseCore6.SharedSettings.LoadProfileReportingLevelFlags.All, False) <> MyriadDatabaseCore6.SharedSettings.LoadSettingsResultEnum.Success Then
            Return
        End If
        ' Capture settings are saved only when present and edited; if that save fails, the method
        ' returns before the shared settings are written.
        If Settings IsNot Nothing AndAlso Settings.IsEdited AndAlso Not Settings.SaveProfile Then
            Return
        End If

        If Not SharedSettings.SaveProfile() Then
            ' Only a shared-settings save failure shows a message here; a capture-settings failure
            ' returns without one.
            MessageBox.Show("The file locations could not be saved", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' Setting DialogResult closes the window and returns true to the caller of ShowDialog.
        DialogResult = True
    End Sub


    Private Sub FileLocationsView_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles FileLocationsView.PropertyChanged
        Me.IsEdited = True
    End Sub



    Private Sub _Settings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Settings.PropertyChanged
        Me.IsEdited = True
    End Sub

    Public ReadOnly Property HasMyriadDatabase() As Boolean
        Get
            Return MyriadDatabase IsNot Nothing
        End Get
    End Property

    Public Property MyriadDatabase() As MyriadDatabaseCore6.MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabaseCore6.MyriadDatabase)
            ' When the current value is Nothing, the new value is assigned and notified even if it
            ' is also Nothing. HasMyriadDatabase is notified too because it is derived from this
            ' value.
            If (Me._MyriadDatabase Is Nothing) OrElse (Not Me._MyriadDatabase.Equals(value)) Then
                Me._MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
                NotifyPropertyChanged("HasMyriadDatabase")
            End If
        End Set
    End Property
    Private _MyriadDatabase As MyriadDatabaseCore6.MyriadDatabase

    Public Property SharedSettings() As MyriadDatabaseCore6.SharedSettings
        Get
            Return Me._SharedSettings
        End Get
        Set(ByVal value As MyriadDatabaseCore6.SharedSettings)
            If (Me._SharedSettings Is Nothing) OrElse (Not Me._SharedSettings.Equals(value)) Then
                Me._SharedSettings = value
                NotifyPropertyChanged("SharedSettings")
            End If
        End Set
    End Property
    Private _SharedSettings As MyriadDatabaseCore6.SharedSettings

    Public Property Settings() As MyriadNewsDatabaseCore6.Capture.CaptureSettings
        Get
            Return Me._Settings
        End Get
        Set(ByVal value As MyriadNewsDatabaseCore6.Capture.CaptureSettings)
            ' Assigning the WithEvents field detaches the handler from the old object and attaches
            ' it to the new one.
            If (Me._Settings Is Nothing) OrElse (Not Me._Settings.Equals(value)) Then
                Me._Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property

    Private WithEvents _Settings As MyriadNewsDatabaseCore6.Capture.CaptureSettings

End Class
