#Region "Using directives"

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6.Reporting
Imports GaldeLio.MyriadDatabaseCore6.UI.CustomMessageBoxer

Imports Prism.Commands
Imports Prism.Events
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Device.Location
Imports System.Net.Http
Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.Stations

#End Region

Partial Friend Class StationSettingsWindow
    Inherits Window

#Region "Construction and loading"

    ''' <summary>
    ''' Edits the settings of one station; the lists and voices load once the window shows
    ''' (InitialiseWindowContent). OK writes the settings, and the exports when they changed.
    ''' </summary>
    Public Sub New(database As MyriadDatabase, stationId As Integer)
        ' The backing fields are assigned directly rather than through the property setters, so no
        ' change notification is raised. This happens before InitializeComponent, so the bindings
        ' created there read the values already in place.
        _MyriadDatabase = database
        Me.StationId = stationId
        Dim info As StationInfo = Nothing
        ' When the station id is not in the dictionary, StationInfo stays Nothing, and the ?. on
        ' the next line then leaves the key as Nothing too.
        If database.Stations.TryGetValue(stationId, info) Then StationInfo = info
        _BRAPIKey = StationInfo?.BRApiKey
        ' When the read returns Nothing, StationSettings stays Nothing; the voice setters further
        ' down check StationSettings?.AiVoiceLink and then skip storing references.
        _StationSettings = database.ReadStationSettings(stationId)?.Result
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The two Async Sub calls return at their first Await, so this method returns before the
    ''' station name and the enabler and export settings have arrived; those properties fill in
    ''' later and notify their bindings through SetField.
    ''' </summary>
    Public Sub InitialiseWindowContent() Implements ILoadingWindow.InitialiseWindowContent
        LoadAiVoiceLinkSettings()
        UpdateGaldeLioStationNameAsync()
        LoadStationEnablerAndExportsAsync()
    End Sub

    ''' <summary>
    ''' Awaiting in sequence makes the export settings load only after the enabler settings have
    ''' finished loading.
    ''' </summary>
    Private Async Sub LoadStationEnablerAndExportsAsync()
        Await LoadStationEnablerSettingsAsync()
        Await LoadStationExportSettingsAsync()
    End Sub

    ''' <summary>
    ''' The Using block restores the cursor on every exit, including both early Exit Sub paths after
    ''' a failed write. On any failure the window stays open with DialogResult unset, so the user
    ''' can correct the problem and press OK again.
    ''' </summary>
    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Using busyCursor As New WaitCursor
            Dim result = Await DbCoreShared.WriteStationSettingsAsync(_MyriadDatabase, StationSettings, False)
            ' A non-empty message compares greater than "" and stops the save. For example, a
            ' message "Timeout" is shown and the handler exits. A Nothing result or a Nothing
            ' message compares equal to "" and counts as success.
            If result?.FailOrExceptionMessage > "" Then
                MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            ' The flag is cleared only after every new export has been written. If one write
            ' fails, the loop exits with the flag still set. A second OK then writes the settings
            ' again and retries only the exports still at Reference 0, because those already
            ' written received their reference on the way.
            If _StationExportsChanged Then
                ' New exports (no reference yet) are written here; a stored export is not changed here.
                For Each stationExport In StationExports.Where(Function(ex) ex.Reference = 0)
                    Dim exportResult = Await _MyriadDatabase.WriteNewStationExportAsync(stationExport)
                    If exportResult?.FailOrExceptionMessage > "" Then
                        MessageBox.Show(exportResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    End If
                    ' Storing the returned reference takes this export out of the Reference = 0
                    ' filter, so a later OK does not write it a second time.
                    stationExport.Reference = exportResult.Result
                Next
                _StationExportsChanged = False
            End If
        End Using
        ' This line is reached only when every write succeeded, because each failure path exits
        ' early. It runs after the Using block, so the cursor is already restored when setting
        ' DialogResult closes a window shown with ShowDialog.
        DialogResult = True
    End Sub

    Private Sub FindLocationButton_Click(sender As Object, e As RoutedEventArgs)
        ' The call is not awaited, so the click returns immediately while the location search
        ' continues.
        GetCurrentLocationAsync()
    End Sub

    ''' <summary>
    ''' The type argument is a Nullable enum because Prism's DelegateCommand(Of T) does not accept a
    ''' non-nullable value type. Being Nullable also lets a command parameter be absent.
    ''' </summary>
    Public ReadOnly Property AddStationExportCommand As DelegateCommand(Of StationExportTypeEnum?) = New DelegateCommand(Of StationExportTypeEnum?)(AddressOf AddStationExport)

#End Region

#Region "PropertyChanged"

    ''' <summary>
    ''' Raised only through NotifyPropertyChanged, which SetField calls whenever a property value
    ''' actually changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass NameOf the property, so the name always matches what the XAML bindings listen
    ''' for.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Equals(Object, Object) compares boxed values for value types, and by reference for types
    ''' that do not override Equals. Setting LocationSearchRunning to True twice therefore raises a
    ''' single event. Assigning the same list instance again raises none.
    ''' </summary>
    Private Sub SetField(Of T)(ByRef field As T, value As T, propName As String)
        If Not Equals(field, value) Then
            field = value
            NotifyPropertyChanged(propName)
        End If
    End Sub

#End Region

#Region "Fields and properties"

    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Read and cleared only by the OK handler, which writes new exports just while this is True.
    ''' </summary>
    Private _StationExportsChanged As Boolean
    ''' <summary>
    ''' Taken from StationInfo at construction and passed to the station information lookup; it is
    ''' Nothing when the station id was not found.
    ''' </summary>
    Private _BRAPIKey As String
    Private _Locationwatcher As GeoCoordinateWatcher
    Private _gotYRNoLands As Boolean

    ''' <summary>
    ''' The setter notifies, but the constructor and the OK handler use the backing field directly.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements ILoadingWindow.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            SetField(_MyriadDatabase, value, NameOf(MyriadDatabase))
        End Set
    End Property

    ''' <summary>
    ''' Read-only auto-properties such as this one and StationInfo can only be assigned in the
    ''' constructor; StationInfo stays Nothing for an unknown id.
    ''' </summary>
    Public ReadOnly Property StationId As Integer
    Public ReadOnly Property StationInfo As StationInfo

    Private _StationSettings As StationSettings
    ''' <summary>
    ''' The voice selection setters change this object's AiVoiceLink in place, so edits are kept
    ''' only in memory until OK writes the whole object.
    ''' </summary>
    Public Property StationSettings As StationSettings
        Get
            Return _StationSettings
        End Get
        Set(value As StationSettings)
            SetField(_StationSettings, value, NameOf(StationSettings))
        End Set
    End Property

    Private _StationEnabler As StationEnablerCodeInfo
    Public Property StationEnabler As StationEnablerCodeInfo
        Get
            Return _StationEnabler
        End Get
        Set(value As StationEnablerCodeInfo)
            SetField(_StationEnabler, value, NameOf(StationEnabler))
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty collection, so the OK handler's filter has a list to walk even before the
    ''' export settings have loaded.
    ''' </summary>
    Private _StationExports As New ObservableCollection(Of IStationExportSettings)
    Public Property StationExports As ObservableCollection(Of IStationExportSettings)
        Get
            Return _StationExports
        End Get
        Set(value As ObservableCollection(Of IStationExportSettings))
            SetField(_StationExports, value, NameOf(StationExports))
        End Set
    End Property

    ''' <summary>
    ''' Filled by UpdateGaldeLioStationNameAsync as the name followed by the bracketed Webroot, or
    ''' left empty when no result came back.
    ''' </summary>
    Private _BRStationName As String
    Public Property BRStationName As String
        Get
            Return _BRStationName
        End Get
        Set(value As String)
            SetField(_BRStationName, value, NameOf(BRStationName))
        End Set
    End Property

    Private _BRStationLogoURL As String
    Public Property BRStationLogoURL As String
        Get
            Return _BRStationLogoURL
        End Get
        Set(value As String)
            SetField(_BRStationLogoURL, value, NameOf(BRStationLogoURL))
        End Set
    End Property

    Private _LocationHelper As LocationHelpersEnum
    Public Property LocationHelper As LocationHelpersEnum
        Get
            Return _LocationHelper
        End Get
        Set(value As LocationHelpersEnum)
            SetField(_LocationHelper, value, NameOf(LocationHelper))
        End Set
    End Property

    Private _LocationSearchString As String
    Public Property LocationSearchString As String
        Get
            Return _LocationSearchString
        End Get
        Set(value As String)
            SetField(_LocationSearchString, value, NameOf(LocationSearchString))
        End Set
    End Property

    Private _LocationStatus As String
    Public Property LocationStatus As String
        Get
            Return _LocationStatus
        End Get
        Set(value As String)
            SetField(_LocationStatus, value, NameOf(LocationStatus))
        End Set
    End Property

    Private _LocationSearchRunning As Boolean
    Public Property LocationSearchRunning As Boolean
        Get
            Return _LocationSearchRunning
        End Get
        Set(value As Boolean)
            SetField(_LocationSearchRunning, value, NameOf(LocationSearchRunning))
        End Set
    End Property

    Private _YRNoLands As List(Of String)
    Public Property YRNoLands As List(Of String)
        Get
            Return _YRNoLands
        End Get
        Set(value As List(Of String))
            SetField(_YRNoLands, value, NameOf(YRNoLands))
        End Set
    End Property

    ''' <summary>
    ''' These lists raise a notification only when the property is given a new list. Adding items to
    ''' the same List(Of T) instance raises no change event, so bound controls would not update.
    ''' </summary>
    Private _AllLocalVoicesByLocale As List(Of VoicesByLocale)
    Public Property AllLocalVoicesByLocale As List(Of VoicesByLocale)
        Get
            Return _AllLocalVoicesByLocale
        End Get
        Set(value As List(Of VoicesByLocale))
            SetField(_AllLocalVoicesByLocale, value, NameOf(AllLocalVoicesByLocale))
        End Set
    End Property

    Private _AllAzureVoicesByLocale As List(Of VoicesByLocale)
    Public Property AllAzureVoicesByLocale As List(Of VoicesByLocale)
        Get
            Return _AllAzureVoicesByLocale
        End Get
        Set(value As List(Of VoicesByLocale))
            SetField(_AllAzureVoicesByLocale, value, NameOf(AllAzureVoicesByLocale))
        End Set
    End Property

    Private _AllGoogleVoicesByLocale As List(Of VoicesByLocale)
    Public Property AllGoogleVoicesByLocale As List(Of VoicesByLocale)
        Get
            Return _AllGoogleVoicesByLocale
        End Get
        Set(value As List(Of VoicesByLocale))
            SetField(_AllGoogleVoicesByLocale, value, NameOf(AllGoogleVoicesByLocale))
        End Set
    End Property

    Private _AllElevenLabsVoicesByLocale As List(Of VoicesByLocale)
    Public Property AllElevenLabsVoicesByLocale As List(Of VoicesByLocale)
        Get
            Return _AllElevenLabsVoicesByLocale
        End Get
        Set(value As List(Of VoicesByLocale))
            SetField(_AllElevenLabsVoicesByLocale, value, NameOf(AllElevenLabsVoicesByLocale))
        End Set
    End Property

    Private _AllElevenLabsVoiceModels As List(Of VoiceModel)
    Public Property AllElevenLabsVoiceModels As List(Of VoiceModel)
        Get
            Return _AllElevenLabsVoiceModels
        End Get
        Set(value As List(Of VoiceModel))
            SetField(_AllElevenLabsVoiceModels, value, NameOf(AllElevenLabsVoiceModels))
        End Set
    End Property

    ' The selected locale and voice of each source; choosing a voice stores its reference in the
    ' station's AI voice link settings.
    Private _SelectedLocalVoiceLocale As VoicesByLocale
    ''' <summary>
    ''' Choosing a locale only changes the selection shown; unlike the voice setters, it does not
    ''' write anything into the station settings.
    ''' </summary>
    Public Property SelectedLocalVoiceLocale As VoicesByLocale
        Get
            Return _SelectedLocalVoiceLocale
        End Get
        Set(value As VoicesByLocale)
            SetField(_SelectedLocalVoiceLocale, value, NameOf(SelectedLocalVoiceLocale))
        End Set
    End Property

    Private _SelectedLocalVoice As FullVoiceInformation
    Public Property SelectedLocalVoice As FullVoiceInformation
        Get
            Return _SelectedLocalVoice
        End Get
        Set(value As FullVoiceInformation)
            SetField(_SelectedLocalVoice, value, NameOf(SelectedLocalVoice))
            ' A Nothing value, for example when the list selection is cleared, leaves the stored
            ' LocalVoiceReference unchanged. Only a chosen voice overwrites it.
            If value IsNot Nothing AndAlso StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.LocalVoiceReference = value.Reference
        End Set
    End Property

    Private _SelectedAzureVoiceLocale As VoicesByLocale
    Public Property SelectedAzureVoiceLocale As VoicesByLocale
        Get
            Return _SelectedAzureVoiceLocale
        End Get
        Set(value As VoicesByLocale)
            SetField(_SelectedAzureVoiceLocale, value, NameOf(SelectedAzureVoiceLocale))
        End Set
    End Property

    Private _SelectedAzureVoice As FullVoiceInformation
    Public Property SelectedAzureVoice As FullVoiceInformation
        Get
            Return _SelectedAzureVoice
        End Get
        Set(value As FullVoiceInformation)
            SetField(_SelectedAzureVoice, value, NameOf(SelectedAzureVoice))
            If value IsNot Nothing AndAlso StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.AzureVoiceReference = value.Reference
        End Set
    End Property

    Private _SelectedAzureVoiceStyle As String
    Public Property SelectedAzureVoiceStyle As String
        Get
            Return _SelectedAzureVoiceStyle
        End Get
        Set(value As String)
            SetField(_SelectedAzureVoiceStyle, value, NameOf(SelectedAzureVoiceStyle))
            ' Unlike the voice setters, this one has no value check, so setting the style to
            ' Nothing also clears the stored AzureVoiceStyle.
            If StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.AzureVoiceStyle = value
        End Set
    End Property

    Private _SelectedGoogleVoiceLocale As VoicesByLocale
    Public Property SelectedGoogleVoiceLocale As VoicesByLocale
        Get
            Return _SelectedGoogleVoiceLocale
        End Get
        Set(value As VoicesByLocale)
            SetField(_SelectedGoogleVoiceLocale, value, NameOf(SelectedGoogleVoiceLocale))
        End Set
    End Property

    Private _SelectedGoogleVoice As FullVoiceInformation
    Public Property SelectedGoogleVoice As FullVoiceInformation
        Get
            Return _SelectedGoogleVoice
        End Get
        Set(value As FullVoiceInformation)
            SetField(_SelectedGoogleVoice, value, NameOf(SelectedGoogleVoice))
            If value IsNot Nothing AndAlso StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.GoogleVoiceReference = value.Reference
        End Set
    End Property

    Private _SelectedElevenLabsVoiceLocale As VoicesByLocale
    Public Property SelectedElevenLabsVoiceLocale As VoicesByLocale
        Get
            Return _SelectedElevenLabsVoiceLocale
        End Get
        Set(value As VoicesByLocale)
            SetField(_SelectedElevenLabsVoiceLocale, value, NameOf(SelectedElevenLabsVoiceLocale))
        End Set
    End Property

    Private _SelectedElevenLabsVoice As FullVoiceInformation
    Public Property SelectedElevenLabsVoice As FullVoiceInformation
        Get
            Return _SelectedElevenLabsVoice
        End Get
        Set(value As FullVoiceInformation)
            SetField(_SelectedElevenLabsVoice, value, NameOf(SelectedElevenLabsVoice))
            If value IsNot Nothing AndAlso StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.ElevenLabsVoiceReference = value.Reference
        End Set
    End Property

    Private _SelectedElevenLabsVoiceModel As VoiceModel
    Public Property SelectedElevenLabsVoiceModel As VoiceModel
        Get
            Return _SelectedElevenLabsVoiceModel
        End Get
        Set(value As VoiceModel)
            SetField(_SelectedElevenLabsVoiceModel, value, NameOf(SelectedElevenLabsVoiceModel))
            ' As with the voices, a Nothing model keeps the ElevenLabsVoiceModelReference already
            ' stored in the settings.
            If value IsNot Nothing AndAlso StationSettings?.AiVoiceLink IsNot Nothing Then StationSettings.AiVoiceLink.ElevenLabsVoiceModelReference = value.Reference
        End Set
    End Property

#End Region

#Region "Dependent functions"

    Private Async Sub UpdateGaldeLioStationNameAsync()
        ' The key may be Nothing when the station id was unknown at construction; the result
        ' object is then handled only through the ?. chains below.
        Dim resultObj = Await BroadcastDotRadio.ReadStationInformationAsync(_BRAPIKey)
        ' A missing result yields an empty name, as & treats Nothing as empty; only a Nothing
        ' Webroot omits the brackets.
        BRStationName = resultObj?.Result?.StationName & If(resultObj?.Result?.Webroot IsNot Nothing, String.Format(" ( {0} )", resultObj.Result.Webroot), "")
        ' Nothing when no result came back.
        BRStationLogoURL = resultObj?.Result?.LogoURL
    End Sub

#End Region

End Class
