Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Collections.ObjectModel
Imports Prism.Commands
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports System.Windows.Controls
Imports GaldeLio.Common6.Exceptions
Imports Xceed.Wpf.DataGrid.Export
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.UI.Connections
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6.Credentials
Imports GaldeLio.Common6.Validation

Partial Friend Class DatabaseSettingsWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Callers pass property names as literal strings. A name that does not match the property
        ' exactly leaves its bindings stale.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    'callback to watch for window closing, user clicks cancel etc.
    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        ' OnSourceInitialized is the first point at which the window has a native handle, which
        ' the background hook needs. Light themes skip the hook.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

#Region " Controls "
#End Region

#Region " Window fields "
    'A container for the DatabaseSettings used by this dialog, that avoids compromising the instance managed by Myriad
    'in the event of the used clicking CANCEL.
    Public Property DatabaseSettings As DatabaseSettings
        Get
            Return _DatabaseSettings
        End Get
        Set(ByVal value As DatabaseSettings)
            ' When no settings are held yet, any value is taken and announced, even Nothing. After
            ' that, a value the current settings count as Equal is ignored and raises no change.
            If _DatabaseSettings Is Nothing OrElse Not _DatabaseSettings.Equals(value) Then
                _DatabaseSettings = value
                NotifyPropertyChanged("DatabaseSettings")
            End If
        End Set
    End Property

    'Saving the database handle that owns this window in-order to call the SaveSettings method when changes
    'have been detected, this avoids a circular reference.
    Private _MyriadDatabase As MyriadDatabase

    Private _DirectoryDatabase As Directory6.DirectoryDatabase

    Private _DatabaseSettings As DatabaseSettings

    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer)
            ' The event is raised only when the station ID actually changes.
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property
    Private _StationId As Integer
#End Region

#Region " New "
    Public Sub New(myriadDatabase As MyriadDatabase, directoryDatabase As Directory6.DirectoryDatabase, showExtPlayoutSettings As Boolean, showSplitOptions As Boolean)
        InitializeComponent()

        ' These references are kept for saving and lookups after the dialog closes with OK.
        _MyriadDatabase = myriadDatabase
        _DirectoryDatabase = directoryDatabase

        Me.ShowExternalPlayoutSettings = showExtPlayoutSettings
        Me.ShowSplitPlaybackOptions = showSplitOptions

        'In order to get the changes that the user attains to this form and only
        'save those on clicking "OK", we use a member DatabaseSettings object to bind
        'to the various controls including making edits to Certain aspects of the
        'struture.
        Me.DatabaseSettings = New DatabaseSettings(myriadDatabase)

        ' Media ranges are edited in their own collection, separate from the working settings.
        Me.MediaRanges = New ObservableCollection(Of MediaRange)
        Dim readRanges = myriadDatabase.Media.ReadMediaRanges()
        ' A Nothing result leaves MediaRanges empty but still bound.
        If readRanges IsNot Nothing Then
            Me.MediaRanges.AddRange(readRanges)
        End If

        'Get the customfields,
        Dim customfields = myriadDatabase.ReadMediaCustomFieldTypes()
        ' A Nothing result is replaced by an empty list, so the custom fields grid binds to an
        ' empty collection instead of failing.
        If customfields Is Nothing Then
            customfields = New List(Of MediaCustomFieldType)
        End If

        ' The ObservableCollection constructor copies the items into a new collection, so adding
        ' or removing rows in the grid does not change the list read from the database.
        Me.MediaCustomFieldTypes = New ObservableCollection(Of MediaCustomFieldType)(customfields)

        'For custom copyrights
        Me.CustomCopyrightFields = New ObservableCollection(Of CustomCopyrightFieldWrapper)(
            (From s In Me.DatabaseSettings.Media.CopyrightCustomCaptions Select New CustomCopyrightFieldWrapper With {.Text = s})
        )

        'To get a list of notifications
        ReadNotificationChannelsAsync()
        ReadNotificationSubscriptionsAsync()

        'Be tidy and set the time values to seconds for the certain time value windows.
        Me.PreviewIntroLeadOutSeconds = CInt(Me.DatabaseSettings.Media.PreviewIntroLeadOut.TotalSeconds)
        Me.PreviewExtroLeadInSeconds = CInt(Me.DatabaseSettings.Media.PreviewExtroLeadIn.TotalSeconds)
        ' The maximum media ID starts locked each time the dialog opens, whatever it was left at
        ' before.
        Me.MaximumMediaIdIsLocked = True

        'Populate the stations list.
        LoadStations()

        'Populate the locations list.
        ReadLocationsAsync()

        ReadConnectionsAsync()
    End Sub
