' Holds the station's settings sections as properties backed by private fields, plus a few helpers
' that read across those sections. Nearly every setter stores the new value and raises
' PropertyChanged through NotifyPropertyChanged, so bound views can see a section being replaced.
' The setters skip the event when Equals reports the stored value unchanged. They always assign
' and notify when the stored field is Nothing. MainLogs and AdvertLogs are the exceptions and
' assign without notifying. The advert-upload timestamp is kept as a string in the indexed default
' property rather than in a field, and its getter and setter must share the same key.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Authentication
Imports GaldeLio.Directory6
Imports GaldeLio.Imports6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json


Partial Public Class StationSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' An item type with no details entry yields False, so unknown types are never treated as
    ''' auto-trimmable; otherwise the result is the entry's AutoTrimmable flag.
    ''' </summary>
    Function IsMyriadItemTypeTrimmable(itemType As MyriadItemTypes) As Boolean
        Dim itemTypeDetail = GetMyriadItemTypeDetails(itemType)
        If itemTypeDetail Is Nothing Then
            Return False
        Else
            Return itemTypeDetail.AutoTrimmable
        End If
    End Function

#Region "Settings"

#Region "Log Settings"
    <DataMember> Public Property LogDisplay As LogDisplaySettings
        Get
            Return Me._LogDisplay
        End Get
        Set(ByVal value As LogDisplaySettings)
            ' A null stored field always takes the assignment and raises the event, even when
            ' value is also Nothing. Otherwise the event fires only when Equals says the value
            ' differs, so an equal but distinct object is skipped or stored depending on how
            ' LogDisplaySettings defines Equals. The same rule applies to every section setter
            ' below.
            If Me._LogDisplay Is Nothing OrElse Not Me._LogDisplay.Equals(value) Then
                Me._LogDisplay = value
                NotifyPropertyChanged(NameOf(LogDisplay))
            End If
        End Set
    End Property

    <DataMember> Public Property LogEditing As LogEditingSettings
        Get
            Return Me._LogEditing
        End Get
        Set(ByVal value As LogEditingSettings)
            If Me._LogEditing Is Nothing OrElse Not Me._LogEditing.Equals(value) Then
                Me._LogEditing = value
                NotifyPropertyChanged(NameOf(LogEditing))
            End If
        End Set
    End Property

#End Region

#Region "Connections"

    ''' <summary>
    ''' Excluded from both DataContract and Json.NET serialization, so connections are not written
    ''' out or read back with the other sections.
    ''' </summary>
    <IgnoreDataMember, Newtonsoft.Json.JsonIgnore>
    Public Property Connections As ObservableCollection(Of Stations.Settings.Connections.SettingsBase)
        Get
            Return Me._Connections

        End Get
        Set(ByVal value As ObservableCollection(Of Stations.Settings.Connections.SettingsBase))
            ' ObservableCollection does not override Equals, so only assigning a different
            ' collection instance raises this event; adding or removing items is reported by the
            ' collection's own CollectionChanged, not here.
            If Me._Connections Is Nothing OrElse Not Me._Connections.Equals(value) Then
                Me._Connections = value
                NotifyPropertyChanged(NameOf(Connections))
            End If
        End Set
    End Property

#End Region


#Region "Split Settings"

    <DataMember> Public Property Split As SplitSettingsClass
        Get
            Return Me._Split
        End Get
        Set(ByVal value As SplitSettingsClass)
            If Me._Split Is Nothing OrElse Not Me._Split.Equals(value) Then
                Me._Split = value
                NotifyPropertyChanged(NameOf(Split))
            End If
        End Set
    End Property

#End Region


#Region "NowPlaying"
    <DataMember> Public Property NowPlaying As NowPlayingSettings
        Get
            Return Me._NowPlaying
        End Get
        Set(ByVal value As NowPlayingSettings)
            If Me._NowPlaying Is Nothing OrElse Not Me._NowPlaying.Equals(value) Then
                Me._NowPlaying = value
                NotifyPropertyChanged(NameOf(NowPlaying))
            End If
        End Set
    End Property
#End Region

    <DataMember> Public Property BroadcastDotRadio As BroadcastDotRadioSettings
        Get
            Return Me._BroadcastDotRadio
        End Get
        Set(value As BroadcastDotRadioSettings)
            If Me._BroadcastDotRadio Is Nothing OrElse Not Me._BroadcastDotRadio.Equals(value) Then
                Me._BroadcastDotRadio = value
                NotifyPropertyChanged(NameOf(BroadcastDotRadio))
            End If
        End Set
    End Property


#Region "Recording"

