' Declares the server calls a remote client makes over one connection, on top of the base
' connection contract. The calls are grouped by area: session and version checks, media and smart
' info, split groups, per-user preferences, telemetry, command lists, presets, locations, staging
' storage, live room pairing and portal reports. Each call returns a result object (VoidResult,
' BooleanResult, StringResult, DoubleResult or ObjectResult wrapping a payload) rather than a bare
' value. Some calls are synchronous and others return a Task, which callers must await. The nested
' classes are the payload shapes some of these calls return.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.RES
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods.AzureStorage.AzureSettings
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadDatabaseCore6.Presets
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.SmartInfoEngine
Imports GaldeLio.MyriadPlayoutCore6.Commands

Public Interface IConnectionSr
	Inherits GaldeLio.MyriadCore6.Connections.RES.IConnectionBase
	Function Ping() As VoidResult
	''' <summary>
	''' Returns the server's TimeZoneInfo together with a UTC offset in one TimeZoneResult, so a
	''' client gets the zone rules and an offset from a single call.
	''' </summary>
	Function ApplicationGetLocalTimeZoneInfo() As TimeZoneResult
	''' <summary>
	''' Returns the server time in UTC and local form, plus optional playout times; see
	''' CurrentTimeResult for which fields may be empty.
	''' </summary>
	Function ApplicationGetCurrentTime() As Task(Of CurrentTimeResult)

	''Authentication calls
	Function LoginSoftwareAccount(userName As String, password As String, appType As ClientApplicationTypeEnum) As Task(Of BooleanResult)
	Function ChangePassword(oldPassword As String, newPassword As String) As Task(Of BooleanResult)
	Function CloseOtherSession(sessionId As String) As BooleanResult

	Function ApplicationGetVersion() As ObjectResult(Of ApplicationVersion)
	Function ReportClientVersion(clientSoftware As String, clientSoftwareVersion As String) As VoidResult
	''' <summary>
	''' Overload of the two-argument form that also passes browser information.
	''' </summary>
	Function ReportClientVersion(clientSoftware As String, clientSoftwareVersion As String, clientBrowserInformation As String) As VoidResult
	''' <summary>
	''' EnabledRESFeaturesInfo does not derive from ResultBase, so it comes back wrapped in
	''' ObjectResult.
	''' </summary>
	Function ReadEnabledRESFeatures() As ObjectResult(Of EnabledRESFeaturesInfo)

	Function GetCurrentMyriadUser() As ObjectResult(Of MyriadUser)

	''Media calls
	Function ReadMediaLocationLastModifiedUtc(mediaId As Integer) As ObjectResult(Of DateTime)
	Function ReadStationLogoImage(stationId As Integer) As ObjectResult(Of Byte())
	Function ReadSmartInfoForMediaItemWithParams(mediaId As Integer, params As ReadSmartInfoParams) As Task(Of ObjectResult(Of SmartInfoItem))
	Function ReadSmartInfoForMediaItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of SmartInfoItem))
	Function ReadSmartInfoForLogItemAsync(logReference As Integer) As Task(Of ObjectResult(Of SmartInfoItem))
	Function ReadSmartInfoForLogItemWithParams(logReference As Integer, params As ReadSmartInfoParams) As Task(Of ObjectResult(Of SmartInfoItem))

	Function ReadSplitGroups(stationId As Integer) As Task(Of ObjectResult(Of List(Of SplitGroup)))
	Function WriteSplitGroups(stationId As Integer, items As List(Of SplitGroup), replaceAllExisting As Boolean) As Task(Of BooleanResult)
	Function ReadSplitGroupRanges() As ObjectResult(Of List(Of SplitGroupRange))
	Function WriteSplitGroupRanges(ranges As List(Of SplitGroupRange)) As BooleanResult

	'Smart Info related calls
	'These exist so we can write CAB variables and have them available to smart info on log items and media files.
	Function ReadLiveReadScripts() As ObjectResult(Of List(Of LiveReadScriptInfo))
	Function ReadLiveReadScript(reference As String) As ObjectResult(Of String)
	Function WriteLiveReadScript(reference As String, script As String) As StringResult
	Function DeleteLiveReadScript(reference As String) As BooleanResult

	'Users calls
	'For storing user specific settings and preferences in the database.
	Function GetAllRemotePreferences() As ObjectResult(Of RemotePreferences)
	''' <summary>
	''' Strings and numbers have separate get, set and delete calls, each typed to its value, and
	''' each get call takes a default of the same type.
	''' </summary>
	Function GetRemotePreferenceString(key As String, defaultValue As String) As StringResult
	Function GetRemotePreferenceNumber(key As String, defaultValue As Double) As DoubleResult
	Function SetRemotePreferenceString(key As String, value As String) As BooleanResult
	Function SetRemotePreferenceNumber(key As String, value As Double) As BooleanResult
	Function DeleteRemotePreferenceString(key As String) As BooleanResult
	Function DeleteRemotePreferenceNumber(key As String) As BooleanResult
	Function ClearAllRemotePreferences() As BooleanResult

	'Telemetry calls
	'Support sending data to usage monitor outside of the server auth timeframe
	Function TrackEvent(eventName As String, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double)) As VoidResult
	''' <summary>
	''' Returns a string-keyed dictionary, the same shape as the props argument of TrackEvent.
	''' </summary>
	Function GetExampleTrackEventParams() As ObjectResult(Of Dictionary(Of String, String))

	'Misc calls
	Function GetTimeAsWords(time As DateTime) As StringResult

	'Command lists
	Function GetAllCommands() As ObjectResult(Of List(Of CommandDetailsStructure))
	Function GetAllCommandExamples() As ObjectResult(Of List(Of CommandExampleStructure))
	Function GetAllCommandLanguageStrings() As ObjectResult(Of List(Of CommandLanguageStructure))
	Function GetAvailableCommandsText() As StringResult
	Function GetAvailableCommandsHtml() As StringResult

	'Presets
	Function ReadPresets(presetType As PresetTypeEnum) As Task(Of ObjectResult(Of List(Of PresetItem)))
	''' <summary>
	''' Presets are addressed by type and name: saving sends a whole PresetItem, while DeletePreset
	''' needs only the name under the given type.
	''' </summary>
	Function SavePreset(presetType As PresetTypeEnum, preset As PresetItem) As Task(Of BooleanResult)
	Function DeletePreset(presetType As PresetTypeEnum, presetName As String) As Task(Of BooleanResult)

	'On-Air Control calls
	'Communication with a specific type of myriad playout channel that provides an OCP style interface.
	Function ReadOnAirControllerInformation() As ObjectResult(Of OnAirControllerInformation)

	Function ReadPlayoutLocations() As Task(Of ObjectResult(Of List(Of LocationInfo)))
	''' <summary>
	''' Unlike ReadPlayoutLocations, this takes a list of software types that selects which
	''' locations are returned.
	''' </summary>
	Function ReadLocations(softwareTypes As List(Of LocationInfo.SoftwareTypeEnum)) As Task(Of ObjectResult(Of List(Of LocationInfo)))

	'Staging Area Access
	Function DeleteFileFromStaging(filename As String) As BooleanResult
	Function GetAllFilesInfoInStaging() As ObjectResult(Of List(Of StagedFileInfo))
	''' <summary>
	''' StorageResults reports the data area and the staging area separately, plus a maximum media
	''' storage duration.
	''' </summary>
	Function GetStorageInfo() As ObjectResult(Of StorageResults)

	'Live Room Integration
	Function GetLiveRoomIdForLocation(locationId As Integer) As Task(Of StringResult)
	Function GetLiveRoomJoinParametersForLocation(invitationType As String) As Task(Of StringResult)
	''' <summary>
	''' Pairing needs both a room id and a studio key, while RemoveLiveRoomFromLocation needs only
	''' the location.
	''' </summary>
	Function PairLiveRoomWithLocation(locationId As Integer, roomID As String, studioKey As String) As Task(Of BooleanResult)
	Function RemoveLiveRoomFromLocation(locationId As Integer) As Task(Of BooleanResult)

	'Audio file conversion progress calls
	'Calls to get progress of a requested audio file conversion.
	Function GetFileConversionProgress(requestGuid As String) As ObjectResult(Of ConversionProgress)

	Function RunHousekeeping() As BooleanResult

	'Reports from portal.
	Function ReadStationInformationReport() As Task(Of ObjectResult(Of List(Of ReportItem)))
	''' <summary>
	''' Like the station information report, this returns a list of ReportItem through a Task.
	''' </summary>
	Function ReadSoftwareVersionSummaryReport() As Task(Of ObjectResult(Of List(Of ReportItem)))
	Function ReadDatabaseFileStatsReport() As Task(Of ObjectResult(Of List(Of ReportItem)))

#Region "Public Class Definitions"
	''' <summary>
	''' Result of ApplicationGetLocalTimeZoneInfo; it keeps the outcome fields of ResultBase and
	''' adds the zone and offset.
	''' </summary>
	Class TimeZoneResult
		Inherits ResultBase

		Public Property TimeZoneInfo As TimeZoneInfo
		Public Property CurrentUtcOffset As TimeSpan
	End Class

	''' <summary>
	''' Result of ApplicationGetCurrentTime. The two RES times are plain Date values, while the
	''' three playout times are Nullable and may hold no value.
	''' </summary>
	Class CurrentTimeResult
		Inherits ResultBase

		Public Property RESTimeUtc As Date
		Public Property RESTimeLocal As Date
		Public Property PlayoutRequestTimeUtc As Date?
		Public Property PlayoutTimeUtc As Date?
		Public Property PlayoutTimeLocal As Date?

		''' <summary>
		''' Builds a readable dump of the times. The RES part always appears, and each playout line
		''' is appended only when its value is set, ending with CrLf. The RESLocal part ends in a
		''' space, not a line break, so the first playout line follows on the same line. For
		''' example, with only PlayoutTimeUtc set, the result is the RESUtc line, then "RESLocal:
		''' ... PlayoutTimeUtc: ..." and a trailing CrLf.
		''' </summary>
		Public Overrides Function ToString() As String
			' Date.ToString with no format uses the current culture, so the text differs between
			' machines.
			Dim returnValue As String = $"RESUtc: {RESTimeUtc.ToString} {vbCrLf}RESLocal: {RESTimeLocal.ToString} "
			If PlayoutRequestTimeUtc.HasValue Then
				returnValue &= $"PlayoutRequestTimeUtc: {PlayoutRequestTimeUtc.Value.ToString}" & vbCrLf
			End If
			If PlayoutTimeUtc.HasValue Then
				returnValue &= $"PlayoutTimeUtc: {PlayoutTimeUtc.Value.ToString}" & vbCrLf
			End If
			If PlayoutTimeLocal.HasValue Then
				returnValue &= $"PlayoutTimeLocal: {PlayoutTimeLocal.Value.ToString}" & vbCrLf
			End If
			Return returnValue
		End Function
	End Class

	''' <summary>
	''' Feature switches and limits for the server. NewsMaxConcurrentUsers, NewsUserMaxSessions and
	''' MaxUserCount are counts, and StorageType holds a StorageTypeEnum value; the remaining
	''' members are on/off flags.
	''' </summary>
	Class EnabledRESFeaturesInfo
		Public Property LogEditing As Boolean
		Public Property AiVoiceLinks As Boolean
		Public Property MediaManagement As Boolean
		Public Property SystemAdministration As Boolean
		Public Property AutoImporterAdministration As Boolean
		Public Property OCPAdministration As Boolean
		Public Property RESAdministration As Boolean
		Public Property StudioControl As Boolean
		Public Property News As Boolean
		Public Property NewsMaxConcurrentUsers As Integer
		Public Property NewsUserMaxSessions As Integer
		Public Property UserManagement As Boolean
		Public Property ScheduleManagement As Boolean

		Public Property IsCloudStation As Boolean
		Public Property StorageType As StorageTypeEnum
		Public Property MaxUserCount As Integer
	End Class

	''' <summary>
	''' Uses public fields, not properties. Size is an unsigned 64-bit value, so it can never be
	''' negative.
	''' </summary>
	Class StagedFileInfo
		Public Filename As String
		Public Size As ULong
	End Class

	''' <summary>
	''' Free, used and total figures for the data area and the staging area, each an unsigned 64-bit
	''' field. The type itself does not check that free plus used equals total.
	''' </summary>
	Class StorageResults
		Public FreeDataSpace As ULong
		Public UsedDataSpace As ULong
		Public TotalDataSpace As ULong
		Public FreeStagingSpace As ULong
		Public UsedStagingSpace As ULong
		Public TotalStagingSpace As ULong

		Public MaxMediaStorageDuration As TimeSpan
	End Class
#End Region

End Interface
