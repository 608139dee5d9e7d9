' Loads, validates and saves the settings one profile shares: the data folder, the SQL Server
' connection, media id ranges and a media-editing flag. LoadProfile finds the profile's local
' files directory and, if the XML file is missing, copies the previous version's file. It parses
' either the camelCase or the PascalCase layout into FileLocations and MediaEditing, then calls
' ValidateSettings; with no file at all it can import older registry values through
' LoadLegacyProfile instead. ValidateSettings checks the data folder and the server, then
' FileLocationsClass.ValidateDirectories creates the folder tree derived from Data. SaveProfile
' rewrites only the fileLocations and mediaEditing elements and keeps other content of a readable
' file. The two SQL commands share the IsTestingSqlServerConnection flag, which disables both
' while a test runs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadMediaEngineCore6

Public Class SharedSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the event with this instance as sender. Setters pass the property name as a string
    ''' literal, so renaming a property means updating its literal too.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Shared ReadOnly SharedHkcuRegistryKeyBase As String = "SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6"

    ''' <summary>
    ''' These values are read through from ___BRDebug and are not stored in this class;
    ''' FillMetricsStatistics reports the mode and the write mode.
    ''' </summary>
    Public Shared ReadOnly Property DebugMode As DebugMode
        Get
            Return ___BRDebug.DebugMode
        End Get
    End Property

    Public Shared ReadOnly Property DebugEnabled As Boolean
        Get
            Return ___BRDebug.DebugEnabled
        End Get
    End Property

    Public Shared ReadOnly Property DebugAsynchronousWriteMode As Boolean
        Get
            Return ___BRDebug.AsynchronousWriteMode
        End Get
    End Property

    Private _MyriadLocalFileDirectory As String = ""
    ''' <summary>
    ''' Set by LoadProfile only after a settings file has been read. Unlike ProfileName, its setter
    ''' raises no change notification.
    ''' </summary>
    Public Property MyriadLocalFileDirectory As String
        Get
            Return _MyriadLocalFileDirectory
        End Get
        Set
            _MyriadLocalFileDirectory = Value
        End Set
    End Property

    Private _ProfileName As String = ""
    ''' <summary>
    ''' LoadProfile sets this at its start, so it holds the requested name even when the load later
    ''' fails. FillMetricsStatistics compares the backing field with the default name.
    ''' </summary>
    Public Property ProfileName As String
        Get
            Return _ProfileName
        End Get
        Set
            _ProfileName = Value
            NotifyPropertyChanged("ProfileName")
        End Set
    End Property

    Private _LocationId As Integer

    ''' <summary>
    ''' Notifies only on a real change, so assigning the same id twice raises a single event.
    ''' </summary>
    Public Property LocationId As Integer
        Get
            Return _LocationId
        End Get
        Set(value As Integer)
            If ((Not (_LocationId.Equals(value)))) Then
                _LocationId = value
                Me.NotifyPropertyChanged("LocationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Full path of the XML file, fixed by LoadProfile as the local files directory plus
    ''' SharedSettings.xml. It stays empty until then, and while it is empty SaveProfile refuses to
    ''' write.
    ''' </summary>
    Private _SettingsFileName As String = ""


    Public Function GetSettingsFilename() As String
        Return _SettingsFileName
    End Function

    ''' <summary>
    ''' Overload that never waits for SQL Server, so a single failed connection test ends
    ''' validation.
    ''' </summary>
    Public Function LoadProfile(profileName As String, allowLegacyImport As Boolean, reportingLevel As LoadProfileReportingLevelFlags) As LoadSettingsResultEnum
        Return LoadProfile(profileName, allowLegacyImport, reportingLevel, False)
    End Function

    ''' <summary>
    ''' The result comes from ValidateSettings when a file was read. After a registry import it is
    ''' LegacyImported or a validation error. It is NoSettingsFound when the file can't be read or
    ''' no source exists, and LocationError when the local directory can't be created.
    ''' </summary>
    Public Function LoadProfile(ByVal profileName As String, allowLegacyImport As Boolean, reportingLevel As LoadProfileReportingLevelFlags, waitForSqlServer As Boolean) As LoadSettingsResultEnum
        Dim debugLocalString As String = "ProfileName:" + profileName
        EnterMethod(debugLocalString)

        ' Only the value 0 counts as silent; BasicErrors and above let ReportError and the prompts
        ' in ValidateSettings show messages.
        Dim silentMode As Boolean = (reportingLevel = LoadProfileReportingLevelFlags.SilentMode)

        ' A null or empty name falls back to Profile1, the same name FillMetricsStatistics treats
        ' as the default profile.
        If String.IsNullOrEmpty(profileName) OrElse profileName = "" Then profileName = "Profile1"
        Me.ProfileName = profileName


        ' The directory is per profile and per version, and it is created here so the settings
        ' file can be saved into it later. If creation fails, the load ends before anything is
        ' read.
        Dim localFilesDirectory As String = MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MediaEngCoreShared.MyriadVersionEnum.V6)
        Try
            If Not Directory.Exists(localFilesDirectory) Then
                debugLocalString = "Creating " + localFilesDirectory
                Append(debugLocalString)
                Directory.CreateDirectory(localFilesDirectory)
            End If
        Catch ex As Exception
            ReportError(String.Format(My.Resources.GeneralResources.CreatingTheFileLocationValueErrorText, localFilesDirectory), ex, silentMode)
            ExitMethod()
            Return LoadSettingsResultEnum.LocationError
        End Try
        ' From here on SaveProfile writes to this path, even when the rest of the load fails.
        _SettingsFileName = localFilesDirectory + "\SharedSettings.xml"
        ' On the first run for this version, the previous version's file for the same profile is
        ' copied across so its settings carry over. A failed copy is ignored, and the method then
        ' falls through to the registry import further down.
        If Not File.Exists(_SettingsFileName) Then
            Dim myr5SettingsFile = Path.Combine(MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MediaEngCoreShared.MyriadVersionEnum.V5), "SharedSettings.xml")
            If CheckFileExists(myr5SettingsFile) Then
                Try
                    File.Copy(myr5SettingsFile, _SettingsFileName)
                Catch ex2 As Exception

                End Try
            End If
        End If
        If (File.Exists(_SettingsFileName)) Then
            Dim settingsDoc As XDocument
            Try
                ' The file is opened for reading while other handles may keep it open for reading,
                ' writing or deletion, so a concurrent writer does not make the load fail.
                Using fileStream As FileStream = File.Open(_SettingsFileName, FileMode.Open, IO.FileAccess.Read, FileShare.Read Or FileShare.Write Or FileShare.Delete)
                    settingsDoc = XDocument.Load(fileStream)
                End Using
            Catch ex As Exception
                ' An unreadable or malformed file returns NoSettingsFound at once; the registry
                ' import below is not attempted in this case.
                ReportError(String.Format(My.Resources.DatabaseResources.ReadingSettingsFrom0Text, _SettingsFileName), ex, silentMode)
                ExitMethod()
                Return LoadSettingsResultEnum.NoSettingsFound
            End Try
            If (settingsDoc IsNot Nothing) Then

                Me.ProfileName = profileName
                MyriadLocalFileDirectory = localFilesDirectory
                '*****************************************************************
                'file locations stuff
                Dim element As XElement = settingsDoc.Root.Descendants(XName.Get("fileLocations")).FirstOrDefault
                ' Holds the old single media base for the migration step after parsing; it stays
                ' empty when the element is absent.
                Dim MediaLocation As String = ""

                ' Current layout, using the camelCase element names that SaveProfile writes.
                If (element IsNot Nothing) Then
                    With FileLocations
                        .ProfileName = profileName
                        .Data = ReadSettingFromXml(element, "data", "")
                        .LocalCache = ReadSettingFromXml(element, "localCache", "")
                        .IsLocalCacheEnabled = ReadSettingFromXml(Of Boolean)(element, "isLocalCacheEnabled", False)
                        .UseCustomDirectoryName = ReadSettingFromXml(Of Boolean)(element, "useCustomDirectoryName", False)
                        .CustomDirectoryName = ReadSettingFromXml(element, "customDirectoryName", "DirectorySQL")
                        ' The whole sqlConnectionSettings child is handed to the connection
                        ' settings object, which reads its own fields from it.
                        Dim sqlElement = element.Elements(XName.Get("sqlConnectionSettings")).FirstOrDefault
                        .SqlConnectionSettings.SetXml(sqlElement)
                        MediaLocation = ReadSettingFromXml(element, "mediaBase", "")


                        With .AdditionalMediaLocations
                            ' Cleared first so that ranges from an earlier load of this same
                            ' instance don't pile up.
                            .Clear()
                            ' Descendants finds each entry inside the additionalMediaLocations
                            ' wrapper that SaveProfile writes. File order is kept, and
                            ' GetMediaItemBaseLocation depends on that order when it picks the
                            ' first matching range.
                            Dim dataArray() As XElement = element.Descendants(XName.Get("additionalMediaLocation")).ToArray
                            If dataArray.Count <> 0 Then
                                For Each theBox As XElement In dataArray
                                    Dim newBox As New FileLocationsClass.AdditionalMediaLocation()
                                    ' Missing values default to 0 and an empty path; a 0 to 0
                                    ' range matches only media id 0.
                                    newBox.StartMediaId = ReadSettingFromXml(Of Integer)(theBox, "startMediaId", 0)
                                    newBox.EndMediaId = ReadSettingFromXml(Of Integer)(theBox, "endMediaId", 0)
                                    newBox.Path = ReadSettingFromXml(theBox, "path", "")
                                    .Add(newBox)
                                Next
                            End If
                        End With
                    End With
                Else
                    ' Older PascalCase layout, where the connection string is a flat value that is
                    ' validated after assignment. Only Data, the connection string, the media base
                    ' and the ranges are read here; the cache, the custom directory settings and
                    ' the profile name of FileLocations keep their current values.
                    element = settingsDoc.Root.Descendants(XName.Get("FileLocations")).FirstOrDefault
                    If (element IsNot Nothing) Then
                        With FileLocations
                            .Data = ReadSettingFromXml(element, "Data", "")
                            .SqlConnectionSettings.ConnectionString = ReadSettingFromXml(element, "SqlServerConnect", "")
                            .SqlConnectionSettings.ValidateConnectionString()
                            MediaLocation = ReadSettingFromXml(element, "MediaBase", "")
                            With .AdditionalMediaLocations
                                .Clear()
                                Dim dataArray() As XElement = element.Descendants(XName.Get("AdditionalMediaLocationStructure")).ToArray
                                If dataArray.Count <> 0 Then
                                    For Each theBox As XElement In dataArray
                                        Dim newBox As New FileLocationsClass.AdditionalMediaLocation()
                                        newBox.StartMediaId = ReadSettingFromXml(Of Integer)(theBox, "StartMediaId", 0)
                                        newBox.EndMediaId = ReadSettingFromXml(Of Integer)(theBox, "EndMediaId", 0)
                                        newBox.Path = ReadSettingFromXml(theBox, "Path", "")
                                        .Add(newBox)
                                    Next
                                End If
                            End With
                        End With
                    End If
                End If
                ' Read by path from the document root, before the save below writes it. A missing
                ' element gives False, so the editor integration below is skipped.
                Me.MediaEditing.EnableHindenburgFeatures = ReadSettingFromXml(Of Boolean)(settingsDoc, "./mediaEditing/enableHindenburgFeatures", False)
                With FileLocations
                    ' Migrates the old single media base when it is set and differs from the Media
                    ' folder derived from Data. It becomes a range covering ids up to the first
                    ' existing range. Example: with ranges starting at 1001, a new first range 1
                    ' to 1000 is added on the old base. With no ranges at all, it covers 1 to
                    ' 99999999.
                    If Not String.IsNullOrEmpty(MediaLocation) And Not MediaLocation.Equals(.Media, StringComparison.InvariantCultureIgnoreCase) Then
                        If (.AdditionalMediaLocations.Count = 0) Then
                            Dim mediaBase As New FileLocationsClass.AdditionalMediaLocation(1, 99999999, MediaLocation)
                            .AdditionalMediaLocations.Add(mediaBase)
                        ' When the first range already starts at 1, nothing is inserted, but the
                        ' save below still runs.
                        ElseIf .AdditionalMediaLocations.First.StartMediaId > 1 Then
                            Dim mediaBase As New FileLocationsClass.AdditionalMediaLocation(1, .AdditionalMediaLocations.First.StartMediaId - 1, MediaLocation)
                            .AdditionalMediaLocations.Insert(0, mediaBase)
                        End If
                        ' SaveProfile never writes mediaBase, so after this save the old value is
                        ' gone from the file and the migration happens at most once per file.
                        Me.SaveProfile()
                    End If
                End With

                With Me.MediaEditing
                    ' Points the external editor at this profile's media by writing two values
                    ' under its HKEY_CURRENT_USER key: the Media folder as its library and
                    ' Media\Sessions as its edits folder.
                    If .EnableHindenburgFeatures Then
                        ' Comparing with an empty string using > is a non-empty test, because VB
                        ' treats Nothing as an empty string here. Media is empty when Data is
                        ' empty or not rooted, and then the registry is left alone.
                        If (FileLocations.Media > "") Then
                            BRRegistry.WriteString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "Software\Hindenburg Systems\Hindenburg", "MediaLibrary", FileLocations.Media, "")
                            Dim s = IO.Path.Combine(FileLocations.Media, "Sessions")
                            ' A failure to create Sessions is ignored, and the registry still
                            ' receives the path.
                            Try
                                CreateDirectory(s, silentMode)
                            Catch ex As Exception

                            End Try
                            BRRegistry.WriteString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "Software\Hindenburg Systems\Hindenburg", "MediaEditsFolder", s, "")
                        End If
                    End If
                End With

                '*****************************************************************
                'Validate everything
                Dim settingsResult = ValidateSettings(reportingLevel, waitForSqlServer)
                debugLocalString = "result:" + CStr(settingsResult.ToString)
                ExitMethod(debugLocalString)
                ' The validation result is returned unchanged, so a readable file with bad
                ' settings gives LocationError rather than NoSettingsFound.
                Return settingsResult
            End If
        End If


        ' This point is reached only when no settings file exists even after the copy attempt.
        ' Callers that pass false get NoSettingsFound and can fall back to defaults.
        If Not allowLegacyImport Then
            debugLocalString = "legacy import not allowed"
            ExitMethod(debugLocalString)
            Return LoadSettingsResultEnum.NoSettingsFound
        End If

        ' LoadLegacyProfile replaces FileLocations from registry values and returns true only when
        ' the older profile key exists.
        If LoadLegacyProfile(profileName) Then
            Dim settingsResult = ValidateSettings(reportingLevel, waitForSqlServer)
            ' Only a fully valid import is reported as LegacyImported and written out. A failing
            ' import returns the validation error and leaves no file behind, so the next load
            ' attempts the import again.
            If (settingsResult = LoadSettingsResultEnum.Success) Then
                settingsResult = LoadSettingsResultEnum.LegacyImported
                SaveProfile()
            End If
            debugLocalString = "result:" + settingsResult.ToString
            ExitMethod(debugLocalString)
            Return settingsResult
        Else
            debugLocalString = "not even legacy to import from "
            ExitMethod(debugLocalString)
            Return LoadSettingsResultEnum.NoSettingsFound
        End If
    End Function

    ''' <summary>
    ''' Returns false when LoadProfile has not yet fixed a file name, or when writing the file
    ''' fails.
    ''' </summary>
    Public Function SaveProfile() As Boolean
        EnterMethod()


        If _SettingsFileName = "" Then Return False

        Dim settingsDoc As XDocument = Nothing
        ' The existing file is reloaded so that root children other than the two rewritten
        ' elements survive. If it can't be read, a new document is started and that other content
        ' is lost.
        If (File.Exists(_SettingsFileName)) Then
            Try
                Using fileStream As FileStream = File.Open(_SettingsFileName, FileMode.Open, IO.FileAccess.Read, FileShare.Read Or FileShare.Write Or FileShare.Delete)
                    settingsDoc = XDocument.Load(fileStream)
                End Using
            Catch ex As Exception

            End Try
        End If
        If (settingsDoc Is Nothing) Then
            ' New files get a sharedSettings root; LoadProfile does not check the root's name and
            ' only searches its descendants.
            settingsDoc = New XDocument
            settingsDoc.Add(<sharedSettings></sharedSettings>)
        End If

        Dim theSettingsElement = settingsDoc.Root


        With Me.FileLocations

            Dim fileLocationsElement = GetOrCreateElement(theSettingsElement, "fileLocations")
            ' The element is fetched or added, then RemoveAll drops every old child and attribute,
            ' including the old mediaBase. Afterwards it holds only the current property values.
            fileLocationsElement.RemoveAll()
            fileLocationsElement.Add(.Data.ToXElement(XName.Get("data")))
            fileLocationsElement.Add(.LocalCache.ToXElement(XName.Get("localCache")))
            fileLocationsElement.Add(.IsLocalCacheEnabled.ToXElement(XName.Get("isLocalCacheEnabled")))
            fileLocationsElement.Add(.UseCustomDirectoryName.ToXElement(XName.Get("useCustomDirectoryName")))
            fileLocationsElement.Add(.CustomDirectoryName.ToXElement(XName.Get("customDirectoryName")))
            ' The connection settings object supplies its own element, which LoadProfile later
            ' reads back through SetXml.
            fileLocationsElement.Add(.SqlConnectionSettings.GetXml)

            Dim additionalMediaLocations As New XElement(XName.Get("additionalMediaLocations"))

            With additionalMediaLocations
                ' Writes one additionalMediaLocation element per range, in collection order, each
                ' with startMediaId, endMediaId and path children. These are the names LoadProfile
                ' reads back.
                .Add(Me.FileLocations.AdditionalMediaLocations.Select(Function(l) New XElement(XName.Get("additionalMediaLocation"), l.StartMediaId.ToXElement(XName.Get("startMediaId")), l.EndMediaId.ToXElement(XName.Get("endMediaId")), l.Path.ToXElement(XName.Get("path")))))
            End With
            fileLocationsElement.Add(additionalMediaLocations)


        End With

        With Me.MediaEditing

            ' This element holds only the media-editing flag, which LoadProfile reads back by
            ' path.
            Dim mediaEditingElement = GetOrCreateElement(theSettingsElement, "mediaEditing")
            mediaEditingElement.RemoveAll()
            mediaEditingElement.Add(.EnableHindenburgFeatures.ToXElement(XName.Get("enableHindenburgFeatures")))
        End With


        Try
            ' Saving the root rewrites the whole file at the fixed path.
            theSettingsElement.Save(_SettingsFileName)
            Return True
        Catch ex As Exception
            ' Reported with silent set to false, whatever reporting level was used for the load.
            ReportError(String.Format(My.Resources.DatabaseResources.SavingSharedSettingsTo0Text, _SettingsFileName), ex, False)
            Dim debugLocalString As String = "Failed"
            ExitMethod(debugLocalString)
            Return False
        End Try


    End Function

    Private _FileLocations As New FileLocationsClass
    ''' <summary>
    ''' Replacing the whole object, as LoadLegacyProfile does, notifies bindings of FileLocations.
    ''' Changes inside the object are notified by FileLocationsClass itself.
    ''' </summary>
    Public Property FileLocations() As FileLocationsClass
        Get
            Return _FileLocations
        End Get
        Set
            _FileLocations = Value
            NotifyPropertyChanged("FileLocations")
        End Set
    End Property

    Public Function GetLegacyMyriadDataLocation(legacyProfileName As String) As Tuple(Of String, String)
        'returns the myriad settings Data location, and ADG location
        'does not change anything in the settings store

        Dim myriadFileLocationKey As String = "SOFTWARE\PrinoVik\Myriad v3\Profiles\" + legacyProfileName + "\FileLocations"
        ' CInt of True is -1 and of False is 0, so only an existing key gets past this test; a
        ' missing key returns Nothing.
        If CInt(BRRegistry.KeyExists(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, myriadFileLocationKey)) >= 0 Then Return Nothing
        Dim myriadDataLocation = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, myriadFileLocationKey, "Data", "")


        Dim ADGFileLocationKey As String = "SOFTWARE\PrinoVik\Audiowall\Profiles\" + legacyProfileName
        ' The second key is read without checking that it exists, so a missing value comes back as
        ' the empty default.
        Dim ADGDataLocation = GaldeLio.Common6.BRRegistry.ReadString(GaldeLio.Common6.BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, ADGFileLocationKey, "AudioLocation1", "")


        Return New Tuple(Of String, String)(myriadDataLocation, ADGDataLocation)
    End Function

    ''' <summary>
    ''' Builds a fresh FileLocationsClass from registry values and swaps it in only at the end. An
    ''' early false return therefore leaves the current FileLocations untouched.
    ''' </summary>
    Public Function LoadLegacyProfile(legacyProfileName As String) As Boolean
        If legacyProfileName = "" Then Return False
        Dim FileLocations As New FileLocationsClass
        With FileLocations
            .ProfileName = legacyProfileName
            Dim myriadFileLocationKey As String = "SOFTWARE\PrinoVik\Myriad v3\Profiles\" + legacyProfileName + "\FileLocations"
            ' Same -1/0 test as in GetLegacyMyriadDataLocation. Because the key is known to exist
            ' at this point, that call cannot return Nothing.
            If CInt(BRRegistry.KeyExists(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, myriadFileLocationKey)) >= 0 Then Return False

            .Data = GetLegacyMyriadDataLocation(legacyProfileName).Item1


            'legacy got the SQL server stuff elsewhere

            Dim SQLServerString As String
            ' The connection string sits in a subkey of the file locations key. An empty value
            ' leaves the new object's connection settings as constructed.
            SQLServerString = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, myriadFileLocationKey + "\SQLConnection", "AdvancedSettingsString", "")

            If (SQLServerString > "") Then
                ' The string is sanitised before it is stored, and then validated.
                .SqlConnectionSettings.ConnectionString = DatabaseMethods.SanitiseConnectionString(SQLServerString)
                .SqlConnectionSettings.ValidateConnectionString()
            End If

            Dim ADGFileLocationKey As String = "SOFTWARE\PrinoVik\Audiowall\Profiles\" + legacyProfileName
            With FileLocations.AdditionalMediaLocations
                .Clear()


                ' Eleven numbered audio locations map onto blocks of 1000 media ids: slot i covers
                ' (i-1)*1000+1 to i*1000, so slot 3 covers 2001 to 3000. Slot 11 starts at 10001
                ' and is stretched to 99999999 so that every higher id has a place.
                For i As Integer = 1 To 11 Step 1
                    Dim dataPath As String
                    dataPath = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, ADGFileLocationKey, "AudioLocation" + ToInvariantString(i), "")
                    ' Empty slots are skipped. Slots equal to this profile's Media folder are also
                    ' skipped, because ids outside every range already fall back to Media. The
                    ' comparison with Media is case-sensitive.
                    If (dataPath > "") And Not FileLocations.Media.Equals(dataPath) Then
                        Dim start As Integer
                        Dim [end] As Integer
                        start = (i - 1) * 1000 + 1
                        [end] = (i) * 1000

                        If i >= 11 Then [end] = 99999999


                        Dim addLocation As Boolean = True
                        If FileLocations.AdditionalMediaLocations.Count > 0 Then
                            ' Adjacent slots with the same path are merged. If slots 1 and 2 both
                            ' hold E:\Audio, one range 1 to 2000 is kept instead of two entries.
                            ' An empty slot in between breaks adjacency, so the next slot starts a
                            ' new range even when its path is the same.
                            If FileLocations.AdditionalMediaLocations.Last.EndMediaId = start - 1 Then
                                If (FileLocations.AdditionalMediaLocations.Last.Path.Equals(dataPath, StringComparison.InvariantCultureIgnoreCase)) Then
                                    addLocation = False
                                    FileLocations.AdditionalMediaLocations.Last.EndMediaId = [end]
                                End If
                            End If
                        End If
                        If addLocation Then
                            Dim mediaLocation As New FileLocationsClass.AdditionalMediaLocation(start, [end], dataPath)
                            FileLocations.AdditionalMediaLocations.Add(mediaLocation)
                        End If
                    End If
                Next


            End With

        End With

        ' Assigning through the property raises the FileLocations change notification for
        ' bindings.
        Me.FileLocations = FileLocations

        ' True means only that the older key existed; whether the imported values are usable is
        ' checked next by LoadProfile.
        Return True
    End Function

    Private _MediaEditing As New SharedMediaEditingSettings
    ''' <summary>
    ''' Read-only, so the instance is created once; LoadProfile and SaveProfile work on its flag in
    ''' place.
    ''' </summary>
    Public ReadOnly Property MediaEditing As SharedMediaEditingSettings
        Get
            Return _MediaEditing
        End Get
    End Property

    ''' <summary>
    ''' Several names share one value, so comparisons treat, for example, Loaded and Success as the
    ''' same result. ToString on a shared value may give any of the names that carry it. Both
    ''' success values are negative: Success is -1 and LegacyImported is -2.
    ''' </summary>
    Public Enum LoadSettingsResultEnum
        LegacyImported = -2
        Success = -1
        NoSettingsFound = 0
        LocationError = 1
        ' Names the programs use: a full load, defaults in place of a missing file, and a user
        ' who cancelled the settings.
        Loaded = Success
        LoadedDefaults = NoSettingsFound
        NotFound = NoSettingsFound
        Cancel = 2
        ' Names the Configuration program uses: settings that didn't validate, and none to load.
        ProblemsWithSettingsFile = LocationError
        CannotReadSettings = LocationError
        CannotLoadSettings = NoSettingsFound
        ' Names the Schedule program uses: a profile never saved, a full load from either place,
        ' a load that failed, and a user who cancelled.
        NeverSaved = NoSettingsFound
        LoadedFromCustomLocation = Success
        LoadedFromExistingLocation = Success
        Failed = LocationError
        Cancelled = Cancel
    End Enum

    ''' <summary>
    ''' Used both as a level and as bits, because ValidateSettings tests the ReportMissingLocations
    ''' bit. AllErrors (65535) has that bit set, while BasicErrors (1) does not.
    ''' </summary>
    Public Enum LoadProfileReportingLevelFlags
        SilentMode = 0
        BasicErrors = 1
        ReportMissingLocations = 2
        AllErrors = 65535
        None = SilentMode
        All = AllErrors
        ' Basic errors only, without the missing locations (the Configuration program's first load).
        Warnings = BasicErrors
        ' The Schedule program's settings window: the errors, without the missing locations.
        Errors = BasicErrors
    End Enum

    ''' <summary>
    ''' Runs its checks in this order: Data is set, the connection settings are valid, the server is
    ''' reachable, the server version, the Data folder exists or is created, the custom directory
    ''' name, the marker file, then the folder tree. The first failing check returns its error, and
    ''' Success needs every check to pass. As side effects it trims Data and may reset
    ''' CustomDirectoryName.
    ''' </summary>
    Public Function ValidateSettings(reportingLevel As LoadProfileReportingLevelFlags, waitForSqlServer As Boolean) As LoadSettingsResultEnum
        EnterMethod()

        Dim debugLocalString As String = "Validating Data Locations"
        Append(debugLocalString)

        Dim silentMode As Boolean = (reportingLevel = LoadProfileReportingLevelFlags.SilentMode)

        Try


            With FileLocations
                ' Example: AllErrors And ReportMissingLocations gives 2, so the message boxes
                ' show. BasicErrors And ReportMissingLocations gives 0, so only ReportError runs.
                Dim reportMissingLocations = (reportingLevel And LoadProfileReportingLevelFlags.ReportMissingLocations) <> 0
                debugLocalString = "Data Location:" + CStr(.Data)
                Append(debugLocalString)
                If (.Data = "") Then

                    If (reportMissingLocations) Then
                        MessageBox.Show(My.Resources.DatabaseResources.YouNeedToSelectLocationToStoreMyriadDataFilesText, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
                    End If

                    ReportError("checking the settings, and the Data FileLocation is not set", Nothing, True)
                    ExitMethod()
                    Return LoadSettingsResultEnum.LocationError
                End If

                ' Strips one trailing backslash, so D:\Shared\ becomes D:\Shared. The length check
                ' leaves a lone backslash alone, and the setter then notifies the derived folder
                ' properties.
                If (.Data.Length > 1) Then
                    If (.Data.EndsWith("\")) Then
                        .Data = .Data.Remove(.Data.Length - 1)
                    End If
                End If

                debugLocalString = "Checking SQLServerConnect:" + CStr(.SqlConnectionSettings.Description)
                Append(debugLocalString)
                If (.SqlConnectionSettings.CheckSettingsValid(silentMode) = False) Then
                    If (reportMissingLocations) Then
                        MessageBox.Show(My.Resources.DatabaseResources.YouNeedToConfigureSqlServerConnectionText, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
                    End If
                    ReportError("checking the settings, and the SQL Server Connection is not set", Nothing, True)
                    ExitMethod()
                    Return LoadSettingsResultEnum.LocationError
                End If

                ' Without waiting, one failed test ends validation. With waiting, the test repeats
                ' every two seconds until it passes, blocking the calling thread for as long as
                ' the server stays unreachable.
                Do
                    If (.SqlConnectionSettings.TestServerConnection(10, silentMode)) Then Exit Do
                    If waitForSqlServer Then
                        System.Threading.Thread.Sleep(2000)
                    Else
                        If reportMissingLocations Then
                            MessageBox.Show(String.Format(My.Resources.DatabaseResources.MyriadCouldNotConnectToSQLServerValueText, .SqlConnectionSettings.Description), GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
                        End If
                        ReportError("checking the settings, and the SQL Server Connection is not set", Nothing, True)
                        ExitMethod()
                        Return LoadSettingsResultEnum.LocationError
                    End If
                Loop While waitForSqlServer

                ' Any exception while connecting or reading the version is caught and validation
                ' carries on to the folder checks. Only a readable version below 13 blocks the
                ' load.
                Try
                    Using dbConn As SqlClient.SqlConnection = .SqlConnectionSettings.GetServerConnection(False, silentMode)
                        ' A Nothing connection ends validation with LocationError.
                        If dbConn Is Nothing Then
                            ReportError("checking the settings, failed to get connection to SQL Server Connection", Nothing, True)
                            ExitMethod()
                            Return LoadSettingsResultEnum.LocationError
                        End If

                        ' SERVERPROPERTY('ProductVersion') returns a dotted string. For example,
                        ' 12.0.2000.8 parses to major 12 and is rejected, while any major of 13 or
                        ' higher passes.
                        Using cmd As New SqlClient.SqlCommand("SELECT SERVERPROPERTY('ProductVersion')", dbConn)
                            Dim ver = cmd.ExecuteScalar()
                            If (ver > "") Then
                                Dim verObj = New Version(CStr(ver))
                                If verObj IsNot Nothing Then
                                    If (verObj.Major < 13) Then
                                        If (reportMissingLocations) Then
                                            MessageBox.Show(String.Format(My.Resources.DatabaseResources.MyriadRequiresSqlServer2016OrHigherV130XXYouAreCurrentlyUsingAnOlderVersionReportedAsV0Text, ver) + vbCrLf + vbCrLf + My.Resources.DatabaseResources.PleaseContactTechnicalSupportForAdviceOnUpgradingToNewerVersionMicrosoftSqlServerText, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
                                        End If
                                        ReportError("sql version too old - " & ver, Nothing, True)
                                        ExitMethod()
                                        Return LoadSettingsResultEnum.LocationError
                                    End If
                                End If
                            End If
                        End Using
                    End Using
                Catch ex As Exception

                End Try


                ' In silent mode a missing Data folder fails without asking the user.
                If Not Directory.Exists(.Data) Then

                    If (silentMode) Then
                        debugLocalString = "Data location does not exist"
                        ExitMethod(debugLocalString)
                        Return LoadSettingsResultEnum.LocationError
                    End If
                    ' The prompt runs through the application dispatcher so ValidateSettings can
                    ' be called off the UI thread. A new topmost window is passed as owner to keep
                    ' the box above other windows, and Yes is the default answer.
                    Dim createNow = Application.Current.Dispatcher.Invoke(Function()
                                                                              If (MessageBox.Show(New Windows.Window() With {.Topmost = True}, String.Format(My.Resources.DatabaseResources.Folder0DoesNotExistWouldYouLikeItToBeCreatedQuestionText, .Data), My.Resources.DatabaseResources.CheckingSettingsText, Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.Question, Windows.MessageBoxResult.Yes) = Windows.MessageBoxResult.No) Then
                                                                                  ExitMethod("User declined creating folder")
                                                                                  Return False
                                                                              End If
                                                                              Return True


                                                                          End Function)
                    ' Declining returns LocationError without creating anything.
                    If Not createNow Then
                        Return LoadSettingsResultEnum.LocationError
                    End If
                    Try
                        Directory.CreateDirectory(.Data)
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.CreatingFolder0Text, .Data), ex, silentMode, False)
                        Return LoadSettingsResultEnum.LocationError
                    End Try
                End If

                ' When the custom name is enabled, a blank name is an error. When it is disabled,
                ' a blank name is reset to DirectorySQL, the same default that LoadProfile and the
                ' field initialiser use.
                If (.UseCustomDirectoryName) Then
                    If String.IsNullOrWhiteSpace(.CustomDirectoryName) Then
                        If (reportMissingLocations) Then
                            MessageBox.Show(My.Resources.DatabaseResources.YouNeedToEnterNameForCustomUserSecurityDatabaseText, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
                        End If
                        ReportError("checking the settings, and custom User Security Database is not set", Nothing, True)
                        ExitMethod()
                        Return LoadSettingsResultEnum.LocationError
                    End If
                Else
                    If String.IsNullOrWhiteSpace(.CustomDirectoryName) Then
                        .CustomDirectoryName = "DirectorySQL"
                    End If
                End If

                ' A marker text file inside Data blocks this data location. When its text is not
                ' empty it is shown as the message; otherwise a formatted resource message is
                ' used. A read error only skips the message, and the load still fails.
                Dim preventMyriaV5File As String = .Data + "\PreventMyriadV5.txt"

                If File.Exists(preventMyriaV5File) Then
                    If (reportMissingLocations) Then
                        Try
                            Dim txt As String = File.ReadAllText(preventMyriaV5File)
                            If (txt = "") Then
                                txt = String.Format(My.Resources.DatabaseResources.YourSysAdminHasPreventedMyriadV5FromBeingAbleToReadDataIn0Text, .Data)
                            End If
                            MessageBox.Show(txt, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
                        Catch ex As Exception

                        End Try
                    End If
                    ReportError("prevented by PreventMyriadv5.txt file from using " + .Data, Nothing, True)
                    ExitMethod()
                    Return LoadSettingsResultEnum.LocationError
                End If

                debugLocalString = "Checking secondary folders"
                Append(debugLocalString)
                ' ValidateDirectories creates the whole derived folder tree, and any failing
                ' result it returns passes straight through.
                Dim result = .ValidateDirectories(silentMode)
                If result <> LoadSettingsResultEnum.Success Then
                    Return result
                End If
            End With

            debugLocalString = "Success"
            ExitMethod(debugLocalString)
            Return LoadSettingsResultEnum.Success
        Catch ex As Exception
            ' Any unexpected exception ends validation with LocationError.
            ReportError("while trying to validate the shared settings", ex, True, False)
            Return LoadSettingsResultEnum.LocationError
        End Try
    End Function

    ''' <summary>
    ''' Both SQL commands use the testing flag for CanExecute, so neither can run while a test is in
    ''' progress.
    ''' </summary>
    Private _SelectSqlServerConnectionCommand As New DelegateCommand(Of FrameworkElement)(AddressOf SelectSqlServerConnection, AddressOf CanAffectSqlServerConnection)
    Public ReadOnly Property SelectSqlServerConnectionCommand As DelegateCommand(Of FrameworkElement)
        Get
            Return _SelectSqlServerConnectionCommand
        End Get
    End Property

    Private Function CanAffectSqlServerConnection(arg As FrameworkElement) As Boolean
        Return Not IsTestingSqlServerConnection
    End Function

    ''' <summary>
    ''' Opens the connection window on the shared connection settings object, so edits made there
    ''' apply to it in place.
    ''' </summary>
    Private Sub SelectSqlServerConnection(sender As FrameworkElement)
        SqlConnectionSettingsWindow.Show(sender, FileLocations.SqlConnectionSettings)
    End Sub

    Private _TestSqlServerConnectionCommand As New DelegateCommand(AddressOf TestSqlServerConnectionAsync, AddressOf CanTestSqlServerConnection)
    Public ReadOnly Property TestSqlServerConnectionCommand As DelegateCommand
        Get
            Return _TestSqlServerConnectionCommand
        End Get
    End Property

    Private Function CanTestSqlServerConnection() As Boolean
        Return Not IsTestingSqlServerConnection
    End Function

    ''' <summary>
    ''' The command runs this Async Sub. The flag is raised before the await, and the Finally lowers
    ''' it on every path, which re-enables both commands. Only success produces a message here.
    ''' Failures are left to TestServerConnectionAsync, called with silent false, and exceptions are
    ''' caught.
    ''' </summary>
    Private Async Sub TestSqlServerConnectionAsync()
        Try
            IsTestingSqlServerConnection = True
            If Await FileLocations.SqlConnectionSettings.TestServerConnectionAsync(10, False) Then
                MessageBox.Show(My.Resources.DatabaseResources.ConnectionToSqlServerWasTestedSuccessfullyText, GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
            End If

        Catch ex As Exception

        Finally
            IsTestingSqlServerConnection = False
        End Try
    End Sub

    ''' <summary>
    ''' Raised with the new flag value each time IsTestingSqlServerConnection changes.
    ''' </summary>
    Public Event TestingSqlServerConnection(sender As SharedSettings, isTesting As Boolean)

    Private _IsTestingSqlServerConnection As Boolean

    Public Property IsTestingSqlServerConnection As Boolean
        Get

            Return _IsTestingSqlServerConnection
        End Get
        Set(value As Boolean)

            ' On a real change, it first refreshes CanExecute on both commands, then raises the
            ' testing event, then raises the property notification. An unchanged value raises
            ' nothing.
            If ((Not (_IsTestingSqlServerConnection.Equals(value)))) Then
                _IsTestingSqlServerConnection = value
                TestSqlServerConnectionCommand.RaiseCanExecuteChanged()
                SelectSqlServerConnectionCommand.RaiseCanExecuteChanged()
                RaiseEvent TestingSqlServerConnection(Me, value)
                Me.NotifyPropertyChanged("IsTestingSqlServerConnection")
            End If


        End Set
    End Property

    Private _SelectDataLocationCommand As New DelegateCommand(Of Window)(AddressOf SelectDataLocation)
    Public ReadOnly Property SelectDataLocationCommand As DelegateCommand(Of Window)
        Get
            Return _SelectDataLocationCommand
        End Get
    End Property
    ''' <summary>
    ''' An empty result, as when the folder dialog is cancelled, leaves Data unchanged. A new Data
    ''' notifies every derived folder property.
    ''' </summary>
    Private Sub SelectDataLocation(parent As Window)
        Dim result As String = BrowseForFolder.ShowDialog(parent, "Select Data Location", Me.FileLocations.Data)
        If (result > "") Then
            Me.FileLocations.Data = result
        End If
    End Sub

    Private _SelectLocalCacheLocationCommand As New DelegateCommand(Of Window)(AddressOf SelectLocalCacheLocation)
    Public ReadOnly Property SelectLocalCacheLocationCommand As DelegateCommand(Of Window)
        Get
            Return _SelectLocalCacheLocationCommand
        End Get
    End Property
    ''' <summary>
    ''' Same pattern for the local cache; whether the cache is used still depends on
    ''' IsLocalCacheEnabled.
    ''' </summary>
    Private Sub SelectLocalCacheLocation(parent As Window)
        Dim result As String = BrowseForFolder.ShowDialog(parent, "Select Local Cache Location", Me.FileLocations.LocalCache)
        If (result > "") Then
            Me.FileLocations.LocalCache = result
        End If
    End Sub

    Protected ReadOnly _MetricsWatcher As New ObjectWatcher(Me)

    ''' <summary>
    ''' Adds fixed keys with Dictionary.Add, so a dictionary that already holds any of them throws
    ''' ArgumentException. Booleans and counts are converted to strings as they are added.
    ''' </summary>
    Public Sub FillMetricsStatistics(props As Dictionary(Of String, String))
        props.Add("usingDefaultProfile", CStr(String.Equals(Me._ProfileName, "Profile1", StringComparison.InvariantCultureIgnoreCase)))
        props.Add("debugMode", DebugMode.ToString)
        props.Add("debugAsynchronousWriteMode", DebugAsynchronousWriteMode.ToString)
        If _FileLocations IsNot Nothing Then

            With _FileLocations
                props.Add("IsLocalCacheEnabled", .IsLocalCacheEnabled)

                ' UNC paths are reported as NetworkUnc. Otherwise the drive whose root name starts
                ' Data gives the type, so C:\Shared matches C:\ and reports that drive's type. No
                ' matching drive, including an empty Data, reports Unknown.
                If (.Data.StartsWith("\\")) Then
                    props.Add("dataLocationType", "NetworkUnc")
                Else
                    Dim mDriveType = DriveInfo.GetDrives.FirstOrDefault(Function(i) .Data.StartsWith(i.Name, StringComparison.OrdinalIgnoreCase))
                    If (mDriveType Is Nothing) Then
                        props.Add("dataLocationType", DriveType.Unknown.ToString)
                    Else
                        props.Add("dataLocationType", mDriveType.DriveType.ToString)
                    End If
                End If
                If (.AdditionalMediaLocations IsNot Nothing) Then
                    props.Add("additionalMediaLocations", .AdditionalMediaLocations.Count)
                End If
                props.Add("UseCustomDirectoryName", .UseCustomDirectoryName)
                If .SqlConnectionSettings IsNot Nothing Then
                    Dim f = .SqlConnectionSettings

                    props.Add("sqlAuthMode", f.AuthenticationMode.ToString)
                    ' Server names starting with the machine name, localhost, 127.0 or (localdb)
                    ' count as local, and all others as remote. Example: MYPC\SQLEXPRESS on a
                    ' machine named MYPC is local.
                    If f.ServerNameInstance.StartsWith(Environment.MachineName, StringComparison.InvariantCultureIgnoreCase) OrElse
                            f.ServerNameInstance.StartsWith("localhost", StringComparison.InvariantCultureIgnoreCase) OrElse
                            f.ServerNameInstance.StartsWith("127.0", StringComparison.InvariantCultureIgnoreCase) Then
                        props.Add("sqlInstanceLocation", "local")
                    ElseIf f.ServerNameInstance.StartsWith("(localdb)", StringComparison.InvariantCultureIgnoreCase) Then
                        props.Add("sqlInstanceLocation", "local")
                    Else
                        props.Add("sqlInstanceLocation", "remote")
                    End If

                    ' Order matters: the sqlexpress suffix is tested first, so
                    ' (localdb)\sqlexpress reports sqlExpress. The (localdb) test here is
                    ' case-sensitive.
                    If f.ServerNameInstance.EndsWith("\sqlexpress", StringComparison.InvariantCultureIgnoreCase) Then
                        props.Add("sqlInstanceType", "sqlExpress")
                    ElseIf f.ServerNameInstance.Contains("(localdb)") Then
                        props.Add("sqlInstanceType", "localdb")
                    Else
                        props.Add("sqlInstanceType", "sql")
                    End If
                End If
            End With
        End If
        With Me.MediaEditing
            props.Add("EnableHindenburgFeatures", .EnableHindenburgFeatures)
        End With
    End Sub

    ''' <summary>
    ''' Holds the folder and connection settings of one profile. Most folders are derived from Data
    ''' on every read rather than stored, so changing Data moves them all. Only Data, the cache
    ''' settings, the custom directory settings, the profile name, the connection settings and the
    ''' media ranges are stored.
    ''' </summary>
    Public Class FileLocationsClass
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _ProfileName As String
        Public Property ProfileName() As String
            Get
                Return Me._ProfileName
            End Get
            Set
                If ((_ProfileName Is Nothing _
                            OrElse Not (_ProfileName.Equals(Value)))) Then
                    Me._ProfileName = Value
                    Me.NotifyPropertyChanged("ProfileName")
                End If
            End Set
        End Property

        Private _Data As String
        Public Property Data() As String
            Get
                Return _Data
            End Get
            Set
                ' A change of Data raises notifications for Data and for every folder property
                ' derived from it, so bindings on those folders refresh as well.
                If ((_Data Is Nothing _
                            OrElse Not (_Data.Equals(Value)))) Then
                    _Data = Value
                    Me.NotifyPropertyChanged("Data")
                    Me.NotifyPropertyChanged("Media")
                    Me.NotifyPropertyChanged("Users")
                    Me.NotifyPropertyChanged("Stations")
                    Me.NotifyPropertyChanged("AutoPlayer")
                    Me.NotifyPropertyChanged("Scripts")
                    Me.NotifyPropertyChanged("Logs")
                    Me.NotifyPropertyChanged("Reports")
                    Me.NotifyPropertyChanged("News")
                    Me.NotifyPropertyChanged("Travel")
                    Me.NotifyPropertyChanged("Social")
                    Me.NotifyPropertyChanged("Info")
                    Me.NotifyPropertyChanged("Favourites")
                End If
            End Set
        End Property

        Private _UseCustomDirectoryName As Boolean

        Public Property UseCustomDirectoryName As Boolean
            Get
                Return _UseCustomDirectoryName
            End Get
            Set(value As Boolean)

                If ((Not (_UseCustomDirectoryName.Equals(value)))) Then
                    _UseCustomDirectoryName = value

                    Me.NotifyPropertyChanged("UseCustomDirectoryName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DirectorySQL is the default, and it matches LoadProfile's read default and the reset in
        ''' ValidateSettings.
        ''' </summary>
        Private _CustomDirectoryName As String = "DirectorySQL"

        Public Property CustomDirectoryName As String
            Get
                Return _CustomDirectoryName
            End Get
            Set(value As String)
                If ((_CustomDirectoryName Is Nothing _
                            OrElse Not (_CustomDirectoryName.Equals(value)))) Then
                    _CustomDirectoryName = value
                    Me.NotifyPropertyChanged("CustomDirectoryName")
                End If

            End Set
        End Property


        Private _LocalCache As String = ""
        Public Property LocalCache As String
            Get
                Return _LocalCache
            End Get
            Set(value As String)
                If ((_LocalCache Is Nothing OrElse Not (_LocalCache.Equals(value)))) Then
                    _LocalCache = value
                    Me.NotifyPropertyChanged("LocalCache")
                End If
            End Set
        End Property

        Private _IsLocalCacheEnabled As Boolean

        Public Property IsLocalCacheEnabled As Boolean
            Get
                Return _IsLocalCacheEnabled
            End Get
            Set(value As Boolean)

                If ((Not (_IsLocalCacheEnabled.Equals(value)))) Then
                    _IsLocalCacheEnabled = value
                    Me.NotifyPropertyChanged("IsLocalCacheEnabled")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Every derived folder follows this pattern: empty when Data is empty or Nothing,
        ''' otherwise Data with one trailing backslash removed plus the subfolder name. For example,
        ''' D:\Shared\ gives D:\Shared\AutoPlayer.
        ''' </summary>
        Public ReadOnly Property AutoPlayer As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\AutoPlayer"
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property Scripts As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Scripts"
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property Social As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Social"
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property Info As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Info"
                End If
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Also the base for GetLogPath and for the Main and Adverts subfolders that
        ''' ValidateDirectories creates.
        ''' </summary>
        Public ReadOnly Property Logs As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Logs"
                End If
                Return ""
            End Get
        End Property

        Public Enum LogPathTypeEnum
            AutoImporter6
            OCP6
            RES6
            News6
            PlayoutBackup6
        End Enum

        ''' <summary>
        ''' Each listed value maps to a subfolder of Logs with the same name, and any other value
        ''' gets Logs itself. When Data is empty, Path.Combine returns just the subfolder name,
        ''' which is a relative path.
        ''' </summary>
        Public Function GetLogPath(logPathType As LogPathTypeEnum) As String
            Select Case logPathType
                Case LogPathTypeEnum.AutoImporter6
                    Return Path.Combine(Logs, "AutoImporter6")
                Case LogPathTypeEnum.OCP6
                    Return Path.Combine(Logs, "OCP6")
                Case LogPathTypeEnum.RES6
                    Return Path.Combine(Logs, "RES6")
                Case LogPathTypeEnum.News6
                    Return Path.Combine(Logs, "News6")
                Case LogPathTypeEnum.PlayoutBackup6
                    Return Path.Combine(Logs, "PlayoutBackup6")
                Case Else
                    Return Logs
            End Select

        End Function

        Public ReadOnly Property Reports As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Reports"
                End If
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' One instance for the life of this object; loaders fill it in place rather than replacing
        ''' it.
        ''' </summary>
        Public ReadOnly Property SqlConnectionSettings As New SqlConnectionSettings

        Public ReadOnly Property News As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\News"
                End If
                Return ""
            End Get
        End Property


        Public ReadOnly Property Travel As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Travel"
                End If
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' ValidateDirectories also creates a _Template subfolder inside this folder.
        ''' </summary>
        Public ReadOnly Property Users As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Users"
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property Stations As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Stations"
                End If
                Return ""

            End Get
        End Property

        ''' <summary>
        ''' Builds Stations\database-stationId and creates the folder on the way, so Main and 3 give
        ''' ...\Stations\Main-3. Any exception returns Nothing.
        ''' </summary>
        Public Function GetStationFilesPath(databaseName As String, stationId As Integer) As String
            Try
                Dim newPath As String = Path.Combine(Me.Stations, databaseName + "-" + ToInvariantString(stationId))
                CreateDirectory(newPath, True)
                Return newPath
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public ReadOnly Property Favourites As String
            Get
                If (_Data > "") Then
                    Dim reply As String = _Data
                    If (reply.Length > 1) Then
                        If (reply.EndsWith("\")) Then
                            reply = reply.Remove(reply.Length - 1)
                        End If
                    End If
                    Return reply + "\Favourites"
                End If
                Return ""
            End Get
        End Property


        ''' <summary>
        ''' Built like the other folders, but it also needs a rooted Data, so a relative Data such
        ''' as Shared gives an empty Media. Any exception also yields an empty string.
        ''' GetMediaItemBaseLocation falls back to this value.
        ''' </summary>
        Public ReadOnly Property Media As String
            Get
                Try
                    If (_Data > "") Then
                        If IO.Path.IsPathRooted(_Data) Then
                            Dim reply As String = _Data
                            If (reply.Length > 1) Then
                                If (reply.EndsWith("\")) Then
                                    reply = reply.Remove(reply.Length - 1)
                                End If
                            End If
                            Return reply + "\Media"
                        End If
                    End If

                    Return ""
                Catch ex As Exception
                    Return ""
                End Try

            End Get
        End Property


        ''' <summary>
        ''' Takes the base from GetMediaItemBaseLocation with its default location type and appends
        ''' Previews. ValidateDirectories creates Previews under Media and under each extra
        ''' location.
        ''' </summary>
        Public Function GetMediaItemPreviewPath(mediaId As Integer) As String
            Return IO.Path.Combine(GetMediaItemBaseLocation(mediaId), "Previews")
        End Function


        ''' <summary>
        ''' A range of media ids with its own storage folder; GetMediaItemBaseLocation treats both
        ''' ends as inclusive.
        ''' </summary>
        Public Class AdditionalMediaLocation
            Implements INotifyPropertyChanged

            Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
            End Sub

            Private _StartMediaId As Integer
            Private _EndMediaId As Integer
            Private _Path As String


            Public Sub New()

            End Sub

            ''' <summary>
            ''' Sets the fields directly, so no notifications are raised; the loaders use this form
            ''' when they build ranges.
            ''' </summary>
            Public Sub New(startId As Integer, endId As Integer, path As String)
                _StartMediaId = startId
                _EndMediaId = endId
                _Path = path
            End Sub

            Public Property StartMediaId As Integer
                Get
                    Return Me._StartMediaId
                End Get
                Set
                    If (Not (_StartMediaId.Equals(value))) Then
                        Me._StartMediaId = value
                        Me.NotifyPropertyChanged("StartMediaId")
                    End If
                End Set
            End Property

            Public Property EndMediaId As Integer
                Get
                    Return Me._EndMediaId
                End Get
                Set
                    If (Not (_EndMediaId.Equals(value))) Then
                        Me._EndMediaId = value
                        Me.NotifyPropertyChanged("EndMediaId")
                    End If
                End Set
            End Property

            Public Property Path As String
                Get
                    Return Me._Path
                End Get
                Set
                    If ((_Path Is Nothing OrElse Not (_Path.Equals(value)))) Then
                        Me._Path = value
                        Me.NotifyPropertyChanged("Path")
                    End If
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Order matters here: lookups take the first range that contains an id, and the migration
        ''' in LoadProfile inserts at index 0.
        ''' </summary>
        Private _AdditionalMediaLocations As New ObservableCollection(Of AdditionalMediaLocation)
        Public Property AdditionalMediaLocations As ObservableCollection(Of AdditionalMediaLocation)
            Get
                Return _AdditionalMediaLocations
            End Get
            Set(value As ObservableCollection(Of AdditionalMediaLocation))
                ' Uses reference equality, so assigning a different collection with the same items
                ' still notifies.
                If ((_AdditionalMediaLocations Is Nothing OrElse Not (_AdditionalMediaLocations.Equals(value)))) Then
                    _AdditionalMediaLocations = value
                    Me.NotifyPropertyChanged("AdditionalMediaLocations")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the Path to the Cache, appended by the profilename.
        ''' </summary>
        Public Function GetLocalPathWithProfile() As String
            ' Returns Nothing when no cache path is set. Otherwise, for example, C:\Cache with
            ' Profile1 gives C:\Cache\Profile1.
            If (String.IsNullOrWhiteSpace(_LocalCache)) = True Then Return Nothing

            Return IO.Path.Combine(_LocalCache, _ProfileName)
        End Function

        ''' <summary>
        ''' Negative ids always go to Media. For Permanent, the first range with start &lt;= id
        ''' &lt;= end in collection order wins, else Media; with 1 to 1000 on E:\Audio, id 1000
        ''' gives E:\Audio and id 1001 gives Media. For Local, the result is the profile cache path
        ''' plus Media, or Nothing when the cache is off or blank. Any other type gives Nothing.
        ''' </summary>
        Public Function GetMediaItemBaseLocation(mediaId As Integer, Optional locationType As DataLocations.LocationTypeEnum = 0) As String
            If (mediaId < 0) Then
                Return Me.Media
            End If
            Select Case locationType
                Case DataLocations.LocationTypeEnum.Permanent
                    Dim reply = AdditionalMediaLocations.Where(Function(l) mediaId >= l.StartMediaId And mediaId <= l.EndMediaId).Select(Function(l) l.Path).FirstOrDefault
                    If (reply Is Nothing) Then Return Me.Media
                    Return reply
                Case DataLocations.LocationTypeEnum.Local
                    If Me.IsLocalCacheEnabled = False Then Return Nothing
                    If (String.IsNullOrWhiteSpace(Me.LocalCache)) Then Return Nothing
                    Return IO.Path.Combine(GetLocalPathWithProfile, "Media")
            End Select

            Return Nothing
        End Function

        ''' <summary>
        ''' Creates the folder tree in a fixed order and returns LocationError at the first folder
        ''' that cannot be created. An exception also gives LocationError, and the Finally closes
        ''' the debug scope on every path.
        ''' </summary>
        Public Function ValidateDirectories(fullySilentMode As Boolean) As LoadSettingsResultEnum
            EnterMethod()
            Try
                If CreateDirectory(Me.Data, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError


                ' The cache folder is created only when the cache is enabled and a path is set.
                If Me.IsLocalCacheEnabled Then
                    If Me.LocalCache > "" Then
                        If CreateDirectory(Me.LocalCache, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                    End If
                End If


                Dim debugLocalString As String = "Checking secondary folders"
                Append(debugLocalString)
                If CreateDirectory(Me.Users, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError

                If Not CreateDirectory(IO.Path.Combine(Me.Users, "_Template"), fullySilentMode) Then Return LoadSettingsResultEnum.LocationError

                If CreateDirectory(Me.Stations, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError


                If CreateDirectory(Me.AutoPlayer, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Favourites, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Scripts, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Logs, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError

                If CreateDirectory(Me.Logs + "\Main", fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Logs + "\Adverts", fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.News, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError

                If CreateDirectory(Path.Combine(News, "CmsApp"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError

                If CreateDirectory(Me.Travel, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Reports, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Social, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Me.Info, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                ' Creates Media and its four working subfolders; each extra location below gets
                ' the same four.
                If CreateDirectory(Me.Media, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Path.Combine(Me.Media, "PeakFiles"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Path.Combine(Me.Media, "Thumbs"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Path.Combine(Me.Media, "Recycle"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                If CreateDirectory(Path.Combine(Me.Media, "Previews"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError


                For Each mediaLocation In AdditionalMediaLocations
                    Dim mediaPath = mediaLocation.Path
                    ' A trailing backslash is added to a non-empty path. An empty path is still
                    ' passed to CreateDirectory, and its result decides the outcome.
                    If mediaPath > "" Then
                        If (mediaPath.EndsWith("\") = False) Then mediaPath += "\"
                    End If

                    If CreateDirectory(mediaPath, fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                    If CreateDirectory(Path.Combine(mediaPath, "PeakFiles"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                    If CreateDirectory(Path.Combine(mediaPath, "Thumbs"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                    If CreateDirectory(Path.Combine(mediaPath, "Recycle"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                    If CreateDirectory(Path.Combine(mediaPath, "Previews"), fullySilentMode) = False Then Return LoadSettingsResultEnum.LocationError
                Next
                Return LoadSettingsResultEnum.Success

            Catch ex As Exception
                Return LoadSettingsResultEnum.LocationError
            Finally
                ExitMethod()
            End Try
        End Function

        ''' <summary>
        ''' Replaces each percent-wrapped folder token with the matching derived folder, ignoring
        ''' case (CompareMethod.Text) and for every occurrence (count -1). Example: the Logs token
        ''' followed by \OCP6, with Data D:\Shared, becomes D:\Shared\Logs\OCP6. Unknown tokens stay
        ''' as they are, and blank input returns an empty string.
        ''' </summary>
        Public Function ExpandPathVariables(expandedPath As String) As String
            If String.IsNullOrWhiteSpace(expandedPath) Then
                Return ""
            End If

            expandedPath = Replace(expandedPath, "%MyriadData%", Data, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadMedia%", Media, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadUsers%", Users, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadStations%", Stations, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadAutoPlayer%", AutoPlayer, 1, -1, CompareMethod.Text)


            expandedPath = Replace(expandedPath, "%MyriadScripts%", Scripts, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadLogs%", Logs, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadReports%", Reports, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadNews%", News, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadTravel%", Travel, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadSocial%", Social, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadInfo%", Info, 1, -1, CompareMethod.Text)
            expandedPath = Replace(expandedPath, "%MyriadFavourites%", Favourites, 1, -1, CompareMethod.Text)

            Return expandedPath
        End Function

    End Class

    ''' <summary>
    ''' Holds the media-editing flag. LoadProfile reads it from the mediaEditing element and uses it
    ''' to decide on the external editor's registry values, and SaveProfile writes it back.
    ''' </summary>
    Public Class SharedMediaEditingSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


        Private _EnableHindenburgFeatures As Boolean

        Public Property EnableHindenburgFeatures As Boolean
            Get
                Return _EnableHindenburgFeatures
            End Get
            Set(value As Boolean)

                If ((Not (_EnableHindenburgFeatures.Equals(value)))) Then
                    _EnableHindenburgFeatures = value


                    Me.NotifyPropertyChanged("EnableHindenburgFeatures")
                End If

            End Set
        End Property


    End Class
End Class