#Region "Import Settings"

    <DataMember> Public Property LogImport As LogImportSettings
        Get
            Return Me._LogImport
        End Get
        Set(ByVal value As LogImportSettings)
            If Me._LogImport Is Nothing OrElse Not Me._LogImport.Equals(value) Then
                Me._LogImport = value
                NotifyPropertyChanged(NameOf(LogImport))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other sections, this setter and the AdvertLogs setter assign directly without
    ''' raising PropertyChanged, so listeners are not told when the location object is replaced.
    ''' </summary>
    <DataMember> Public Property MainLogs As LogFilesLocation
        Get
            Return Me._MainLogs
        End Get
        Set(ByVal value As LogFilesLocation)
            Me._MainLogs = value
        End Set
    End Property

    <DataMember> Public Property AdvertLogs As LogFilesLocation
        Get
            Return Me._AdvertLogs
        End Get
        Set(ByVal value As LogFilesLocation)
            Me._AdvertLogs = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True if either source is on: Scheduling has ScheduleAdverts set, or AdvertLogs has
    ''' import enabled and also has a file path. A missing Scheduling or AdvertLogs section counts
    ''' as off rather than throwing. For example, import enabled but no file path, with
    ''' ScheduleAdverts off, gives False.
    ''' </summary>
    Public Function IsAdvertScheduleOrImportEnabled() As Boolean
        If Me.Scheduling IsNot Nothing AndAlso Me.Scheduling.ScheduleAdverts Then Return True
        If Me.AdvertLogs IsNot Nothing AndAlso Me.AdvertLogs.IsImportEnabled AndAlso Me.AdvertLogs.HasFilePath Then Return True
        Return False
    End Function

    Public ReadOnly Property LastAdvertRecsUploadedUtc() As Date
        Get
            Const key As String = "LastAdvertRecsUploadedUtc"
            ' The second index argument is passed as Nothing, matching the write in
            ' SetLastAdvertRecsUploadedDate.
            Dim setting = Me(key, Nothing) ' NOTE This uses the default property of this class, defined as an indexed property.
            ' Returning Nothing from a Date property yields Date.MinValue, which callers receive
            ' whenever the timestamp has never been recorded.
            If String.IsNullOrWhiteSpace(setting) Then Return Nothing
            Dim parsedDate As DateTime
            ' AssumeUniversal reads a string with no offset as UTC, and AdjustToUniversal converts
            ' one that carries an offset. A value stamped +01:00 therefore comes back one hour
            ' earlier. SpecifyKind makes sure the returned Kind is Utc in either case.
            If DateTime.TryParse(setting, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, parsedDate) Then Return DateTime.SpecifyKind(parsedDate, DateTimeKind.Utc)
            Return Nothing  ' Settings value could not be parsed into a datetime.
        End Get

    End Property

    ''' <summary>
    ''' Records the current UTC time under the same key the LastAdvertRecsUploadedUtc getter reads,
    ''' so a change to either key breaks the round trip.
    ''' </summary>
    Public Sub SetLastAdvertRecsUploadedDate()
        Const key As String = "LastAdvertRecsUploadedUtc"
        ' The "o" round-trip format keeps full precision and a trailing Z, which the getter's
        ' invariant-culture, universal-style parse reads back as the same UTC instant.
        Me(key, Nothing) = DateTime.UtcNow.ToString("o")
    End Sub

#End Region ' Import Settings

#Region "Editing"

#Region "Segue Editor"
    <DataMember> Public Property SegueEditor As SegueEditorSettingsClass
        Get
            Return Me._SegueEditor
        End Get
        Set(ByVal value As SegueEditorSettingsClass)
            If Me._SegueEditor Is Nothing OrElse Not Me._SegueEditor.Equals(value) Then
                Me._SegueEditor = value
                NotifyPropertyChanged(NameOf(SegueEditor))
            End If
        End Set
    End Property
#End Region ' SegueEditor

    <DataMember> Public Property AiVoiceLink As AiVoiceLinkSettingsClass
        Get
            Return Me._AiVoiceLink
        End Get
        Set(ByVal value As AiVoiceLinkSettingsClass)
            If Me._AiVoiceLink Is Nothing OrElse Not Me._AiVoiceLink.Equals(value) Then
                Me._AiVoiceLink = value
                NotifyPropertyChanged(NameOf(AiVoiceLink))
            End If
        End Set
    End Property

#Region "Automation: AutoHook"
    ''' <summary>
    ''' The setter is private, so only code inside StationSettings can replace the AutoHooks
    ''' section; other callers can only work through the object it returns.
    ''' </summary>
    <DataMember> Property AutoHooks As AutoHookSettingsClass
        Get
            Return Me._AutoHooks
        End Get
        Private Set(ByVal value As AutoHookSettingsClass)
            If Me._AutoHooks Is Nothing OrElse Not Me._AutoHooks.Equals(value) Then
                Me._AutoHooks = value
                NotifyPropertyChanged(NameOf(AutoHooks))
            End If
        End Set

    End Property

#End Region

#Region "Automation: Scheduling"
    ''' <summary>
    ''' IsAdvertScheduleOrImportEnabled reads ScheduleAdverts from this section, so replacing or
    ''' clearing it changes that method's answer.
    ''' </summary>
    <DataMember> Property Scheduling As SchedulingSettings
        Get
            Return Me._Scheduling
        End Get
        Set(ByVal value As SchedulingSettings)
            If Me._Scheduling Is Nothing OrElse Not Me._Scheduling.Equals(value) Then
                Me._Scheduling = value
                NotifyPropertyChanged(NameOf(Scheduling))
            End If
        End Set
    End Property