#End Region

#Region " DatabaseSettings Window Loaded "
    ''' <summary>
    ''' Set on the first Loaded event.
    ''' </summary>
    Private _BoxesRemoved As Boolean = False
    'occurs when the DatabaseSettings window loads.
    Private Sub DatabaseSettingsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
        ' The flag limits control box removal to the first Loaded event, while the culture is
        ' applied every time the event fires.
        If _BoxesRemoved = False Then
            'Hide the minimise/maximise/help Buttons if needed.
            _BoxesRemoved = True
            HelperWpf.RemoveWindowControlBoxes(Me)
        End If
    End Sub
#End Region

#Region " CancelButton_Click "
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' The watcher handles Cancel, so the working copy of the settings is discarded and never
        ' saved.
        _WindowWatcher.UserClickedCancel()
    End Sub
#End Region

#Region " Properties for DP8 "
    Private _MaximumMediaIdIsLocked As Boolean
    'This property allows the locking button to be turned on and off.
    Public Property MaximumMediaIdIsLocked() As Boolean
        Get
            Return _MaximumMediaIdIsLocked
        End Get
        Set(ByVal value As Boolean)
            ' The event is raised only on a real change, so bound lock buttons are not refreshed
            ' needlessly.
            If Not _MaximumMediaIdIsLocked.Equals(value) Then
                _MaximumMediaIdIsLocked = value
                NotifyPropertyChanged("MaximumMediaIdIsLocked")
            End If
        End Set
    End Property
#End Region

#Region " Audio Format Chooser "

    'The command that opens the Audio Format dialogue.
    Public Property EditAudioFormatCommand As New DelegateCommand(Of AudioFormat)(AddressOf EditAudioFormat)

    Private Sub EditAudioFormat(ByVal audioformat As AudioFormat)
        ' With no format there is nothing to edit, so no dialog opens.
        If audioformat Is Nothing Then Return

        'We need to signal that we can handle a deterministic preview format (Preview_High choice)
        'when the dialogue is opened for those 2 specific cases.
        Dim allowPreviewHighChoice As Boolean = audioformat Is Me.DatabaseSettings.Media.PreviewAudioFormat OrElse audioformat Is Me.DatabaseSettings.Media.RemoteHighQualityAudioFormat

        ' The identity checks above give the Audio format type only when the object passed in is
        ' the media settings' own preview or remote high-quality format; an equal copy gets Other.
        ' Afterwards PrimaryAudioFormatIsOpus is raised on the media settings so controls bound to
        ' it read it again.
        MultimediaUIMethods.ShowFormatChooser(audioformat, Me, If(allowPreviewHighChoice, AudioFormat.FormatTypeEnum.Audio, AudioFormat.FormatTypeEnum.Other), AudioFormat.FormatChooserSectionEnum.All)

        'V3.18.25840: Updating sub controls that depend on values outside their locality.
        Me.DatabaseSettings.Media.NotifyPropertyChanged("PrimaryAudioFormatIsOpus")

    End Sub
#End Region

#Region " General "

    ''' <summary>
    ''' Whole-second mirror of PreviewIntroLeadOut for the editor, set from the working settings in
    ''' New.
    ''' </summary>
    Public Property PreviewIntroLeadOutSeconds() As Integer
        Get
            Return _PreviewIntroLeadOutSeconds
        End Get
        Set(ByVal value As Integer)
            If Not _PreviewIntroLeadOutSeconds.Equals(value) Then
                _PreviewIntroLeadOutSeconds = value
                NotifyPropertyChanged("PreviewIntroLeadOutSeconds")
            End If
        End Set
    End Property
    Private _PreviewIntroLeadOutSeconds As Integer

    ''' <summary>
    ''' Whole-second mirror of PreviewExtroLeadIn for the editor, set from the working settings in
    ''' New.
    ''' </summary>
    Public Property PreviewExtroLeadInSeconds() As Integer
        Get
            Return _PreviewExtroLeadInSeconds
        End Get
        Set(ByVal value As Integer)
            If Not _PreviewExtroLeadInSeconds.Equals(value) Then
                _PreviewExtroLeadInSeconds = value
                NotifyPropertyChanged("PreviewExtroLeadInSeconds")
            End If
        End Set
    End Property
    Private _PreviewExtroLeadInSeconds As Integer

#Region " Default export filename format info "
    Public Property ShowExportFilenameDefaultFormatInfoCommand As New DelegateCommand(AddressOf ShowExportFilenameDefaultFormatInfo)

    ''' <summary>
    ''' Lists the variables allowed in the export filename format, each tab-indented, with blank
    ''' lines separating the groups.
    ''' </summary>
    Private Sub ShowExportFilenameDefaultFormatInfo()
        Dim infoText As New StringBuilder
        infoText.AppendLine(My.Resources.DatabaseSettingsResources.ThisFormatFilenameThatWillBeSuggestedWhenUserExportsMediaItemFromMediawallText)
        infoText.AppendLine()
        infoText.AppendLine(Localisation.My.Resources.GeneralResources.YouCanIncludeFollowingVariablesInTextColonText)
        infoText.AppendLine()
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatMediaIdText)
        infoText.AppendLine()
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatItemTitleText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatItemArtistsText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatItemDescriptionText)
        infoText.AppendLine()
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatExternalReferenceText)
        infoText.AppendLine()
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentTimeInHhMmSsFormatText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentDateInShortFormatText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentDateInYyyyMmDdText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentDateInLongFormatText)
        infoText.AppendLine()
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentDateTimeInXMLFormatText)
        infoText.AppendLine(vbTab & My.Resources.DatabaseSettingsResources.ExportFormatCurrentGMTDateTimeInXMLFormatText)
        MessageBox.Show(infoText.ToString, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
#End Region

#Region " Normalisation "
    'Some backing fields to create the enumeration members.
    Public ReadOnly Property NormalisationModes As List(Of EnumerationExtension.EnumerationMember)
        Get
            Dim result As New List(Of EnumerationExtension.EnumerationMember)

            For Each m As MyriadCore6.NormaliseModeEnum In [Enum].GetValues(GetType(NormaliseModeEnum)).Cast(Of NormaliseModeEnum).Distinct
                result.Add(New EnumerationExtension.EnumerationMember(m))
            Next

            ' Enum.GetValues returns values in numeric order; the members are then sorted again by
            ' their Value. A new list is built on each read.
            Return (From i In result Order By i.Value).ToList
        End Get
    End Property
#End Region

#Region " Cue Sheet formats "
    'Some backing fields to create the enumeration members.
    Public ReadOnly Property AvailableCueSheetFormats As List(Of EnumerationExtension.EnumerationMember)
        Get
            ' Only these two cue sheet formats are offered, and a new list is built on each read.
            Return New List(Of EnumerationExtension.EnumerationMember) From {
                New EnumerationExtension.EnumerationMember(CueSheetFormatEnum.NoCueSheet),
                New EnumerationExtension.EnumerationMember(CueSheetFormatEnum.CueSheetRCSBD)
            }
        End Get
    End Property
#End Region

#End Region

#Region " Location Pairings "

    Private _AllLocations As List(Of LocationInfo)

    ''' <summary>
    ''' Hidden locations are left out of the list by default.
    ''' </summary>
    Private _ShowHiddenLocations As Boolean

    'V2.3.08235: We wish to restrict this to just 'Playout Locations'
    Private _ShowPlayoutLocationsOnly As Boolean = True

    ''' <summary>
    ''' Command that removes the room pairing from the location passed in.
    ''' </summary>
    Private _RemoveLocationRoomPairingCommand As New DelegateCommand(Of LocationInfo)(AddressOf RemoveLocationRoomPairing)

#End Region

#Region " Remote Database Connections "
    'V3.10.22414: We need a separate collection such that the user interface is bound to the ReferencedConnections type instead,
    'and with the commitchanges method in this window, where the user has finished editing the collection, then assign the observablecollection
    'to the clienttypeandremotedatabases such that they will be committed within the commitchanges method.
    Private _RemoteConnectionSettings As ObservableCollection(Of SettingsBase) = New ObservableCollection(Of SettingsBase)
    'V2.3.11336
    'This is out of date "ConnectionSettingsBase" and users will end up with logging turned to 0 (None)
    'When you change the Host Poller Enabled setting, so, I have changed this form to TRACK if this was
    'changed and then apply the changes in SetDatabaseProperties of MyriadSharedMediaSource....


    Private _RemoteConnectionSettingsChanged As Boolean = False

    ''' <summary>
    ''' Prism's DelegateCommand(Of T) rejects a non-nullable value type for T, so the connection
    ''' type is passed as a Nullable and may arrive as Nothing.
    ''' </summary>
    Private _AddConnectionCommand As DelegateCommand(Of ConnectionTypeEnum?) = New DelegateCommand(Of Nullable(Of ConnectionTypeEnum))(AddressOf AddConnection)

    Private _EditConnectionCommand As DelegateCommand(Of SettingsBase) = New DelegateCommand(Of SettingsBase)(AddressOf EditConnection)

    Private _RemoveConnectionCommand As DelegateCommand(Of SettingsBase) = New DelegateCommand(Of SettingsBase)(AddressOf RemoveConnection)

#End Region

#Region " Remote Notifications "

    Private _NotificationChannels As List(Of ChannelBase)
    Private _EmailChannel As EmailChannel
    Private _NotificationSubscriptions As List(Of Subscription) = New List(Of Subscription)
    Private _NotificationsCollectionViewSource As CollectionViewSource
    ''' <summary>
    ''' This is the only command here that has a can-execute check, so editing a notification can be
    ''' disabled per subscription.
    ''' </summary>
    Private _EditNotificationReferenceCommand As DelegateCommand(Of Subscription) = New DelegateCommand(Of GaldeLio.MyriadDatabaseCore6.Notifications.Subscription)(AddressOf ExecuteEditNotificationReference, AddressOf CanExecuteEditNotificationReference)

#End Region

#Region " Stations "

    ''' <summary>
    ''' Because the field is declared WithEvents, handlers declared with Handles on it move to any
    ''' new collection assigned to the field.
    ''' </summary>
    Friend WithEvents _Stations As ObservableCollection(Of StationInfoViewModel)

    Private _AllowMyriadPlayoutDatabaseMode As Boolean

    Private _AllowThirdPartyDatabaseMode As Boolean

    Private _AllowDatabasePlayoutModeChanges As Boolean

    ''' <summary>
    ''' Command fields are built when the window is created, before the constructor body runs.
    ''' </summary>
    Private _AddSplitStationCommand As DelegateCommand = New DelegateCommand(AddressOf AddSplitStationAsync)
    Private _AddStationCommand As DelegateCommand = New DelegateCommand(AddressOf AddStationAsync)
    Private _EditStationCommand As DelegateCommand(Of StationInfoViewModel) = New DelegateCommand(Of StationInfoViewModel)(AddressOf EditStationAsync)
    Private _EditStationsSettingsCommand As DelegateCommand(Of StationInfoViewModel) = New DelegateCommand(Of StationInfoViewModel)(AddressOf EditStationsSettings)


#End Region

#Region " Credentials "

    ''' <summary>
    ''' Credential edited through PoolPasswordBox. Its stored secret is kept separately below.
    ''' </summary>
    Private _PoolCredential As UsernamePasswordCredential

    'V3.3.23926: this is needed for backwards compatilbility, as in the database some instances
    'of the secret may have a zero length string.
    Private _OriginalPoolCredentialSecret As String = ""

    ''' <summary>
    ''' Credential edited through IlmCredentialsPasswordBox. Its stored secret is kept separately
    ''' below.
    ''' </summary>
    Private _IlmCredential As UsernamePasswordClientSecretCredential
    'V3.3.23926: this is needed for backwards compatilbility, as in the database some instances
    'of the secret may have a zero length string.
    Private _OriginalIlmCredentialSecret As String = ""

#End Region

End Class
