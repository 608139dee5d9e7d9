' Holds a profile's audio engine settings and stores them in an XML file in the profile's local
' folder. These cover the player count, each player's device and colours, the edit and record
' devices, player order rules, stream buffer options and a local-recording flag. LoadProfile
' builds the file path from the profile, suffix and application type, copies an older-version file
' across when the new one is missing, and reads the XML; if no file exists it falls back to
' LoadLegacyProfile, which reads the same values from the registry, and then saves. When no player
' count is stored, AutoSetupDevices checks render device names, hands recognised hardware to one
' of the ASUse functions and otherwise spreads players across multi-output devices. The
' NumberPlayers setter adds and removes entries in Players, so callers set the count before
' indexing players by keys 1 to N, and data-contract deserialization is bracketed by hooks that
' rebuild defaults and then resynchronise the player dictionary.
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6.UI
Imports System.Windows
Imports System.Windows.Media
Imports System.Xml.Linq

''' <summary>
''' Only members marked DataMember take part in data-contract serialization; MinPlayers, MaxPlayers,
''' ApplicationType and the settings file name are not among them, so a deserialized instance gets
''' those from SetupDefaults or from the field defaults.
''' </summary>
<DataContract()> _
Public Class MediaEngineSettings
  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Raised by the setters with the public property name; some setters raise it on every
  ''' assignment, others only when the value actually changes.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  ''' <summary>
  ''' Written into the root element's version attribute by SaveProfile; LoadProfile treats any file
  ''' whose version parses below 6.0 as an older format and saves it again so the file on disk
  ''' carries this version.
  ''' </summary>
  Private Const SETTINGS_VERSION As Single = 6.0

  ''' <summary>
  ''' Identifies which application loaded the profile; LoadProfile uses it to pick the settings file
  ''' suffix and some per-application defaults, and the value 3 is not assigned to any member.
  ''' </summary>
  Public Enum LoadProfileAppTypeEnum As Integer
    Playout = 0
    RemoteEngineHost = 1
    StandaloneSmoothEdit = 2
    MediaBrowser = 4
    Schedule = 5
    PlayoutDaemon = 6
    PlayoutSplit = 7
    AutoPlayer = 8
    AutoPlayerDaemon = 9
    ' Names the applications pass: the engine host and the Schedule program are the ones above;
    ' a licensed station is numbered on.
    EngineHost = RemoteEngineHost
    ''' <summary>
    ''' Alias with the same value as Schedule, so passing it selects the "-Schedule" file suffix and
    ''' the Schedule colour handling in LoadProfile exactly as Schedule does.
    ''' </summary>
    MyriadSchedule = Schedule
    ''' <summary>
    ''' Has no case in LoadProfile's suffix Select, so a licensed station reads and writes the plain
    ''' settings file name without an application suffix.
    ''' </summary>
    LicensedStation = 10
  End Enum

  ''' <summary>
  ''' Shared by the constructors and the deserialization hook, because data-contract deserialization
  ''' does not run a constructor and the sub-settings objects would otherwise be Nothing when
  ''' members are assigned.
  ''' </summary>
  Private Sub SetupDefaults()
    ' Both limits are zero only on a fresh or deserialized object, so the default range becomes 0
    ' to 32; the two-argument constructor overwrites them right after this runs.
    If _MinPlayers = 0 And _MaxPlayers = 0 Then
      _MinPlayers = 0
      _MaxPlayers = 32
    End If
    ' Assigned through the property, which raises no change notification and leaves _NumberPlayers
    ' untouched, so the count can disagree with the dictionary until NumberPlayers is set again.
    Players = New ObservableDictionary(Of Integer, PlayerSettings)
    MediaDevices = New MediaDevicesSettings
    SmoothStream = New MyriadSmoothStreamSettings
    NewMedia = New NewMediaSettings
    PlayerOrders = New PlayerOrdersSettings
    ' Called on the brand-new order settings so the default item types are consistent before any
    ' load step reads or overwrites them.
    PlayerOrders.CheckMediaTypesValid()
  End Sub

  Public Sub New()
    SetupDefaults()
  End Sub

  ''' <summary>
  ''' Lets a host fix the allowed player range; an inverted pair is reported to the user but still
  ''' accepted and corrected rather than rejected.
  ''' </summary>
  Public Sub New(minimumPlayers As Integer, maximumPlayers As Integer)
    Me.New()
    If maximumPlayers < minimumPlayers Then
      MessageBox.Show(String.Format(My.Resources.MediaResources.AttemptingToSetMaxPlayersLessThanMinPlayersText, CStr(maximumPlayers), CStr(minimumPlayers)), My.Resources.MediaResources.AudioSettingsInitialisationText, MessageBoxButton.OK, MessageBoxImage.Error)
    End If
    ' Worked case: (4, 2) shows the error box, then minimum 4 and maximum Max(4, 2) = 4; (-3, 8)
    ' gives 0 and 8, so the maximum is never below the minimum.
    _MinPlayers = Math.Max(0, minimumPlayers)
    _MaxPlayers = Math.Max(_MinPlayers, maximumPlayers)
  End Sub

  ''' <summary>
  ''' Runs before members are read, rebuilding all sub-objects; the media type list is emptied so
  ''' only the serialized player orders fill it, instead of being mixed with what SetupDefaults left
  ''' there.
  ''' </summary>
  <OnDeserializing()>
  Friend Sub OnDeserializingMethod(context As StreamingContext)
    SetupDefaults()
    PlayerOrders.MediaTypes.Clear()
  End Sub

  ''' <summary>
  ''' Members can arrive in any order, so the player dictionary may not match NumberPlayers;
  ''' assigning the count to itself makes the setter see a different dictionary size and add or
  ''' remove entries until they match.
  ''' </summary>
  <OnDeserialized()>
  Friend Sub OnDeserializedMethod(context As StreamingContext)
    If _Players.Count <> NumberPlayers Then
      NumberPlayers = NumberPlayers
    End If
    ' Run again after deserialization so the order list, built only from serialized data, is
    ' checked the same way as after construction.
    PlayerOrders.CheckMediaTypesValid()
  End Sub

  Private _ManualPlayerAssignment As Boolean
  ''' <summary>
  ''' EmitDefaultValue False leaves the element out when the value is False; on reading, a missing
  ''' element leaves the field at False.
  ''' </summary>
  <DataMember(EmitDefaultValue:=False)>
  Public Property ManualPlayerAssignment() As Boolean
    Get
      Return _ManualPlayerAssignment
    End Get
    Set(value As Boolean)
      If Not _ManualPlayerAssignment.Equals(value) Then
        _ManualPlayerAssignment = value
        NotifyPropertyChanged("ManualPlayerAssignment")
      End If
    End Set
  End Property

  Private _MinPlayers As Integer
  ''' <summary>
  ''' Set only by the constructors and SetupDefaults; LoadProfile and AutoSetupDevices pass it and
  ''' MaxPlayers as bounds whenever they derive a player count.
  ''' </summary>
  Public ReadOnly Property MinPlayers As Integer
    Get
      Return _MinPlayers
    End Get
  End Property

  Private _MaxPlayers As Integer
  Public ReadOnly Property MaxPlayers() As Integer
    Get
      Return _MaxPlayers
    End Get
  End Property

  ''' <summary>
  ''' Stored count of players; the setter below keeps the Players dictionary keyed 1 to this value.
  ''' </summary>
  Private _NumberPlayers As Integer
  <DataMember()>
  Public Property NumberPlayers As Integer
    Get
      Return _NumberPlayers
    End Get
    Set(value As Integer)
      ' Negative counts become 0; no upper limit is applied here, so callers bound the value with
      ' the player limits before assigning it.
      value = Math.Max(0, value)
      ' Compared with the dictionary size rather than _NumberPlayers, so an equal count with a
      ' mismatched dictionary is still repaired, and a matching dictionary makes the assignment a
      ' no-op without any notification.
      If value <> _Players.Count Then
        If value = 0 Then
          _Players.Clear()
        Else
          With _Players
            Dim deviceUid As String = ""
            ' Missing keys are filled with players that have no device type, an empty device UID,
            ' device id 0 and their index as caption; existing entries keep their settings.
            For indx As Integer = 1 To value
              If Not .ContainsKey(indx) Then
                _Players.Add(indx, New PlayerSettings(MediaDeviceTypeEnum.smtNone, deviceUid, 0, indx.ToString))
              End If
            Next
            ' The keys are copied to a list first so entries can be removed while walking them;
            ' for example keys 1 to 5 with a new count of 3 drop keys 4 and 5.
            For Each indx As Integer In .Keys.ToList
              If indx > value Then
                .Remove(indx)
              End If
            Next
          End With
        End If
        ' Players is announced both before and after the count changes, so listeners reading
        ' either property see the new dictionary together with the new count.
        NotifyPropertyChanged("Players")
        _NumberPlayers = value
        NotifyPropertyChanged("NumberPlayers")
        NotifyPropertyChanged("Players")
      End If
    End Set
  End Property

  Private _Players As New ObservableDictionary(Of Integer, PlayerSettings)
  <DataMember()>
  Public Property Players() As ObservableDictionary(Of Integer, PlayerSettings)
    Get
      Return _Players
    End Get
    Set(value As ObservableDictionary(Of Integer, PlayerSettings))
      _Players = value
    End Set
  End Property

  Private _MediaDevices As New MediaDevicesSettings
  <DataMember()>
  Public Property MediaDevices As MediaDevicesSettings
    Get
      Return _MediaDevices
    End Get
    Set(value As MediaDevicesSettings)
      _MediaDevices = value
      NotifyPropertyChanged("MediaDevices")
    End Set
  End Property

  Private _PlayerOrders As PlayerOrdersSettings
  <DataMember()>
  Public Property PlayerOrders As PlayerOrdersSettings
    Get
      Return _PlayerOrders
    End Get
    Set(value As PlayerOrdersSettings)
      _PlayerOrders = value
    End Set
  End Property

  Private _SmoothStream As MyriadSmoothStreamSettings
  <DataMember()>
  Public Property SmoothStream As MyriadSmoothStreamSettings
    Get
      Return _SmoothStream
    End Get
    Set(value As MyriadSmoothStreamSettings)
      _SmoothStream = value
    End Set
  End Property

  Private _NewMedia As NewMediaSettings
  <DataMember()>
  Public Property NewMedia As NewMediaSettings
    Get
      Return _NewMedia
    End Get
    Set(value As NewMediaSettings)
      _NewMedia = value
      NotifyPropertyChanged("NewMedia")
    End Set
  End Property

  Private _SettingsFilename As String = ""
  ''' <summary>
  ''' Empty until LoadProfile has built the path; SaveProfile refuses to write while it is still
  ''' empty.
  ''' </summary>
  Public Function GetSettingsFilename() As String
    Return _SettingsFilename
  End Function

  Private _ProfileName As String = ""
  <DataMember()>
  Public Property ProfileName() As String
    Get
      Return _ProfileName
    End Get
    Set(value As String)
      ' The Nothing test comes first because calling Equals on a Nothing field would throw; a
      ' Nothing field with any new value always counts as a change.
      If _ProfileName Is Nothing OrElse Not _ProfileName.Equals(value) Then
        _ProfileName = value
        NotifyPropertyChanged("ProfileName")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Not a data member, so it is known only after LoadProfile sets it and reverts to Playout on
  ''' deserialization.
  ''' </summary>
  Public Property ApplicationType As LoadProfileAppTypeEnum
    Get
      Return _ApplicationType
    End Get
    Set(value As LoadProfileAppTypeEnum)
      If Not _ApplicationType.Equals(value) Then
        _ApplicationType = value
        NotifyPropertyChanged("ApplicationType")
      End If
    End Set
  End Property
  Private _ApplicationType As LoadProfileAppTypeEnum

  ''' <summary>
  ''' Loads the named profile for one application, from the version 6 XML file, from an
  ''' older-version copy, or from the registry, and always returns True; read errors are reported,
  ''' shown or not according to silentMode.
  ''' </summary>
  Public Function LoadProfile(applicationType As LoadProfileAppTypeEnum, profileName As String, settingsFilenameSuffix As String, silentMode As Boolean) As Boolean
    ___BRDebug.EnterMethod2(DebugMode.CallTrace, $"profileName={profileName}, suffix={If(settingsFilenameSuffix, "")}, silentMode={silentMode}")
    Dim dirName, coreSettingsFilename As String
    ' An empty or Nothing profile name falls back to "Profile1", so the folder, file name and
    ' ProfileName all use that name.
    If String.IsNullOrEmpty(profileName) OrElse profileName = "" Then profileName = "Profile1"
    dirName = MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MediaEngCoreShared.MyriadVersionEnum.v6)
    ' A failure to create the folder is only reported; the later File.Exists checks then find
    ' nothing and the registry path is used.
    Try
      If Not Directory.Exists(dirName) Then
        Directory.CreateDirectory(dirName)
      End If
    Catch ex As Exception
      ___BRDebug.ReportError(String.Format(Localisation.My.Resources.GeneralResources.TryingToCreateFolder0Text, dirName), ex, False)
    End Try
    coreSettingsFilename = "MediaEngineSettings"
    ' In VB string comparison Nothing acts like "", so both Nothing and "" leave the base name
    ' unchanged; a suffix "B" gives "MediaEngineSettings-B".
    If settingsFilenameSuffix > "" Then
      coreSettingsFilename &= "-" & settingsFilenameSuffix
    End If
    Me.ApplicationType = applicationType
    Dim appendedName As String
    appendedName = ""
    ' Other application types add nothing; for example Schedule with suffix "B" yields
    ' "MediaEngineSettings-B-Schedule.xml" inside the profile folder.
    Select Case applicationType
      Case LoadProfileAppTypeEnum.PlayoutDaemon
        appendedName = "-PlayoutDaemon"
      Case LoadProfileAppTypeEnum.RemoteEngineHost
        appendedName = "-Host"
      Case LoadProfileAppTypeEnum.MediaBrowser
        appendedName = "-MediaBrowser"
      Case LoadProfileAppTypeEnum.Schedule
        appendedName = "-Schedule"
    End Select
    Me.ProfileName = profileName
    _SettingsFilename = Path.Combine(dirName, coreSettingsFilename & appendedName & ".xml")
    ' When the version 6 file is missing, an existing file from the version 5 profile folder is
    ' copied over once; copy failures are ignored and the registry path then applies.
    If Not File.Exists(_SettingsFilename) Then
      Dim legacyName As String
      ' The daemon's older file had its own name: with no suffix it is
      ' "MediaEngineSettings-PlayoutEngine.xml", whereas every other type uses the same name as
      ' the new file.
      If applicationType = LoadProfileAppTypeEnum.PlayoutDaemon Then
        legacyName = coreSettingsFilename & "-PlayoutEngine.xml"
      Else
        legacyName = coreSettingsFilename & appendedName & ".xml"
      End If
      Dim legacySettings As String
      legacySettings = Path.Combine(MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MediaEngCoreShared.MyriadVersionEnum.v5), legacyName)
      If ___BRGeneral.CheckFileExists(legacySettings) Then
        Try
          File.Copy(legacySettings, _SettingsFilename)
        Catch ex As Exception
        End Try
      End If
    End If
    If File.Exists(_SettingsFilename) Then
      Dim xmlSettings As XDocument
      xmlSettings = Nothing
      Try
        ' Opened read-only while allowing others to write or delete it, so a running instance
        ' holding the file does not block the load.
        Using fileStream As FileStream = File.Open(_SettingsFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
          xmlSettings = XDocument.Load(fileStream)
        End Using
      Catch ex As Exception
        ___BRDebug.ReportError(String.Format(Localisation.My.Resources.GeneralResources.ReadingSettingsFile0Text, _SettingsFilename), ex, silentMode)
      End Try
      ' A file that failed to parse leaves xmlSettings Nothing, so no values are read, no save
      ' happens and the defaults remain.
      If xmlSettings IsNot Nothing Then
        Dim convertFromVersion5 As Boolean
        convertFromVersion5 = False
        Dim profileVersion As Single = 0.0
        Dim fileVersion As String
        ' A missing version attribute leaves profileVersion at 0 without setting the conversion
        ' flag, so the file is not rewritten, yet the colour code below still treats it as older
        ' than 6.0.
        fileVersion = xmlSettings.Root.@version
        If fileVersion IsNot Nothing Then
          ' Val reads the leading number, so "5.1" gives 5.1 and marks the file for conversion,
          ' while "6" or "6.0" does not.
          profileVersion = CSng(Val(fileVersion))
          If profileVersion < 6.0 Then
            convertFromVersion5 = True
          End If
        End If
        ManualPlayerAssignment = XmlFn.ReadSettingFromXml(Of Boolean)(xmlSettings, "./manualPlayerAssignment", False)
        ' -1 means the file stores no player count, in which case devices and the count are
        ' detected from the hardware instead.
        Dim numberPlayersIt As Integer = XmlFn.ReadSettingFromXml(Of Integer)(xmlSettings, "./numberPlayers", -1)
        If numberPlayersIt = -1 Then
          ' The detection branch skips the whole media device block below, so edit and record
          ' devices come only from AutoSetupDevices and its ASUse helpers.
          AutoSetupDevices(True, silentMode)
        Else
          ' The count is set before any player element is applied so that keys 1 to N exist;
          ' elements with an index outside 1 to N are skipped.
          NumberPlayers = ToRange(numberPlayersIt, MinPlayers, MaxPlayers)
          If ManualPlayerAssignment Then
            Dim playersList As List(Of XElement)
            playersList = (From p In xmlSettings.Root.Elements("players").Elements("player") Select p).ToList
            If playersList.Count > 0 Then
              For Each pl As XElement In playersList
                Dim plindx As Integer = CInt(pl.@index)
                If IsInRange(plindx, 1, NumberPlayers) Then
                  ' With manual assignment each player takes its whole stored element, including
                  ' its device, so the file fully defines the players.
                  _Players(plindx).Xml = pl
                End If
              Next
            End If
          Else
            ' With automatic assignment devices come from detection, keeping the stored count, and
            ' only captions, colours, visibility and the OCP flag are copied from the file through
            ' a temporary PlayerSettings.
            AutoSetupDevices(False, silentMode)
            Dim playersList As List(Of XElement)
            playersList = (From p In xmlSettings.Root.Elements("players").Elements("player") Select p).ToList
            If playersList.Count > 0 Then
              For Each pl As XElement In playersList
                Dim plindx As Integer = CInt(pl.@index)
                If IsInRange(plindx, 1, NumberPlayers) Then
                  Try
                    Dim temp As New PlayerSettings
                    temp.Xml = pl
                    _Players(plindx).Caption = temp.Caption
                    If profileVersion >= 6.0 Then
                      _Players(plindx).BackColorLight = temp.BackColorLight
                      _Players(plindx).TextColorLight = temp.TextColorLight
                      _Players(plindx).BackColorDark = temp.BackColorDark
                      _Players(plindx).TextColorDark = temp.TextColorDark
                    Else
                      If applicationType = LoadProfileAppTypeEnum.Schedule Then
                        _Players(plindx).SetToDefaultColors()
                      Else
                        _Players(plindx).BackColorLight = temp.BackColorLight
                        _Players(plindx).TextColorLight = temp.TextColorLight
                        _Players(plindx).BackColorDark = ___BRGeneral.GetHalfColour(temp.BackColorLight)
                        _Players(plindx).TextColorDark = ___BRGeneral.GetIdealTextColor(_Players(plindx).BackColorDark)
                      End If
                    End If
                    _Players(plindx).IsAlwaysVisible = temp.IsAlwaysVisible
                    _Players(plindx).AlwaysSendToOcp = temp.AlwaysSendToOcp
                  Catch ex As Exception

                  End Try
                End If
              Next
            End If
          End If

          With MediaDevices
            ' The auto player UID falls back to "|0" when absent, rather than keeping the current
            ' value like the other device fields.
            .AutoPlayerUid = XmlFn.ReadSettingFromXml(xmlSettings, "./mediaDevices/autoPlayerUid", "|0")

            .EditAudioUid = XmlFn.ReadSettingFromXml(xmlSettings, "./mediaDevices/editAudioUid", .EditAudioUid)
            ' A missing or empty UID falls back to the numeric id stored alongside it, converted
            ' to a UID; SaveProfile writes both forms so either reader finds its value.
            If .EditAudioUid <= "" Then
              Dim editAudioId As Integer
              editAudioId = XmlFn.ReadSettingFromXml(Of Integer)(xmlSettings, "./mediaDevices/editAudio", 0)
              .EditAudioUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(editAudioId)
            End If

            .RecordAudioUid = XmlFn.ReadSettingFromXml(xmlSettings, "./mediaDevices/recordAudioUid", .RecordAudioUid)
            If .RecordAudioUid <= "" Then
              Dim raId As Integer = XmlFn.ReadSettingFromXml(Of Integer)(xmlSettings, "./mediaDevices/recordAudio", 0)
              .RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(raId)
            End If

            .SegEditPlaybackAudioUid = XmlFn.ReadSettingFromXml(xmlSettings, "./mediaDevices/segEditPlaybackAudioUid", .SegEditPlaybackAudioUid)
            If .SegEditPlaybackAudioUid <= "" Then
              Dim rId As Integer = XmlFn.ReadSettingFromXml(Of Integer)(xmlSettings, "./mediaDevices/segEditPlaybackAudio", 0)
              .SegEditPlaybackAudioUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(rId)
            End If

            .SegEditRecordAudioUid = XmlFn.ReadSettingFromXml(xmlSettings, "./mediaDevices/segEditRecordAudioUid", .SegEditRecordAudioUid)
            If .SegEditRecordAudioUid <= "" Then
              Dim editRecordAudio As Integer
              editRecordAudio = XmlFn.ReadSettingFromXml(Of Integer)(xmlSettings, "./mediaDevices/segEditRecordAudio", 0)
              .SegEditRecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(editRecordAudio)
            End If
          End With
        End If

        Dim playerOrdersList As List(Of XElement)
        ' Order entries are matched by their itemType attribute; names that do not parse to an
        ' item type are ignored, and types absent from the file keep their current settings.
        playerOrdersList = (From pl In xmlSettings.Root.Elements("playerOrders").Elements("playerOrder") Select pl).ToList
        If playerOrdersList.Count > 0 Then
          For Each plo As XElement In playerOrdersList
            Dim ploIndex As PlayerOrderSettings.ItemTypesEnum
            If [Enum].TryParse(plo.@itemType, ploIndex) Then
              PlayerOrders.GetByItemType(ploIndex).Xml = plo
            End If
          Next
        End If

        With SmoothStream
          ' Each read passes the current value as its default, so missing elements leave the
          ' values from SetupDefaults or an earlier step untouched.
          .BufferSize = XmlFn.ReadSettingFromXml(Of SSBufferSizeEnum)(xmlSettings, "./smoothStream/bufferSize", .BufferSize)
          .SSDebugMode = XmlFn.ReadSettingFromXml(Of SmoothStreamSettings.SmoothStreamDebugMode)(xmlSettings, "./smoothStream/ssDebugMode", .SSDebugMode)
        End With

        ' Miscellaneous and media
        With NewMedia
          .RecordMediaLocally = XmlFn.ReadSettingFromXml(Of Boolean)(xmlSettings, "./newMedia/recordMediaLocally", .RecordMediaLocally)
        End With

        ' Rewrites an older file in place in the current format with the version attribute set to
        ' 6.0, so the conversion runs once.
        If convertFromVersion5 Then
          SaveProfile()
        End If
      End If
      ' If File.Exists check
    Else
      ___BRDebug.Append("Loading legacy profile")
      ' Reached when neither the new nor the older file exists; a successful registry load is
      ' adjusted per application and then saved, so the next load reads the XML file.
      If LoadLegacyProfile(profileName, silentMode) Then
        Select Case applicationType
          Case LoadProfileAppTypeEnum.MediaBrowser
            ' The media browser switches to manual assignment so the detected devices are stored
            ' as fixed per-player settings on save.
            ManualPlayerAssignment = True
          Case LoadProfileAppTypeEnum.Schedule
            If NumberPlayers > 0 Then
              ' Every Schedule player is labelled with the preview caption and given default
              ' colours, whatever the registry held.
              For Each ps In Players.Values
                ps.Caption = My.Resources.MediaResources.PlayerPreviewText
                ps.SetToDefaultColors()
              Next
            End If
          Case LoadProfileAppTypeEnum.PlayoutSplit
            ' Default colours for new players.
            If NumberPlayers > 0 Then
              ' Players 1 to 4 become group players and 5 to 6 break players numbered from 1
              ' (player 6 gets 6 - 5 + 1 = 2); higher players keep their captions and light
              ' colours, but every player's dark colours are derived again.
              For indx As Integer = 1 To NumberPlayers
                With Players(indx)
                  Select Case indx
                    Case 1 To 4
                      .Caption = String.Format(My.Resources.MediaResources.PlayerGroupIndexText, indx)
                      .BackColorLight = HelperWpf.GetFromOaColor(13631439)
                    Case 5 To 6
                      .Caption = String.Format(My.Resources.MediaResources.PlayerBreakIndexText, indx - 5 + 1)
                      .BackColorLight = HelperWpf.GetFromOaColor(12648447)
                  End Select
                  .BackColorDark = ___BRGeneral.GetHalfColour(.BackColorLight)
                  .TextColorDark = ___BRGeneral.GetIdealTextColor(.BackColorDark)
                End With
              Next
            End If
        End Select
        SaveProfile()
      End If
    End If
    ' Checked once more after whichever source was used, so the order list is consistent even when
    ' the XML held partial or unknown entries.
    PlayerOrders.CheckMediaTypesValid()
    ___BRDebug.ExitMethod2(DebugMode.CallTrace, "")
    Return True
  End Function

  ''' <summary>
  ''' Writes the whole settings tree to the path LoadProfile built and reports success; any
  ''' exception is reported and turned into False, leaving the previous file unless Save had already
  ''' begun writing.
  ''' </summary>
  Public Function SaveProfile() As Boolean
    ___BRDebug.EnterMethod()
    ' Without a prior LoadProfile there is no path, so nothing is written and False is returned.
    If _SettingsFilename = "" Then
      ___BRDebug.ExitMethod("No settings filename")
      Return False
    End If

    Try
      Dim mediaEngineSettingsXml As New XElement("mediaEngineSettings")
      mediaEngineSettingsXml.Add(New XAttribute("version", SETTINGS_VERSION))

      mediaEngineSettingsXml.Add(New XElement("manualPlayerAssignment", _ManualPlayerAssignment))
      mediaEngineSettingsXml.Add(New XElement("numberPlayers", _NumberPlayers))

      ' Each player is written as a player element carrying its dictionary key as the index
      ' attribute and the descendant elements of its own Xml, which LoadProfile reads back by that
      ' index.
      mediaEngineSettingsXml.Add(New XElement("players", From p In _Players Select New XElement("player", New XAttribute("index", p.Key), p.Value.Xml.Descendants)))

      ' Each device is stored as a UID and, where present, a numeric id converted from it,
      ' matching the fallback LoadProfile uses when a UID element is missing or empty.
      mediaEngineSettingsXml.Add(New XElement("mediaDevices",
                                              New XElement("autoPlayerUid", _MediaDevices.AutoPlayerUid),
                                              New XElement("editAudioUid", _MediaDevices.EditAudioUid),
                                              New XElement("editAudio", SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(_MediaDevices.EditAudioUid)),
                                              New XElement("recordAudio", SmoothStreamMethods.GetWaveInDeviceIdFromCaptureUid(_MediaDevices.RecordAudioUid)),
                                              New XElement("recordAudioUid", _MediaDevices.RecordAudioUid),
                                              New XElement("segEditPlaybackAudioUid", _MediaDevices.SegEditPlaybackAudioUid),
                                              New XElement("segEditPlaybackAudio", SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(_MediaDevices.SegEditPlaybackAudioUid)),
                                              New XElement("segEditRecordAudio", SmoothStreamMethods.GetWaveInDeviceIdFromCaptureUid(_MediaDevices.SegEditRecordAudioUid)),
                                              New XElement("segEditRecordAudioUid", _MediaDevices.SegEditRecordAudioUid)
      ))

      ' Order entries are written with their item type as an attribute so LoadProfile can look
      ' each one up by type.
      mediaEngineSettingsXml.Add(New XElement("playerOrders", From p In _PlayerOrders.MediaTypes Select New XElement("playerOrder", New XAttribute("itemType", p.ItemType), p.Xml.Descendants)))
      mediaEngineSettingsXml.Add(New XElement("smoothStream", New XElement("bufferSize", _SmoothStream.BufferSize), New XElement("ssDebugMode", _SmoothStream.SSDebugMode)))
      mediaEngineSettingsXml.Add(New XElement("newMedia", New XElement("recordMediaLocally", _NewMedia.RecordMediaLocally)))

      mediaEngineSettingsXml.Save(_SettingsFilename)
      ___BRDebug.ExitMethod()

      Return True
    Catch ex As Exception
      ___BRDebug.ReportError(String.Format(My.Resources.MediaEngineResources.SavingMediaEngineSettingsTo0ErrorText, _SettingsFilename), ex,
      False)
      ___BRDebug.ExitMethod("Failed")
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Result of device detection; Unknown is 0, so the callers' If tests treat any other member as a
  ''' recognised device.
  ''' </summary>
  Private Enum KnownSoundDevicesEnum
    Unknown
    EchoAudio4Channel
    EchoAudio3Channel
    Delta44
    Delta1010
    Edirol101
    OctaCapture
    DuoCapture
    Asi
    Delta1010Lt
    Axia
    Dante
    Lynx
    DRAirLite
    VirtualAudioCable
  End Enum

  ' MEDev - User settings
  Public Function LoadLegacyProfile(profile As String, silentMode As Boolean) As Boolean
    Dim hklm As String
    hklm = "SOFTWARE\PrinoVik\AudioSettings\Profiles\" & profile

    Dim numberWaveInDevices As Integer
    Dim numberWaveOutDevices As Integer
    If profile = "" Then Return False
    _ProfileName = profile
    ' The wave-in count feeds the record device default and range below; the wave-out count is not
    ' used afterwards.
    MultimediaApi.GetNumberSuitableWaveInDevices(AudioFormat.SamplerateEnum.Is44Hz, AudioFormat.ChannelsEnum.Mono, numberWaveInDevices)
    MultimediaApi.GetNumberSuitableWaveOutDevices(AudioFormat.SamplerateEnum.Is44Hz, AudioFormat.ChannelsEnum.Mono, numberWaveOutDevices)

    Dim autoAssignPlayers As Integer = HiveConstants.HKEY_LOCAL_MACHINE
    ' A stored 0 means manual assignment; a missing value defaults to 1, automatic.
    ManualPlayerAssignment = BRRegistry.ReadDWord(autoAssignPlayers, hklm & "\Players", "AutomaticPlayerAssignment", 1) = 0
    Dim numPlayersInt As Integer = HiveConstants.HKEY_LOCAL_MACHINE
    Dim legacyNumberPlayers As Integer = BRRegistry.ReadDWord(numPlayersInt, hklm & "\Players", "NumberPlayers", -1)
    ' Automatic assignment or a missing count both run full detection, so per-player registry
    ' entries are read only for manual profiles with a stored count.
    If legacyNumberPlayers = -1 Or ManualPlayerAssignment = False Then
      ' Not including ASI because the ASI drivers tend to report far more WaveOut ports than are actually available.
      AutoSetupDevices(True, silentMode)
    Else
      NumberPlayers = ToRange(legacyNumberPlayers, _MinPlayers, _MaxPlayers)
      Dim diffPlayerColoursInt As Integer = HiveConstants.HKEY_LOCAL_MACHINE
      Dim displayDiffPlayerColours As Boolean = BRRegistry.ReadDWord(diffPlayerColoursInt, hklm & "\Players", "DisplayDiffPlayerColours", 0) <> 0
      Dim defaultPlayerDeviceId As String
      ' The default render device id is only the initial device of each new player; the registry
      ' device id read next replaces it.
      defaultPlayerDeviceId = SmxDeviceEnumerator.ResolveDefaultRenderDevice?.Id
      For netplayerIndx As Integer = 1 To _NumberPlayers
        Dim player As New PlayerSettings(MediaDeviceTypeEnum.smtNone, defaultPlayerDeviceId, 0, netplayerIndx.ToString)
        With player
          If netplayerIndx <= NumberPlayers Then
            ' Use the ID set in the Registry. We need to pass through each and set the VBMP Codec.
            .DeviceId = BRRegistry.ReadDWord(numPlayersInt, hklm & "\Players", "PlayerSoundDevice" & ToInvariantString(netplayerIndx), netplayerIndx)
          Else
            .DeviceId = 0
          End If
          .DeviceUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(.DeviceId)
          Dim caption As String = ToInvariantString(netplayerIndx)
          Dim backColourArgb As Color
          backColourArgb = System.Windows.Media.Colors.DarkGray
          ' With the option on, players take the fixed palette from GetSrmPlayerColour; otherwise
          ' a stored ColourN value replaces dark grey, and -1 or a missing value keeps dark grey.
          If displayDiffPlayerColours Then
            backColourArgb = GetSrmPlayerColour(netplayerIndx)
          Else
            Dim oaColor As Integer
            oaColor = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "Colour" & ToInvariantString(netplayerIndx), -1)
            If oaColor <> -1 Then
              HelperWpf.SetToOaColor(backColourArgb, oaColor)
            End If
          End If

          .Caption = BRRegistry.ReadString(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "Caption" & ToInvariantString(netplayerIndx), caption)
          .IsAlwaysVisible = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "Visible" & ToInvariantString(netplayerIndx), 1) <> 0
          .BackColorLight = backColourArgb
        End With
        ' Each player is replaced outright, so settings created by the NumberPlayers setter are
        ' discarded.
        Players(netplayerIndx) = player
      Next netplayerIndx
      Dim playIdByUid As Integer
      ' The last player's id seeds the edit device defaults only when it is below 50; a larger id
      ' leaves the seed at 0, so a missing edit value points at index 0.
      If NumberPlayers > 0 AndAlso Players(NumberPlayers).DeviceId < 50 Then
        playIdByUid = Players(NumberPlayers).DeviceId
      Else
        playIdByUid = 0
      End If
      With MediaDevices
        ' New sound device id field. Only used by PlayoutEngine.exe (VBMP).
        Dim rawDeviceId, deviceId As Integer
        ' The stored value counts from 1: a stored 3 gives raw 2 and id 1000 + 2 * 100 = 1200; a
        ' missing value gives raw equal to the seed.
        rawDeviceId = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "EditSoundDevice", playIdByUid + 1) - 1
        deviceId = 1000 + rawDeviceId * 100
        .EditAudioUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(deviceId)

        Dim segEditPlaybackDeviceId As Integer
        segEditPlaybackDeviceId = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "SegEditSoundDevice", playIdByUid + 1)
        ' Values below 50 are 1-based and are converted (2 becomes 1100); values of 50 or more are
        ' passed on unchanged as ids.
        If segEditPlaybackDeviceId < 50 Then
          segEditPlaybackDeviceId = 1000 + (segEditPlaybackDeviceId - 1) * 100
        End If
        Dim rawSegDeviceId As Integer
        rawSegDeviceId = segEditPlaybackDeviceId
        .SegEditPlaybackAudioUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(rawSegDeviceId)

        Dim rawRecordDeviceId As Integer
        ' Also 1-based with a default one past the last wave-in device; with 2 devices and no
        ' value, 3 - 1 = 2, kept within -1 to 2, and a result of -1 becomes 0 in the next line.
        rawRecordDeviceId = ToRange(BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "RecordingSoundDevice", numberWaveInDevices + 1) - 1, -1, numberWaveInDevices)
        .RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(Max(rawRecordDeviceId, 0))
        ' The segment editor records from the same capture device as the main recorder.
        .SegEditRecordAudioUid = .RecordAudioUid
      End With
    End If

    With PlayerOrders
      ' Media wall and triggered items share the FirstPlayer and LastPlayer values, defaulting to
      ' the range 1 to 255.
      With .GetByItemType(PlayerOrderSettings.ItemTypesEnum.MediaWallItem)
        .FirstPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "FirstPlayer", 1)
        .LastPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "LastPlayer", 255)
      End With

      With .GetByItemType(PlayerOrderSettings.ItemTypesEnum.TriggeredItem)
        .FirstPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "FirstPlayer", 1)
        .LastPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "LastPlayer", 255)
      End With

      Dim instantPlayerNumber As Integer = HiveConstants.HKEY_LOCAL_MACHINE
      Dim instPlayerToUse As Integer
      instPlayerToUse = BRRegistry.ReadDWord(instantPlayerNumber, hklm & "\Players", "InstantPlayerNumber", 0)
      ' 99 and 255 both mean the last player; any choice above 1 then defaults the instant range
      ' to run from 255 down to 1.
      If instPlayerToUse = 99 Or instPlayerToUse = 255 Then
        instPlayerToUse = _NumberPlayers
      End If
      Dim firstInstantPlayer As Integer = 1
      Dim lastInstantPlayer As Integer = 255
      If instPlayerToUse > 0 Then
        If instPlayerToUse > 1 Then
          firstInstantPlayer = 255
          lastInstantPlayer = 1
        End If
      End If

      ' Worked case with 6 players and InstantPlayerNumber 4: defaults 255 and 1, then LastPlayer
      ' is raised to 255, and both are capped to 6, so instant items go to player 6 only.
      With .GetByItemType(PlayerOrderSettings.ItemTypesEnum.FavouriteItem)
        .FirstPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "FirstInstantPlayer", firstInstantPlayer)
        .LastPlayer = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "LastInstantPlayer", lastInstantPlayer)
        ' Legacy order of player splashes for Instant (keyboard only) is sorted in order of the CustomButtonItems list by default.
        If .FirstPlayer <= 0 Then
          .FirstPlayer = 1
          .LastPlayer = 255
        End If
        If .LastPlayer < .FirstPlayer Then
          .LastPlayer = .FirstPlayer
        End If
        If .FirstPlayer > _NumberPlayers Then .FirstPlayer = _NumberPlayers
        If .LastPlayer > _NumberPlayers Then .LastPlayer = _NumberPlayers
      End With

      ' Legacy order of player splashes for Auto Hook is ascending from the lowest to highest (i.e. unassigned).
      With .GetByItemType(PlayerOrderSettings.ItemTypesEnum.AutoHook)
        Dim hookPlayerNumber As Integer = HiveConstants.HKEY_LOCAL_MACHINE
        Dim hookPlayer As Integer
        ' A positive hook number pins auto hook to that single player, with 99 mapped to 255
        ' before capping; 0 or a missing value allows 1 to 255, capped to the player count.
        hookPlayer = BRRegistry.ReadDWord(hookPlayerNumber, hklm & "\Players", "HookPlayerNumber", 0)
        If hookPlayer <= 0 Then
          .FirstPlayer = 1
          .LastPlayer = 255
        Else
          .FirstPlayer = hookPlayer
          If .FirstPlayer = 99 Then .FirstPlayer = 255
          .LastPlayer = .FirstPlayer
        End If
        ' With no players both limits are capped to 0.
        If .FirstPlayer > _NumberPlayers Then .FirstPlayer = _NumberPlayers
        If .LastPlayer > _NumberPlayers Then .LastPlayer = _NumberPlayers
      End With

      Dim previewPlayerNumber As Integer = HiveConstants.HKEY_LOCAL_MACHINE
      Dim previewChoice, previewPlayer As Integer
      previewPlayer = BRRegistry.ReadDWord(previewPlayerNumber, hklm & "\Players", "PreviewPlayerNumber", 0)
      ' 0, 99 and 255 all select the last player; only FirstPlayer is set for preview items,
      ' leaving LastPlayer as it was.
      If previewPlayer = 0 Or previewPlayer = 99 Or previewPlayer = 255 Then
        ' 0 was DISABLED option. Is probably a bug, whatever, it defaults to ALL.
        previewPlayer = _NumberPlayers
      End If
      previewChoice = previewPlayer

      .GetByItemType(PlayerOrderSettings.ItemTypesEnum.PreviewItem).FirstPlayer = previewChoice
    End With

    ' MEDev - new Smooth Stream PE core settings.
    With SmoothStream
      Dim ssUseLargeBuffers As Boolean
      ' The old large-buffer flag decides only the default buffer size; an explicit
      ' SmoothStreamBufferSize value overrides it.
      ssUseLargeBuffers = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "SmoothStreamUseLargeBuffers", 0) <> 0

      .BufferSize = CType(BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "SmoothStreamBufferSize", CType(IIf(ssUseLargeBuffers, SSBufferSizeEnum.Extended, SSBufferSizeEnum.Standard), Long)), SSBufferSizeEnum)
      .SSDebugMode = CType(BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "SSDebugMode", 0), SmoothStreamSettings.SmoothStreamDebugMode)
    End With

    ' Miscellaneous and media
    With _NewMedia
      .RecordMediaLocally = BRRegistry.ReadDWord(HiveConstants.HKEY_LOCAL_MACHINE, hklm & "\Players", "AudioRecordLocal", 0) <> 0
    End With
    PlayerOrders.CheckMediaTypesValid()
    Return True
  End Function

  ''' <summary>
  ''' Returns a fixed OLE colour for players 1 to 6, converted to a WPF colour; any other index gets
  ''' dark grey.
  ''' </summary>
  Public Function GetSrmPlayerColour(playerIndex As Integer) As Color
    Dim navPlayerColourOle As Integer
    Select Case playerIndex
      Case 1
        navPlayerColourOle = 7846775
      Case 2
        navPlayerColourOle = 7829469
      Case 3
        navPlayerColourOle = 14518408
      Case 4
        navPlayerColourOle = 7851212
      Case 5
        navPlayerColourOle = 12447229
      Case 6
        navPlayerColourOle = 11184810
      Case Else
        Return Colors.DarkGray
    End Select
    Dim channelColor As Color
    HelperWpf.SetToOaColor(channelColor, navPlayerColourOle)
    Return channelColor
  End Function

  ' MEDev - User player colours.
  Public Function SetPlayersToSrmColours() As Boolean
    For indx As Integer = 1 To _Players.Count
      _Players(indx).BackColorLight = GetSrmPlayerColour(indx)
      _Players(indx).TextColorLight = Colors.Black
      _Players(indx).BackColorDark = ___BRGeneral.GetHalfColour(_Players(indx).BackColorLight)
      _Players(indx).TextColorDark = ___BRGeneral.GetIdealTextColor(_Players(indx).BackColorDark)
    Next
    Return True
  End Function

  ' Reverts to the legacy colours than an upgraded system with new settings from the registry would have used.
  Public Function SetPlayersToDefaultColours() As Boolean
    For Each ps As PlayerSettings In _Players.Values
      ps.SetToDefaultColors()
    Next
    Return True
  End Function

  ' MEDev - User settings. Setup the appropriate sound device list.
  Public Function AutoSetupDevices(setNumberPlayers As Boolean, silentMode As Boolean) As Boolean
    Dim waveoutcaxaps As New MultimediaApi.WAVEOUTCAPS
    Dim waveOutDeviceCount As Short
    Dim waveInDeviceCount As Integer
    Try
      ' If enumeration throws, the count stays 0, so the name scan is skipped and the generic
      ' fallback assigns no devices.
      waveOutDeviceCount = CShort(SmxDeviceEnumerator.RenderDevices.Count)
    Catch ex As Exception
      ___BRDebug.ReportError(My.Resources.MediaEngineResources.ReadingListAvailableSoundDevicesText, ex, silentMode)
    End Try

    ___BRDebug.Append("Number Suitable Playback Devices=" & waveOutDeviceCount)

    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim i As Short
    Try
      ' Devices are scanned in order and the first name whose helper returns a known device ends
      ' the scan; a helper returning Unknown lets scanning continue with the next device.
      For i = 0 To waveOutDeviceCount - 1
        ' Note, SRM will only now return DEVICE_INDEX_UNKNOWN as an error if it fails to open the device.
        Dim deviceName As String
        deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(i, 0, True)
        If deviceName.IndexOf("(Virtual Audio Cable)", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseVirtualAudioCable(setNumberPlayers)
          ' The enum converts to Boolean, so any value other than Unknown (0) exits the loop.
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Lynx", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          ' This branch continues only when the caps record's manufacturer id is &HD4 and the low
          ' byte of its product id is positive.
          If waveoutcaxaps.wMid <> &HD4S Or (waveoutcaxaps.wPid And &HFFS) <= 0 Then
            Continue For
          End If
          knownSoundDevice = ASUseLynx(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Dante", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseDante(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Axia", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseAxia(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("USB AUDIO  CODEC", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseDRAirLite(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Layla", StringComparison.InvariantCultureIgnoreCase) >= 0 Or deviceName.IndexOf("AudioFire", StringComparison.InvariantCultureIgnoreCase) >= 0 Or deviceName.IndexOf("Gina", StringComparison.InvariantCultureIgnoreCase) >= 0 _
          Or deviceName.IndexOf("Mia", StringComparison.InvariantCultureIgnoreCase) >= 0 Or deviceName.IndexOf("Echo3G", StringComparison.InvariantCultureIgnoreCase) >= 0 Or deviceName.IndexOf("Darla", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseEcho(setNumberPlayers)

          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Delta", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseDelta(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("OCTA-CAPTURE", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseOctaCapture(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("DUO-CAPTURE", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseDuoCapture(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        ElseIf deviceName.IndexOf("Edirol", StringComparison.CurrentCultureIgnoreCase) >= 0 Or deviceName.IndexOf("UA-101", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          Dim legacyUA101Indicator As Boolean
          ' Names containing "UA-101" take a stricter path: when the suitable stereo device call
          ' returns below 4, the user is told the ports are not separated and the scan stops with
          ' the device unknown.
          legacyUA101Indicator = deviceName.IndexOf("UA-101", StringComparison.CurrentCultureIgnoreCase) >= 0
          Dim suitableDeviceCount As Integer = 0
          If legacyUA101Indicator And MultimediaApi.GetNumberSuitableWaveOutDevices(AudioFormat.SamplerateEnum.Is44Hz, AudioFormat.ChannelsEnum.Stereo, suitableDeviceCount) < 4 Then
            MessageBox.Show(String.Format(My.Resources.MediaResources.EdirolUA101NotSetToUseSeparatedPortsRestartThisApplicationText, vbLf), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit For
          Else
            knownSoundDevice = ASUseEdirol101(setNumberPlayers)
            If knownSoundDevice Then
              Exit For
            Else
              Continue For
            End If
          End If
        ElseIf deviceName.IndexOf("- ASI", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          knownSoundDevice = ASUseASI(setNumberPlayers)
          If knownSoundDevice Then
            Exit For
          Else
            Continue For
          End If
        End If
      Next
    Catch ex As Exception
      ' Don't want any exceptions ruining us.
      ___BRDebug.ReportError(Localisation.My.Resources.GeneralResources.AutomaticallyCheckingAvailableAudioDevicesText, ex, False)
    End Try

    Dim numHave As Integer = 0

    ' Generic fallback: the first render device whose name is not like "*digital*" and that has
    ' more than one output takes the players, starting from its highest output.
    If knownSoundDevice = KnownSoundDevicesEnum.Unknown Then
      Dim gotOne As Boolean
      For indx As Integer = 0 To waveOutDeviceCount - 1
        Dim smxInfo As Smx6.SmxDeviceInfo
        smxInfo = Smx6.SmxDeviceEnumerator.RenderDevices(indx)
        If Not SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(smxInfo.Index, 0, False) Like "*digital*" Then
          Dim smxCount As Integer
          smxCount = Smx6.SmxDeviceEnumerator.RenderDevices(indx).SmxOutputCount
          If smxCount > 1 Then
            gotOne = True

            ' The count comes from the device's outputs only when no count is set, for example
            ' after a missing numberPlayers element.
            If NumberPlayers <= 0 Then
              NumberPlayers = ToRange(Smx6.SmxDeviceEnumerator.RenderDevices(indx).SmxOutputCount, _MinPlayers, _MaxPlayers)
            End If

            Dim numScrPlayers As Integer
            numScrPlayers = Math.Min(_NumberPlayers, smxCount)
            ' Player 1 gets the highest output: 4 players on device index 2 with 8 outputs give
            ' 1203, 1202, 1201 and 1200 for players 1 to 4.
            For plIndx As Integer = numScrPlayers - 1 To 0 Step -1
              numHave += 1
              _Players(numHave).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + smxInfo.Index * 100 + plIndx)
            Next
            Exit For
          End If
        End If
      Next indx
      ' With no multi-output device the auto player device becomes "|0" and the count comes from
      ' the device count or the existing value, bounded by the limits.
      If Not gotOne Then
        MediaDevices.AutoPlayerUid = "|0"
        If NumberPlayers <= 0 Then
          NumberPlayers = ToRange(waveOutDeviceCount, CShort(_MinPlayers), CShort(_MaxPlayers))
        Else
          NumberPlayers = ToRange(NumberPlayers, _MinPlayers, _MaxPlayers)
        End If
        If NumberPlayers > 0 Then
          ' When the maximum allows it, at least 4 players are kept.
          If _MaxPlayers >= 4 Then
            NumberPlayers = ToRange(NumberPlayers, 4, _MaxPlayers)
          End If
          ' With fewer than 3 render devices every player is sent to "|0"; otherwise outputs are
          ' taken device by device, each from its highest output, until every player has one.
          If waveOutDeviceCount < 3 Then
            For Each ps In _Players.Values
              ps.DeviceUid = "|0"
              numHave += 1
            Next
          Else
            For Each smxInfo In Smx6.SmxDeviceEnumerator.RenderDevices
              For playerIndex As Integer = smxInfo.SmxOutputCount - 1 To 0 Step -1
                numHave += 1
                _Players(numHave).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + smxInfo.Index * 100 + playerIndex)
                If numHave >= NumberPlayers Then Exit For
              Next
              If numHave >= NumberPlayers Then Exit For
            Next
          End If
        End If
      End If

      ' Remaining players copy the device of the last assigned player; when none was assigned,
      ' numHave becomes 1 and player 1's own device is copied onward.
      If numHave < _NumberPlayers Then
        If numHave = 0 Then numHave = 1
        For indx As Integer = numHave + 1 To _NumberPlayers
          _Players(indx).SetDevice(_Players(numHave).Type, _Players(numHave).DeviceId)
        Next
        numHave = _NumberPlayers
      End If
    End If

    ' A count above the maximum is cut back, which also removes the surplus player entries.
    If _NumberPlayers > _MaxPlayers Then
      NumberPlayers = _MaxPlayers
    End If

    If _NumberPlayers > 0 Then
      Dim lastPlayerDevice As Integer = -1
      ' Players left with device id 0 take the id of the highest-keyed player that has a nonzero
      ' id, so unassigned players share the last real device.
      lastPlayerDevice = (From p As KeyValuePair(Of Integer, PlayerSettings) In _Players Where p.Value.DeviceId > 0 Order By p.Key Select p.Value.DeviceId).LastOrDefault
      If lastPlayerDevice > 0 Then
        For Each indxPlayer As PlayerSettings In (From p As KeyValuePair(Of Integer, PlayerSettings) In _Players Where p.Value.DeviceId = 0 Select p.Value)
          indxPlayer.DeviceId = lastPlayerDevice
        Next
      End If
      With MediaDevices
        ' An id of 1000 or more was built from a device index above, so edit devices only fill in
        ' values that are blank or shorter than 5 characters; lower ids overwrite both edit
        ' devices with the last player's UID.
        If _Players(_NumberPlayers).DeviceId >= 1000 Then
          If String.IsNullOrWhiteSpace(.SegEditPlaybackAudioUid) OrElse .SegEditPlaybackAudioUid.Length < 5 Then
            .SegEditPlaybackAudioUid = _Players(_NumberPlayers).DeviceUid
          End If
          If String.IsNullOrWhiteSpace(.EditAudioUid) OrElse .EditAudioUid.Length < 5 Then
            .EditAudioUid = _Players(_NumberPlayers).DeviceUid
          End If
        Else
          .SegEditPlaybackAudioUid = _Players(_NumberPlayers).DeviceUid
          .EditAudioUid = _Players(_NumberPlayers).DeviceUid
        End If

        ' Unknown hardware records from the default capture device unless the wave-in query
        ' returns 1, in which case "|0" is used; a known device keeps what its helper set and only
        ' fills a blank segment-edit record device.
        If knownSoundDevice = 0 Then
          If MultimediaApi.GetNumberSuitableWaveInDevices(AudioFormat.SamplerateEnum.Is44Hz, AudioFormat.ChannelsEnum.Mono, waveInDeviceCount) <> 1 Then
            ' MEDev - In multimediaapi.bas, on return, the value of wave in devices is decremented.
            .RecordAudioUid = String.Concat(Smx6.SmxDeviceEnumerator.ResolveDefaultCaptureDevice?.Id, "|0")
          Else
            .RecordAudioUid = "|0"
          End If
          .SegEditRecordAudioUid = .RecordAudioUid
        Else
          If String.IsNullOrWhiteSpace(.SegEditRecordAudioUid) OrElse .SegEditRecordAudioUid.Length < 5 Then
            .SegEditRecordAudioUid = .RecordAudioUid
          End If
        End If
      End With
    End If

    Return True
  End Function

  ''' <summary>
  ''' Returns the first render device whose name matches the first pattern and, when given, the
  ''' second, by Like patterns or by case-insensitive substring; returns Nothing if none match.
  ''' </summary>
  Private Function FindMatchingRenderDevice(ByRef firstString As String, Optional ByRef secondString As String = "", Optional ByRef useLike As Boolean = False) As Smx6.SmxDeviceInfo
    For Each smxInfo As Smx6.SmxDeviceInfo In Smx6.SmxDeviceEnumerator.RenderDevices
      If useLike Then
        If smxInfo.Name Like firstString AndAlso (secondString = "" Or smxInfo.Name Like secondString) Then
          Return smxInfo
        End If
      Else
        If InStr(1, smxInfo.Name, firstString, vbTextCompare) > 0 AndAlso ((secondString = "" Or InStr(1, smxInfo.Name, secondString, vbTextCompare) > 0)) Then
          Return smxInfo
        End If
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Same matching over wave-in device names, returning the device index; 0 is returned when
  ''' nothing matches, the same value as a match on the first device.
  ''' </summary>
  Private Function FindMatchingWaveInDevice(ByRef firstString As String, Optional ByRef secondString As String = "", Optional ByRef useLike As Boolean = False) As Integer
    Dim i As Short
    For i = 0 To MultimediaApi.waveInGetNumDevs() - 1
      Dim theName As String
      theName = MultimediaApi.GetWaveInDeviceName(i)
      If useLike Then
        If theName Like firstString AndAlso (secondString = "" Or theName Like secondString) Then
          Return i
        End If
      Else
        If InStr(1, theName, firstString, vbTextCompare) > 0 AndAlso ((secondString = "" Or InStr(1, theName, secondString, vbTextCompare) > 0)) Then
          Return i
        End If
      End If
    Next
    Return 0
  End Function

  ''' <summary>
  ''' Counts render devices whose names contain both strings, ignoring case, and do not contain the
  ''' exclude string; an empty string matches every name.
  ''' </summary>
  Private Function GetMatchingWaveOutDeviceCount(Optional ByRef firstString As String = "", Optional ByRef secondString As String = "", Optional ByRef excludeString As String = "") As Short
    Dim boisDeviceCount As Short
    boisDeviceCount = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim matchingDeviceCount As Short
    matchingDeviceCount = 0
    Dim i As Integer
    For i = 0 To boisDeviceCount - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(i, 0, False)
      If firstString = "" Or deviceName.IndexOf(firstString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
        If secondString = "" Or deviceName.IndexOf(secondString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
          If excludeString = "" Or deviceName.IndexOf(excludeString, StringComparison.InvariantCultureIgnoreCase) < 0 Then
            matchingDeviceCount += 1S
          End If
        End If
      End If
    Next
    Return matchingDeviceCount
  End Function

  ''' <summary>
  ''' Counts wave-out devices with manufacturer id &amp;HD4 that are not named "Digital Audio
  ''' Interface" and maps each to a player from bits 8 to 11 of its product id.
  ''' </summary>
  Private Function ASUseLynx(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(MultimediaApi.waveOutGetNumDevs(), Short)

    If setNumberPlayers Then
      Dim lynxDeviceCount As Short
      lynxDeviceCount = 0
      For i As Integer = 0 To numberWaveOutDevices - 1
        Dim waveoutcaxaps As New MultimediaApi.WAVEOUTCAPS
        MultimediaApi.waveOutGetDevCaps(i, waveoutcaxaps, System.Runtime.InteropServices.Marshal.SizeOf(waveoutcaxaps))
        If waveoutcaxaps.wMid = &HD4S AndAlso waveoutcaxaps.szPname.IndexOf("Digital Audio Interface", StringComparison.InvariantCultureIgnoreCase) < 0 Then
          lynxDeviceCount += 1S
        End If
      Next
      ' When requested, the count of matching devices becomes the player count, then it is bounded
      ' by 0 and the maximum.
      NumberPlayers = lynxDeviceCount
    End If

    NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)

    Dim foundPlayers As Short
    Dim foundPlayerIndex As Short
    Dim foundAnalogueOuts As Short
    foundPlayers = 0
    foundPlayerIndex = 0
    Do While (foundPlayers < NumberPlayers) And (foundPlayerIndex <= (numberWaveOutDevices - 1))
      Dim waveoutcaxaps As New MultimediaApi.WAVEOUTCAPS
      MultimediaApi.waveOutGetDevCaps(foundPlayerIndex, waveoutcaxaps, System.Runtime.InteropServices.Marshal.SizeOf(waveoutcaxaps))
      If waveoutcaxaps.wMid = &HD4S AndAlso waveoutcaxaps.szPname.IndexOf("Digital Audio Interface", StringComparison.InvariantCultureIgnoreCase) < 0 Then
        foundPlayers += 1S
        ' Worked case: product id &H0203 gives (&H0200) / &H100 = 2, plus 1 = player 3; the player
        ' gets the raw wave-out index, not a 1000-based id.
        foundAnalogueOuts = CType(((waveoutcaxaps.wPid And &HF00S) / &H100S) + 1, Short)
        If foundAnalogueOuts > 0 And foundAnalogueOuts <= NumberPlayers Then
          _Players(foundAnalogueOuts).SetDevice(MediaDeviceTypeEnum.smtNone, foundPlayerIndex)
        End If
      End If
      foundPlayerIndex += 1S
    Loop
    Dim indx As Short
    ' The first wave-in device with the same manufacturer id and zero in those product bits
    ' becomes the recording device, using its index plus 1 as the capture id.
    For indx = 0 To MultimediaApi.waveInGetNumDevs()
      ' MEDev.
      Dim waveincaxaps As New MultimediaApi.WAVEINCAPS
      MultimediaApi.waveInGetDevCaps(indx, waveincaxaps, System.Runtime.InteropServices.Marshal.SizeOf(waveincaxaps))
      If waveincaxaps.wMid = &HD4S And ((waveincaxaps.wPid And &HF00S) / &H100S) = 0 Then
        ' Record Input.
        Dim asiPlayerCount As Integer
        asiPlayerCount = indx + 1
        _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(asiPlayerCount)
        _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
        Exit For
      End If
    Next
    knownSoundDevice = KnownSoundDevicesEnum.Lynx
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Maps "USB AUDIO  CODEC" outputs to players by the number in their names, sends a "WebStation"
  ''' output to player 4, and picks both recording devices by name.
  ''' </summary>
  Private Function ASUseDRAirLite(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim firstLine As Integer

    If setNumberPlayers Then
      Dim usbDeviceCount As Short
      usbDeviceCount = GetMatchingWaveOutDeviceCount("USB AUDIO  CODEC")
      ' Three matching outputs become 4 players, 4 stays, more than 4 is capped at 4, and fewer
      ' than 3 is used as found.
      Select Case usbDeviceCount
        Case 3
          ' Unknown what the 2nd Port is. Probably phone or hybrid. Camera generated audio will likely be present.
          usbDeviceCount += 1S
        Case 4
        Case Is > 4
          usbDeviceCount = 4
      End Select
      NumberPlayers = usbDeviceCount
    End If
    NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    For i As Integer = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(i, 0, False)
      Dim usbChannel As Short = 0
      ' IndexOf must be above 0, so a name that begins with the text is not matched here.
      If deviceName.IndexOf("USB AUDIO  CODEC", StringComparison.CurrentCultureIgnoreCase) > 0 Then
        If deviceName Like "Speakers (*- USB AUDIO  CODEC*" Then
          ' The channel comes from Val of what ParseLine returns starting at character 11, just
          ' past "Speakers ("; a name like "*(USB AUDIO  CODEC)*" without a number counts as
          ' channel 1.
          usbChannel = CType(Val(ParseLine(deviceName, 11, "-", 0, True, True)), Short)
        ElseIf deviceName Like "*(USB AUDIO  CODEC)*" Then
          usbChannel = 1
        End If
        If usbChannel > 0 And usbChannel <= NumberPlayers Then
          _Players(usbChannel).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + i * 100)
        End If
      ElseIf deviceName.IndexOf("WebStation", StringComparison.CurrentCultureIgnoreCase) > 0 Then
        ' Have to choose line 3-4 so that player 3-4 is triggered from the Pad in addition to line 1-2.
        usbChannel = 4
        If usbChannel > 0 And usbChannel <= NumberPlayers Then
          _Players(usbChannel).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + i * 100)
        End If
      End If
    Next

    ' Main recording uses the capture device whose name contains "(2- USB AUDIO  CODEC"; the
    ' segment editor records from the first one like "(USB AUDIO  CODEC".
    firstLine = FindMatchingWaveInDevice("*(2- USB AUDIO  CODEC*", "", True)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(firstLine)
    Dim usbCaptureId As Integer
    usbCaptureId = FindMatchingWaveInDevice("*(USB AUDIO  CODEC*", "", True)
    _MediaDevices.SegEditRecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(usbCaptureId)
    Return KnownSoundDevicesEnum.DRAirLite
  End Function

  ''' <summary>
  ''' Assigns outputs whose names contain "axia" after the first character to players by channel
  ''' number, capped at 8 players when counting, then fills higher players from the highest channel
  ''' found.
  ''' </summary>
  Private Function ASUseAxia(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short

    If setNumberPlayers Then
      Dim axiaDeviceCount As Short
      axiaDeviceCount = GetMatchingWaveOutDeviceCount("axia")
      If axiaDeviceCount > 8 Then
        axiaDeviceCount = 8
      End If
      NumberPlayers = axiaDeviceCount
    End If

    NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)

    Dim foundPlayers As Integer
    foundPlayers = 0
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim axiaChannel As Short = 0
      If deviceName.IndexOf("axia", StringComparison.CurrentCultureIgnoreCase) > 0 Then
        If deviceName Like "Livewire Out *" Then
          ' "Livewire Out" names give their channel through ParseLine from character 14 up to a
          ' space; other names are read with Val from character 10 onward.
          axiaChannel = CType(Val(ParseLine(deviceName, 15 - 1, " ", 0, True, True)), Short)
        Else
          axiaChannel = CType(Val(Mid(deviceName, 9 + 1)), Short)
        End If
        If axiaChannel > 0 And axiaChannel <= NumberPlayers Then
          If axiaChannel > foundPlayers Then foundPlayers = axiaChannel
          _Players(axiaChannel).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        End If
      End If

    Next
    ' Players above the highest found channel copy that channel's device; with no channel found,
    ' players keep their earlier devices.
    If foundPlayers > 0 Then
      For Idx As Integer = foundPlayers + 1 To NumberPlayers
        _Players(Idx).SetDevice(MediaDeviceTypeEnum.smtNone, _Players(foundPlayers).DeviceId)
      Next
    End If
    Dim firstLine As Integer
    firstLine = FindMatchingWaveInDevice("Livewire in 01*(Axia*", "", True)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(firstLine)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    knownSoundDevice = KnownSoundDevicesEnum.Axia
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Maps "DVS Transmit" outputs to players by channel pair, capped at 8 players when counting;
  ''' other names containing "Dante" leave the channel at 0 and are skipped.
  ''' </summary>
  Private Function ASUseDante(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short

    If setNumberPlayers Then
      Dim danteDeviceCount As Short
      danteDeviceCount = GetMatchingWaveOutDeviceCount("Dante")
      If danteDeviceCount > 8 Then
        danteDeviceCount = 8
      End If
      NumberPlayers = danteDeviceCount
    End If
    NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    Dim foundPlayers As Integer
    foundPlayers = 0
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim danteChannel As Short = 0
      If deviceName.IndexOf("Dante", StringComparison.CurrentCultureIgnoreCase) > 0 Then
        If deviceName Like "DVS Transmit *" Then
          danteChannel = CType(Val(ParseLine(deviceName, 13, "-", 0, True, True)), Short)
          ' Pairs map to players: a parsed first channel of 1 gives 1 \ 2 + 1 = 1, and 3 gives 3 \
          ' 2 + 1 = 2.
          danteChannel = CType((danteChannel \ 2S) + 1S, Short)
        End If
        If danteChannel > 0 And danteChannel <= NumberPlayers Then
          If danteChannel > foundPlayers Then foundPlayers = danteChannel
          _Players(danteChannel).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        End If
      End If
    Next
    If foundPlayers > 0 Then
      For Idx As Integer = foundPlayers + 1 To NumberPlayers
        _Players(Idx).SetDevice(MediaDeviceTypeEnum.smtNone, _Players(foundPlayers).DeviceId)
      Next
    End If
    Dim lineConnect As Integer
    ' Recording uses the capture device like "DVS Receive  1-2*", with two spaces, or index 0 when
    ' none matches.
    lineConnect = FindMatchingWaveInDevice("DVS Receive  1-2*", "", True)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(lineConnect)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    Return KnownSoundDevicesEnum.Dante
  End Function

  Private Function ASUseVirtualAudioCable(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim gotOne As Boolean
    Dim indx As Short

    If setNumberPlayers Then
      Dim vacDeviceCount As Short
      vacDeviceCount = GetMatchingWaveOutDeviceCount("(Virtual Audio Cable)")
      ' Currently VAC only supports 4 parallel channels.
      If vacDeviceCount > 4 Then
        ' More than 4 cable devices give 4 players, bounded by the player limits.
        vacDeviceCount = CType(ToRange(4, MinPlayers, MaxPlayers), Short)
      End If
      NumberPlayers = vacDeviceCount
    End If
    NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    gotOne = False
    For indx = 0 To numberWaveOutDevices - 1
      If SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False).Equals("Line 1 (Virtual Audio Cable)", StringComparison.InvariantCultureIgnoreCase) Then
        For ndx As Integer = 1 To NumberPlayers
          _Players(ndx).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        Next
        gotOne = True
        Exit For
      End If
    Next
    If Not gotOne Then
      For indx = 0 To numberWaveOutDevices - 1
        If SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False).IndexOf("(Virtual Audio Cable)", StringComparison.CurrentCultureIgnoreCase) > 0 Then
          For ndx As Integer = 1 To NumberPlayers
            _Players(ndx).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
          Next
        End If
      Next indx
    End If
    Dim firstLine As Smx6.SmxDeviceInfo = FindMatchingRenderDevice("Line 2*", "", True)
    If firstLine Is Nothing Then
      firstLine = FindMatchingRenderDevice("Line 1*", "", True)
    End If
    If firstLine IsNot Nothing Then
      ' The edit UID is the render device's Id with "|0" appended, and segment-edit playback uses
      ' the same device.
      _MediaDevices.EditAudioUid = firstLine.Id & "|0"
      _MediaDevices.SegEditPlaybackAudioUid = _MediaDevices.EditAudioUid
    End If
    Dim firstCaptureLine As Integer = 0
    Dim line2CaptureId As Integer
    line2CaptureId = FindMatchingWaveInDevice("Line 2*", "", True)
    If line2CaptureId > 0 Then
      firstCaptureLine = line2CaptureId
    Else
      firstCaptureLine = FindMatchingWaveInDevice("Line 1*", "", True)
    End If
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(firstCaptureLine)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    Return KnownSoundDevicesEnum.VirtualAudioCable
  End Function

  ''' <summary>
  ''' Uses 4 players when counting and maps each numbered output pair to a player.
  ''' </summary>
  Private Function ASUseOctaCapture(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short
    If setNumberPlayers Then
      NumberPlayers = 4
      NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    End If
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim octaCaptureLine As Short = 0
      If InStr(1, deviceName, "Octa-Capture", vbTextCompare) > 0 Then
        octaCaptureLine = CType(Val(ParseLine(deviceName, 1, "-", 0, True, True)), Short)
        ' Pair numbers map by (n \ 2) + 1: a parsed 1 gives player 1, 3 gives 2, 5 gives 3 and 7
        ' gives 4.
        octaCaptureLine = CType((octaCaptureLine \ 2) + 1, Short)
        If octaCaptureLine > 0 And octaCaptureLine <= NumberPlayers Then
          _Players(octaCaptureLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        End If
      End If
    Next indx

    Dim lineConnect As Integer
    ' Recording uses the capture device whose name contains both "OCTA-CAPTURE" and "5-6".
    lineConnect = FindMatchingWaveInDevice("OCTA-CAPTURE", "5-6", False)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(lineConnect)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    knownSoundDevice = KnownSoundDevicesEnum.OctaCapture
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Uses 4 players when counting and gives players 1 to 4, up to the player count, the first
  ''' matching output.
  ''' </summary>
  Private Function ASUseDuoCapture(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short
    If setNumberPlayers Then
      NumberPlayers = 4
      NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    End If
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim duoCaptureLine As Short = 0
      ' Given this a more unique term than simply Duo.
      If InStr(1, deviceName, "Duo-Capture", vbTextCompare) > 0 Then
        duoCaptureLine = 1
        ' Players 1 to 4, up to NumberPlayers, all share the first matching device.
        Do While duoCaptureLine <= 4 AndAlso duoCaptureLine <= NumberPlayers
          _Players(duoCaptureLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
          duoCaptureLine += 1S
        Loop
        Exit For
      End If
    Next indx

    Dim lineConnect As Integer
    lineConnect = FindMatchingWaveInDevice("DUO-CAPTURE", "", False)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(lineConnect)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    knownSoundDevice = KnownSoundDevicesEnum.DuoCapture
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Uses 4 players when counting and maps "UA-101" outputs to players by port pair, or by order
  ''' when no pair can be parsed.
  ''' </summary>
  Private Function ASUseEdirol101(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short
    If setNumberPlayers Then
      NumberPlayers = 4
      NumberPlayers = ToRange(NumberPlayers, 0, _MaxPlayers)
    End If
    Dim edirolCount As Short = 0
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim edirolLine As Short = 0
      If InStr(1, deviceName, "Edirol", vbTextCompare) > 0 Or InStr(1, deviceName, "UA-101", vbTextCompare) > 0 Then
        ' Names that begin with "Edirol", or have ":Edirol" at position 2, leave the line at 0 and
        ' so assign no player.
        If InStr(1, deviceName, "Edirol", vbTextCompare) = 1 Or InStr(1, deviceName, ":Edirol", vbTextCompare) = 2 Then
        Else
          If InStr(1, deviceName, "UA-101", vbTextCompare) > 0 Then
            'an external USB connected version of the UA-101 (the  <version
            '5030>).
            'This device, in my case, was running with 96kHz 24 bit sampling,
            'and since the device in "UA-101" mode has a maximum of 4 data
            'channels at this resolution (regardless of whether or not it is
            '"configured" to send/receive 1, 2, 4 or 8 channels), the
            'following line of code calculates the correct port:
            edirolLine = 0
            If InStr(1, deviceName, "(UA-101)", vbBinaryCompare) > 0 Then
              edirolCount += 1S
              edirolLine = CType(Val(ParseLine(deviceName, 1, "-", 0, True, True)), Short)
              ' Port pairs map by (n \ 2) + 1, so a parsed 3 gives player 2; the two prefixed
              ' forms parse from character 10 or 8 instead.
              edirolLine = CShort((edirolLine \ 2) + 1)
            ElseIf InStr(1, deviceName, "(EDIROL UA-101)", vbBinaryCompare) > 0 Then
              ' Case of a purported UA-1010
              edirolCount += 1S
              edirolLine = CType(Val(ParseLine(deviceName, 1, "-", 0, True, True)), Short)
              edirolLine = CShort((edirolLine \ 2) + 1)
            ElseIf Left(deviceName, 9) = "1:UA-101 " Then
              Dim tempEdirolLine As Short
              tempEdirolLine = CType(Val(ParseLine(deviceName, 9 + 1, "-", 0, True, True)), Short)
              edirolCount += 1S
              edirolLine = CShort((tempEdirolLine \ 2) + 1)
            ElseIf Left(deviceName, 7) = "UA-101 " Then
              Dim tempEdirolLine As Short
              tempEdirolLine = CType(Val(ParseLine(deviceName, 7 + 1, "-", 0, True, True)), Short)
              edirolCount += 1S
              edirolLine = CShort((tempEdirolLine \ 2) + 1)
            Else
              edirolCount += 1S
              ' An unrecognised "UA-101" name takes the next player in order of discovery.
              edirolLine = edirolCount
            End If
          End If
        End If
        If edirolLine > 0 And edirolLine <= NumberPlayers Then
          _Players(edirolLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        End If
      End If
    Next indx

    Dim lineConnect As Integer
    ' Recording uses the capture device whose name contains "UA-101" and "3-4".
    lineConnect = FindMatchingWaveInDevice("UA-101", "3-4", False)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(lineConnect)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    knownSoundDevice = KnownSoundDevicesEnum.Edirol101
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' First decides between the three-player and four-player variants from any family name, then
  ''' maps outputs to players; returns Unknown when no name matches in the first pass, so the caller
  ''' keeps scanning.
  ''' </summary>
  Private Function ASUseEcho(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      ' "Gina3G" is tested before the general family words because "Gina" would otherwise also
      ' match it.
      If InStr(1, deviceName, "Gina3G", vbTextCompare) <> 0 Then
        ' Three stereo channels and one analogue record.
        knownSoundDevice = KnownSoundDevicesEnum.EchoAudio3Channel
        If setNumberPlayers Then
          NumberPlayers = Math.Min(_MaxPlayers, 3)
        End If
        Exit For
      ElseIf InStr(1, deviceName, "Layla", vbTextCompare) > 0 Or InStr(1, deviceName, "Gina", vbTextCompare) > 0 _
        Or InStr(1, deviceName, "Mia", vbTextCompare) > 0 Or InStr(1, deviceName, "Echo3G", vbTextCompare) > 0 Or InStr(1, deviceName, "Darla", vbTextCompare) > 0 Then
        ' Four stereo channels and one analogue record.
        knownSoundDevice = KnownSoundDevicesEnum.EchoAudio4Channel
        If setNumberPlayers Then
          NumberPlayers = Math.Min(_MaxPlayers, 4)
        End If
        Exit For
      End If
    Next
    If knownSoundDevice Then
      Dim echoCount As Short = 0
      For indx = 0 To numberWaveOutDevices - 1
        Dim deviceName As String
        deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
        Dim echoLine As Short = 0
        ' Named analog outputs give a channel from 1 to 8 that maps by (n \ 2) + 1, so channel 3
        ' goes to player 2; other channel numbers are ignored.
        If deviceName Like "Analog Out * (ECHO3G)" Or deviceName Like "Analog Out * (AUDIOFIRE*)" Then
          echoLine = CType(Val(ParseLine(deviceName, 12, "-", 0, True, True)), Short)
          If echoLine > 0 And echoLine < 9 Then
            echoCount += 1S
            echoLine = CType(echoLine \ 2 + 1, Short)
            If echoLine > 0 And echoLine <= NumberPlayers Then
              _Players(echoLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
            End If
          End If
        Else
          If InStr(1, deviceName, "Layla", vbTextCompare) > 0 Or InStr(1, deviceName, "Gina", vbTextCompare) > 0 _
            Or InStr(1, deviceName, "Mia", vbTextCompare) > 0 Or InStr(1, deviceName, "Echo3G", vbTextCompare) > 0 Or InStr(1, deviceName, "Darla", vbTextCompare) > 0 Then
            If InStr(1, deviceName, "Analog", vbTextCompare) > 0 Then
              echoLine = CType(Val(ParseLine(deviceName, 13, "-", 0, True, True)), Short)
              If echoLine > 0 And echoLine < 9 Then
                echoCount += 1S
                echoLine = CType(echoLine \ 2 + 1, Short)
                If echoLine > 0 And echoLine <= NumberPlayers Then
                  _Players(echoLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
                End If
              End If
            ElseIf InStr(1, deviceName, "Virtual", vbTextCompare) > 0 Then
              echoLine = CType(Val(ParseLine(deviceName, 12, "-", 0, True, True)), Short)
              If echoLine > 0 And echoLine < 9 Then
                echoCount += 1S
                echoLine = CType(echoLine \ 2 + 1, Short)
                If echoLine > 0 And echoLine <= NumberPlayers Then
                  _Players(echoLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
                End If
              End If
            Else
              ' A family name that is neither analog nor virtual takes the next player in order of
              ' discovery.
              echoCount += 1S
              If echoCount <= NumberPlayers Then _Players(echoCount).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
            End If
          End If
        End If
      Next indx

      ' The first capture device like "Analog in 1-2 (AudioFire*", or with a family name plus
      ' "Analog" or "Virtual", becomes the recording device for both recorders.
      For indx = 0 To MultimediaApi.waveInGetNumDevs() - 1
        Dim deviceName As String
        deviceName = MultimediaApi.GetWaveInDeviceName(indx)
        ' Record Input.
        If deviceName Like "Analog in 1-2 (AudioFire*" Then
          Dim echoCaptureId As Integer
          echoCaptureId = indx
          _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(echoCaptureId)
          _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
          Exit For
        ElseIf (InStr(1, deviceName, "Layla", vbTextCompare) > 0 Or InStr(1, deviceName, "Gina", vbTextCompare) > 0 _
          Or InStr(1, deviceName, "Mia", vbTextCompare) > 0 Or InStr(1, deviceName, "Echo3G", vbTextCompare) > 0 Or InStr(1, deviceName, "Darla", vbTextCompare) > 0) _
          AndAlso (InStr(1, deviceName, "Analog", vbTextCompare) > 0 Or InStr(1, deviceName, "Virtual", vbTextCompare) > 0) Then
          ' SEE FUNCTION STUB: EchoWINAUDIO.GetWaveInDeviceName
          ' AN 8 CHANNEL MACHINE WILL REPORT Analog in 1 - 8 and Digital in 1 - 16
          ' CHECK THAT WE ARE FINDING THE RIGHT MACHINE!!!!
          Dim echoCaptureId As Integer
          echoCaptureId = indx
          _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(echoCaptureId)
          _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
          Exit For
        End If
      Next
    End If
    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Identifies the card variant from the first "Delta" name, sets 2 or 4 players when counting,
  ''' and maps outputs and the recording input.
  ''' </summary>
  Private Function ASUseDelta(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Short = CType(Smx6.SmxDeviceEnumerator.RenderDevices.Count, Short)
    Dim indx As Short
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      If InStr(1, deviceName, "Delta", vbTextCompare) > 0 Then
        ' "44" is tested before "1010LT", so a name containing both counts as the two-player
        ' variant; any other "Delta" name is the four-player variant.
        If InStr(1, deviceName, "44", vbTextCompare) > 0 Then
          knownSoundDevice = KnownSoundDevicesEnum.Delta44
          If setNumberPlayers Then
            NumberPlayers = Math.Min(_MaxPlayers, 2)
          End If
          Exit For
        ElseIf InStr(1, deviceName, "1010LT", vbTextCompare) > 0 Then
          knownSoundDevice = KnownSoundDevicesEnum.Delta1010Lt
          If setNumberPlayers Then
            NumberPlayers = Math.Min(_MaxPlayers, 4)
          End If
          Exit For
        Else
          knownSoundDevice = KnownSoundDevicesEnum.Delta1010
          If setNumberPlayers Then
            NumberPlayers = Math.Min(_MaxPlayers, 4)
          End If
          Exit For
        End If
      End If
    Next

    If knownSoundDevice Then
      Dim deltaCount As Short = 0
      Dim deltaLine As Short = 0
      For indx = 0 To numberWaveOutDevices - 1
        Dim deviceName As String
        deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
        deltaLine = 0
        If InStr(1, deviceName, "Delta", vbTextCompare) > 0 Then
          If deviceName Like "Line * (M-Audio*" Then
            ' "Line n/m (M-Audio" names give a line from 1 to 8 that maps by (n \ 2) + 1; other
            ' "Delta" names without "Multi" or "S/PDIF" take players in order.
            deltaLine = CType(Val(ParseLine(deviceName, 5, "/", 0, True, True)), Short)
            If deltaLine > 0 And deltaLine < 9 Then
              deltaCount += 1S
              deltaLine = CType(deltaLine \ 2 + 1, Short)
              If deltaLine > 0 And deltaLine <= NumberPlayers Then
                _Players(deltaLine).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
              End If
            End If
          Else
            If (InStr(1, deviceName, "Multi", vbTextCompare) = 0 And InStr(1, deviceName, "S/PDIF", vbTextCompare) = 0) Then
              deltaCount += 1S
              If deltaCount <= NumberPlayers Then _Players(deltaCount).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
            End If
          End If
        End If
      Next indx

      Dim lineConnect As Short
      Dim cardType As String
      ' The LT variant records from the "3/4" input; the others record from "1/2".
      If knownSoundDevice = KnownSoundDevicesEnum.Delta1010Lt Then
        cardType = "3/4"
      Else
        cardType = "1/2"
      End If
      For lineConnect = 0 To MultimediaApi.waveInGetNumDevs() - 1
        Dim deviceName As String
        deviceName = MultimediaApi.GetWaveInDeviceName(lineConnect)
        ' Record Input.
        If InStr(1, deviceName, "Delta", vbTextCompare) > 0 Then
          If InStr(1, deviceName, cardType, vbTextCompare) > 0 Then
            Dim indx2 As Integer
            indx2 = lineConnect
            ' MEDev.
            _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(indx2)
            _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
            Exit For
          End If
        End If
      Next
    End If

    Return knownSoundDevice
  End Function

  ''' <summary>
  ''' Maps "- ASI" outputs to players by the two characters after the first "/", capped at 8 players
  ''' when counting.
  ''' </summary>
  Private Function ASUseASI(ByRef setNumberPlayers As Boolean) As KnownSoundDevicesEnum
    Dim knownSoundDevice As KnownSoundDevicesEnum
    knownSoundDevice = KnownSoundDevicesEnum.Unknown
    Dim numberWaveOutDevices As Integer
    numberWaveOutDevices = Smx6.SmxDeviceEnumerator.RenderDevices.Count
    Dim indx As Short
    Dim foundPlayers As Boolean
    If setNumberPlayers Then
      Dim wdmDeviceCount As Integer
      wdmDeviceCount = GetMatchingWaveOutDeviceCount("- ASI", "WDM")
      ' Any WDM-named ASI output sets the flag, and only those are counted; otherwise every "-
      ' ASI" output is counted.
      If wdmDeviceCount Then
        foundPlayers = True
      Else
        foundPlayers = False
        wdmDeviceCount = GetMatchingWaveOutDeviceCount("- ASI")
      End If
      If wdmDeviceCount > 8 Then
        wdmDeviceCount = 8
      End If
      NumberPlayers = ToRange(wdmDeviceCount, 0, _MaxPlayers)
    End If
    For indx = 0 To numberWaveOutDevices - 1
      Dim deviceName As String
      deviceName = SmoothStreamMethods.GetAudioPlayerDeviceNameByIndex(indx, 0, False)
      Dim deviceNumber As Short = 0
      Dim slashPosition As Short
      If InStr(1, deviceName, "- ASI", vbTextCompare) > 0 Then
        If InStr(1, deviceName, "WDM", vbTextCompare) > 0 Then
          slashPosition = CType(InStr(deviceName, "/"), Short)
          deviceNumber = CType(Val(Mid(deviceName, slashPosition + 1, 2)), Short)
        ElseIf foundPlayers = False And InStr(1, deviceName, "wave", vbTextCompare) > 0 Then
          slashPosition = CType(InStr(deviceName, "/"), Short)
          deviceNumber = CType(Val(Mid(deviceName, slashPosition + 1, 2)), Short)
        End If
        If deviceNumber > 0 And deviceNumber <= NumberPlayers Then
          ' Only display good devices.
          _Players(deviceNumber).SetDevice(MediaDeviceTypeEnum.smtNone, 1000 + indx * 100)
        End If
      End If
    Next
    Dim firstLine As Integer
    ' Recording uses the capture device whose name contains " - ASI" and "Wave", or index 0 when
    ' none matches.
    firstLine = FindMatchingWaveInDevice(" - ASI", "Wave", False)
    _MediaDevices.RecordAudioUid = SmoothStreamMethods.GetSMXCaptureDeviceUidFromId(firstLine)
    _MediaDevices.SegEditRecordAudioUid = _MediaDevices.RecordAudioUid
    knownSoundDevice = KnownSoundDevicesEnum.Asi
    Return knownSoundDevice
  End Function

End Class