#End Region
#Region "Library Settings"
    <DataMember> Property Library As LibrarySettings
        Get
            Return Me._Library
        End Get
        Set(ByVal value As LibrarySettings)
            If Me._Library Is Nothing OrElse Not Me._Library.Equals(value) Then
                Me._Library = value
                NotifyPropertyChanged(NameOf(Library))
            End If
        End Set
    End Property
#End Region

#Region "Internet Services Settings"
    <DataMember> Property InternetServices As InternetServicesSettings
        Get
            Return Me._InternetServices
        End Get
        Set(ByVal value As InternetServicesSettings)
            If Me._InternetServices Is Nothing OrElse Not Me._InternetServices.Equals(value) Then
                Me._InternetServices = value
                NotifyPropertyChanged(NameOf(InternetServices))
            End If
        End Set

    End Property

#End Region 'Internet Services Settings

#Region "Weather"
    <DataMember> Public Property Weather As WeatherSettings
        Get
            Return Me._Weather
        End Get
        Set(ByVal value As WeatherSettings)
            If Me._Weather Is Nothing OrElse Not Me._Weather.Equals(value) Then
                Me._Weather = value
                NotifyPropertyChanged(NameOf(Weather))
            End If
        End Set
    End Property

#End Region

#Region "Traffic"
    <DataMember> Property Traffic As TrafficSettings
        Get
            Return Me._Traffic
        End Get
        Set(ByVal value As TrafficSettings)
            If Me._Traffic Is Nothing OrElse Not Me._Traffic.Equals(value) Then
                Me._Traffic = value
                NotifyPropertyChanged(NameOf(Traffic))
            End If
        End Set
    End Property
#End Region


#Region "SmartInfo"
    <DataMember> Property SmartInfo As SmartInfoSettings
        Get
            Return Me._SmartInfo
        End Get
        Set(ByVal value As SmartInfoSettings)
            If Me._SmartInfo Is Nothing OrElse Not Me._SmartInfo.Equals(value) Then
                Me._SmartInfo = value
                NotifyPropertyChanged(NameOf(SmartInfo))
            End If
        End Set
    End Property

#End Region

#Region "Station"

#Region "Station_ID"

    ''' <summary>
    ''' Integer has no null case, so the event fires only when the number actually changes;
    ''' assigning the current value again raises nothing.
    ''' </summary>
    <DataMember> Public Property StationId As Integer
        Get
            Return Me._StationId
        End Get
        Set(ByVal value As Integer)
            If Not Me._StationId.Equals(value) Then
                Me._StationId = value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

#End Region

#Region "Station_Settings"

    ''' <summary>
    ''' Stored and notified independently of StationId, with the same value-equality rule, and the
    ''' code here does not keep the two in step.
    ''' </summary>
    <DataMember> Public Property SettingsStationId As Integer
        Get
            Return Me._SettingsStationId
        End Get
        Set(ByVal value As Integer)
            If Not Me._SettingsStationId.Equals(value) Then
                Me._SettingsStationId = value
                NotifyPropertyChanged(NameOf(SettingsStationId))
            End If
        End Set
    End Property

#End Region

#End Region

#End Region ' Editing

#End Region ' Recording

    ''' <summary>
    ''' Unlike the sections above it carries no DataMember attribute. Its setter is private, so the
    ''' database reference can only be set from inside the class.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Private Set(ByVal value As MyriadDatabase)
            If Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(value) Then
                Me._MyriadDatabase = value
                NotifyPropertyChanged(NameOf(MyriadDatabase))
            End If
        End Set
    End Property

#End Region 'Settings


    ''' <summary>
    ''' Deprecated, use BroadcastDotRadio.Facebook
    ''' </summary>
    ''' <returns></returns>
    Public Property FacebookToken As String
        Get
            Return Me._FacebookToken
        End Get
        Set(value As String)
            ' String.Equals compares ordinally and case-sensitively. Setting Nothing over a stored
            ' token assigns and notifies because Equals(Nothing) is False. Setting Nothing when
            ' the field is already Nothing still raises the event through the null check.
            If Me._FacebookToken Is Nothing OrElse Not Me._FacebookToken.Equals(value) Then
                Me._FacebookToken = value
                NotifyPropertyChanged(NameOf(FacebookToken))
            End If
        End Set
    End Property


    ''' <summary>
    ''' The same null-first comparison as FacebookToken applies, so a first assignment always
    ''' notifies, and later ones notify only when the text differs by ordinal comparison.
    ''' </summary>
    Public Property FacebookPageId As String
        Get
            Return Me._FacebookPageId
        End Get
        Set(value As String)
            If Me._FacebookPageId Is Nothing OrElse Not Me._FacebookPageId.Equals(value) Then
                Me._FacebookPageId = value
                NotifyPropertyChanged(NameOf(FacebookPageId))
            End If
        End Set
    End Property

End Class
