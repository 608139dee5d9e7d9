' Holds a profile's playout settings as a tree of change-notifying sub-objects (startup,
' multi-station, keyboard, audio editor, on-air control, connections, logging, directory, updates)
' and moves them between those objects, an XML file and the current user's registry. The
' constructor that takes a software type fixes that type first. LoadProfile then sets ProfileName,
' whose setter derives both the XML filename and the per-profile registry key from that type.
' LoadProfile then imports an older-version file and folders when no current file exists, reads
' each section, and finally calls the overridable LoadSettingsFromXML hook. SaveProfile reopens
' the same file, rewrites only the sections it knows, calls StoreSettingsIntoXML and writes the
' file back, so other elements in it survive. A few values, such as the last database and station,
' bypass the file and go straight to the registry, and shared helpers keep cross-profile values
' under one shared key.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Updates
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared
Imports GaldeLio.MyriadPlayoutCore6.MultiStation
Imports Newtonsoft.Json

Public Class PlayoutSettingsCore
	Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

	Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
		Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Raised by the SoftwareType, ProfileName and MultiStationEnabled setters only when the value
	''' actually changes; each sub-object raises its own event, so listeners on this object do not
	''' hear changes made inside them.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

#End Region


#Region "Static General Settings"

	''' <summary>
	''' Root of the values shared by every profile; per-application subkeys are formed by appending
	''' a backslash and a software type's EnumName, as GetLastProfile does.
	''' </summary>
	Private Shared _SharedHkcuRegistryBaseKey As String = _
			"SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6"
	Public Shared ReadOnly Property SharedHkcuRegistryBaseKey As String
		Get
			Return _SharedHkcuRegistryBaseKey
		End Get
	End Property


	''' <summary>
	''' Fixed subkey under the shared root; the QAE and on-air flags and the support-warning date
	''' live here whatever the application type, and GetLegacyUpdateSource reads this same path
	''' under HKEY_LOCAL_MACHINE with "\Updates" appended.
	''' </summary>
	Private Shared _SharedHkcuRegistryKey As String = _SharedHkcuRegistryBaseKey & "\Playout"
	Public Shared ReadOnly Property SharedHkcuRegistryKey As String
		Get
			Return _SharedHkcuRegistryKey
		End Get
	End Property


	Public Shared Function GetLastProfile(applicationType As LocationInfo.SoftwareTypeEnum) As String
		' The subkey is the enum name. For example, Schedule reads "...\(Shared)\Myriad
		' v6\Schedule", value LastProfile. A missing value gives "".
		Return BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																 _SharedHkcuRegistryBaseKey & "\" & applicationType.EnumName, _
																 "LastProfile", "")
	End Function
	''' <summary>
	''' Writes the value that GetLastProfile reads back, in the per-type subkey under the shared
	''' root.
	''' </summary>
	Public Shared Sub SetLastProfile(applicationType As LocationInfo.SoftwareTypeEnum, value As String)
		BRRegistry.WriteString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
													 _SharedHkcuRegistryBaseKey & "\" & applicationType.EnumName, _
													 "LastProfile", value)
	End Sub

	''' <summary>
	''' applicationType plays no part in the key, so every application type reads and writes one
	''' shared flag; it is stored as a DWORD of 1 or 0, any non-zero value reads as True, and a
	''' missing value gives False.
	''' </summary>
	Public Shared Function GetLastQaeWasRunning(applicationType As LocationInfo.SoftwareTypeEnum) As Boolean
		Return BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																 _SharedHkcuRegistryKey, _
																 "LastQaeWasRunning", 0) <> 0
	End Function
	''' <summary>
	''' Counterpart of GetLastQaeWasRunning, writing 1 for True and 0 for False to the same shared
	''' key whatever applicationType is.
	''' </summary>
	Public Shared Sub SetLastQaeWasRunning(applicationType As LocationInfo.SoftwareTypeEnum, value As Boolean)
		BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
													_SharedHkcuRegistryKey, _
													"LastQaeWasRunning", IIf(value, 1, 0), 0)
	End Sub

	''' <summary>
	''' Same storage rules as GetLastQaeWasRunning: one shared DWORD for all application types,
	''' non-zero meaning True and missing meaning False.
	''' </summary>
	Public Shared Function GetLastHadOnAirControl(applicationType As LocationInfo.SoftwareTypeEnum) As Boolean
		Return BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																 _SharedHkcuRegistryKey, _
																 "LastHadOnAirControl", 0) <> 0
	End Function
	Public Shared Sub SetLastHadOnAirControl(applicationType As LocationInfo.SoftwareTypeEnum, value As Boolean)
		BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
													_SharedHkcuRegistryKey, _
													"LastHadOnAirControl", IIf(value, 1, 0), 0)
	End Sub

#End Region


#Region "New Settings"

	''' <summary>
	''' Guid used to identify a particular instance of an application profile.
	''' </summary>
	Public Property Guid As Guid


	''' <summary>
	''' Loads the named profile into this instance and returns True on every path, so the result
	''' cannot signal failure. Setting ProfileName first fills _SettingsFilename and
	''' _HkcuRegistryKey, using the SoftwareType fixed at construction. A readable file fills every
	''' section. A file that exists but cannot be read returns at once, leaving the current values.
	''' When there is no file at all, the profile gets a new Guid and reset startup values and, if
	''' allowLegacyImport is True, an attempt to import the legacy registry profile.
	''' </summary>
	Public Function LoadProfile(profileName As String, allowLegacyImport As Boolean) As Boolean
		Me.ProfileName = profileName


		'Load the Playout settings from PlayoutSettings.xml
		If Not File.Exists(_SettingsFilename) Then
			' Built by the same SoftwareType rules as the current file, so a PlayoutEngine profile
			' looks for PlayoutEngineSettings.xml rather than PlayoutDaemonSettings.xml.
			Dim legacyFilename As String = GetSettingsFilename(profileName, _
																												 MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v5)

			'Check for import of settings from legacy version of this file as well
			If ___BRGeneral.CheckFileExists(legacyFilename) Then
				' Each of the three copies has its own Try, so a failure in one, such as a missing
				' legacy folder, still lets the others run; every failure here is silent.
				Try
					'Copy legacy settings across
					File.Copy(legacyFilename, _SettingsFilename)
				Catch ex As Exception
				End Try

				'Copy layouts from legacy version 
				Try
					' Source and destination are the Layouts folders under the v5 and v6
					' local-files directories for the same profile name.
					Dim sourcePath As String = IO.Path.Combine(MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v5), "Layouts")
					Dim destPath As String = IO.Path.Combine(MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v6), "Layouts")
					My.Computer.FileSystem.CopyDirectory(sourcePath, destPath)
				Catch ex As Exception
				End Try

				'Copy mediawall(s) from legacy version 
				Try
					Dim sourcePath As String = IO.Path.Combine(MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v5), "MediaWall")
					Dim destPath As String = IO.Path.Combine(MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v6), "MediaWall")
					My.Computer.FileSystem.CopyDirectory(sourcePath, destPath)
				Catch ex As Exception
				End Try
			End If
		End If

		' Tested again because the copy above may have just created the file.
		If File.Exists(_SettingsFilename) Then
			Dim xDoc As XDocument = Nothing
			Try
				' Opened read-only while allowing others to read, write or delete, so this read
				' does not lock out another process that is using the same file.
				Using fStream As FileStream = File.Open(_SettingsFilename, FileMode.Open, _
																								FileAccess.Read, _
																								FileShare.Read Or FileShare.Write Or FileShare.Delete)
					xDoc = XDocument.Load(fStream)
				End Using
			Catch ex As Exception
			End Try
			' A file that exists but cannot be opened or parsed ends the load here with True;
			' every setting, including the constructor's Guid, stays as it was, and
			' LoadSettingsFromXML is not called.
			If xDoc Is Nothing Then Return True


			' XmlFn.ReadSettingFromXml takes a path relative to the root and, as its last
			' argument, the value to use when the setting is absent.
			Dim temp As String = XmlFn.ReadSettingFromXml(xDoc, "./guid", "")
			' A missing value, an unparsable one, or one equal to Guid.Empty is replaced by a
			' fresh Guid, so a loaded profile never keeps Guid.Empty.
			If temp > "" Then
				If Not Guid.TryParse(temp, Guid) Then Guid = Guid.NewGuid()
			Else
				Guid = Guid.NewGuid()
			End If
			If Guid.Equals(Guid.Empty) Then Guid = Guid.NewGuid()


			'*** Startup settings ***
			With Startup
				' Missing startup elements fall back to AutoOpenDatabase False and AutoOpenStation
				' Always; a profile without any file gets False and Prompt further down instead.
				.AutoOpenDatabase = XmlFn.ReadSettingFromXml(xDoc, "./startup/autoOpenDatabase", False)
				.InitialDatabase = XmlFn.ReadSettingFromXml(xDoc, "./startup/initialDatabase", "")
				.AutoOpenStation = XmlFn.ReadSettingFromXml(xDoc, "./startup/autoOpenStation", _
																										OpenOnStartupEnum.Always)
				.InitialStationId = XmlFn.ReadSettingFromXml(xDoc, "./startup/initialStationId", 0)
				.UseFirstScreen = XmlFn.ReadSettingFromXml(xDoc, "./startup/useFirstScreen", False)
				.FirstScreen = XmlFn.ReadSettingFromXml(xDoc, "./startup/firstScreen", 1)
				.UseNumberOfScreens = XmlFn.ReadSettingFromXml(xDoc, "./startup/useNumberOfScreens", False)
				.NumberOfScreens = XmlFn.ReadSettingFromXml(xDoc, "./startup/numberOfScreens", 2)
			End With

			' Must stay after the startup block: turning multi-station on forces
			' Startup.AutoOpenDatabase to True in the property setter, overriding a stored False,
			' and reading the startup section afterwards would undo that.
			MultiStationEnabled = XmlFn.ReadSettingFromXml(xDoc, "./multiStation/enabled", False)

			'Check for alternate location of multi-station settings
			With Me.MultiStation
				' Stations are appended to the existing collection, which is never cleared, and a
				' station whose StationId is already present is skipped, so the first entry for an
				' id wins. Any exception ends the loop quietly and keeps the stations added so
				' far.
				Try
					' Finds station children of every multiStation element anywhere in the
					' document, not only the one under the root that SaveProfile writes; the
					' Select passes each element through unchanged.
					For Each stationElement In xDoc.Root.Descendants(XName.Get("multiStation")).Select(Function(station) station).Elements(XName.Get("station"))
						' The id attribute goes through Val and CInt, so "12" and "12abc" both
						' give 12 and a non-numeric id gives 0; mediaEngineMode defaults to
						' SharedEngine for each station.
						Dim stationSetting As New MultiStationSettings() With
																{.StationId = CInt(Val(stationElement.@id)),
																 .MediaEngineMode = XmlFn.ReadSettingFromXml(stationElement, _
																																						 "./mediaEngineMode", _
																																						 MediaEngineModeEnum.SharedEngine)}
						If Not .Stations.Where(Function(s) s.StationId = stationSetting.StationId).Any Then _
							 .Stations.Add(stationSetting)
					Next
				Catch ex As Exception
				End Try
			End With


			'*** Keyboard settings ***
			With Keyboard
				.UseLegacyPlayerShortcuts = XmlFn.ReadSettingFromXml(xDoc, "./keyboard/useLegacyPlayerShortcuts", False)
			End With

			With AudioEditor
				' The whole audioEditor element is handed to MediaEditorSettings.SetXML; when it
				' is absent, the constructor's defaults stay: disabled, the system temp path and
				' Normal priority.
				Dim section As XElement = xDoc.Root.Descendants(XName.Get("audioEditor")).FirstOrDefault
				If section IsNot Nothing Then .SetXML(section)
			End With


			'*** On-Air Control
			With OnAirControl
				' Nothing as the default gives the enum's zero value for ControlMode when the
				' element is missing.
				.ControlMode = XmlFn.ReadSettingFromXml(xDoc, "./onAirControl/controlMode", _
																								Nothing)
				.LockLevel = XmlFn.ReadSettingFromXml(xDoc, "./onAirControl/lockLevel", _
																							MyriadDatabaseCore6.OnAirControl.LockLevelEnum.None)
				.TakeAtLogStart = XmlFn.ReadSettingFromXml(xDoc, "./onAirControl/takeAtLogStart", _
																										True)

			End With


			'Logging settings
			With Logging
				.LogGoPressesInDirectory = XmlFn.ReadSettingFromXml(xDoc, "./logging/logGoPressesInDirectory", False)
			End With

			'Directory login settings
			With Directory
				.AttemptAutoLoginOnStartup = XmlFn.ReadSettingFromXml(xDoc, "./directory/attemptAutoLoginOnStartup", False)
				.RememberLastLoginName = XmlFn.ReadSettingFromXml(xDoc, "./directory/rememberLastLoginName", True)
				.AllowCustomisation = XmlFn.ReadSettingFromXml(xDoc, "./directory/allowCustomisation", True)
			End With


			'*** Connection / Service settings ***
			With Connections
				' These three use their current values as defaults, so on a fresh instance a
				' missing element keeps 2 minutes, 10 seconds and Off from the field initialisers.
				.SubscriberTimeout = XmlFn.ReadSettingFromXml(xDoc, "./connections/subscriberTimeout", .SubscriberTimeout)
				.ServerMessageTimeout = XmlFn.ReadSettingFromXml(xDoc, "./connections/serverMessageTimeout", .ServerMessageTimeout)
				.ServiceLoggingLevel = XmlFn.ReadSettingFromXml(xDoc, "./connections/serviceLoggingLevel", .ServiceLoggingLevel)

				.XKeysSupportEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/XKeysSupportEnabled", False)
				.XKeysAllowOperationWhenLoggedOut = XmlFn.ReadSettingFromXml(xDoc, "./connections/XKeysAllowOperationWhenLoggedOut", False)
				.XKeysButtonSafetyMode = XmlFn.ReadSettingFromXml(xDoc, "./connections/XKeysButtonSafetyMode", ButtonsSafetyModeEnum.Normal)
				.XKeysShowEmptyFavourites = XmlFn.ReadSettingFromXml(xDoc, "./connections/XKeysShowEmptyFavourites", False)

				.MidiControllerSupportEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/MidiControllerSupportEnabled", False)
				' MidiControllerDeviceTypeEnum starts at 1, so the default names its first member
				' explicitly rather than relying on zero.
				.MidiControllerDeviceType = XmlFn.ReadSettingFromXml(xDoc, "./connections/MidiControllerDeviceType", ConnectionSettings.MidiControllerDeviceTypeEnum.KorgNanoKontrol2)

				.CmdProcessorTcpListenerEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorTcpListenerEnabled", False)
				' The defaults 6950 for TCP and 6959 for UDP match the ConnectionSettings field
				' initialisers, so a missing element and a fresh instance agree.
				.CmdProcessorTcpListenerPort = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorTcpListenerPort", 6950)
				.CmdProcessorUdpListenerEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorUdpListenerEnabled", False)
				.CmdProcessorUdpListenerPort = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorUdpListenerPort", 6959)
				.CmdProcessorSerialPortEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorSerialPortEnabled", False)
				.CmdProcessorSerialPort = XmlFn.ReadSettingFromXml(xDoc, "./connections/cmdProcessorSerialPort", "COM1")

				.ServiceHostHttpEnabled = XmlFn.ReadSettingFromXml(xDoc, "./connections/serviceHostHttpEnabled", False)
				' The HTTP port is set to 9180 on every load and SaveProfile does not write it, so
				' any other value assigned to ServiceHostHttpPort lasts only until the next
				' LoadProfile.
				.ServiceHostHttpPort = 9180 '** Setting value directly instead of loading from XML. 
				' CStr(Nothing) makes the default a null String, so a missing engineReference
				' leaves EngineReference as Nothing rather than empty.
				.EngineReference = XmlFn.ReadSettingFromXml(xDoc, "./connections/engineReference", CStr(Nothing))
				' Read before the write flag: setting RequireOpenApiReadKey to True forces
				' RequireOpenApiWriteKey to True in its setter, and the write flag read next then
				' sets the stored value, so a stored pair of read True and write False survives
				' the load.
				.RequireOpenApiReadKey = XmlFn.ReadSettingFromXml(xDoc, "./connections/requireOpenApiReadKey", True)
				' A missing key defaults to the ChangeMeApiKeyText resource followed by
				' GetMD5CheckSum of the machine name, the same expression as the field
				' initialisers, so the default differs between machines while the read and write
				' defaults match.
				.OpenApiReadKey = XmlFn.ReadSettingFromXml(xDoc, "./connections/openApiReadKey", _
																									 My.Resources.PlayoutStringResources.ChangeMeApiKeyText & _
																									 GetMD5CheckSum(Environment.MachineName))
				.RequireOpenApiWriteKey = XmlFn.ReadSettingFromXml(xDoc, "./connections/requireOpenApiWriteKey", True)
				.OpenApiWriteKey = XmlFn.ReadSettingFromXml(xDoc, "./connections/openApiWriteKey", _
																									 My.Resources.PlayoutStringResources.ChangeMeApiKeyText & _
																									 GetMD5CheckSum(Environment.MachineName))

				.ShowAnywhereConnectionCount = XmlFn.ReadSettingFromXml(xDoc, "./connections/showAnywhereConnectionCount", True)
			End With


			'*** Software updates ***
			Dim temp2 As String = XmlFn.ReadSettingFromXml(xDoc, "./updates/settings", CStr(Nothing))
			' The updates settings are a JSON string kept in the file. Any non-empty value marks
			' Updates as configured, even if deserialising it then fails, in which case
			' Updates.Settings keeps its previous object.
			If temp2 > "" Then
				Updates.IsSettingsConfigured = True
				Try
					' Json.NET builds a new UpdatesSettings object from the string, and that
					' object replaces Updates.Settings.
					Updates.Settings = JsonConvert.DeserializeObject(Of UpdatesSettings)(temp2)
				Catch ex As Exception
				End Try
			End If


			' Derived classes read their own elements here, after every base section is in place;
			' the hook's result is ignored and the load still reports True.
			LoadSettingsFromXML(xDoc)
			Return True
		End If


		' No settings file, even after the legacy copy: start from a fresh Guid and startup values
		' that prompt for the station and do not open a database automatically.
		Guid = System.Guid.NewGuid()

		Startup.AutoOpenDatabase = False
		Startup.InitialDatabase = ""
		Startup.AutoOpenStation = OpenOnStartupEnum.Prompt
		Startup.InitialStationId = 0

		' Only a True result from LoadLegacyProfile triggers SaveProfile, which then creates the
		' current file, so on later loads the file branch above is taken and the import does not
		' repeat.
		If allowLegacyImport Then
			___BRDebug.Append("Loading legacy profile", DebugMode.Information, DebugIndent.None)

			'If we fail to load profile settings from XML then attempt legacy import.
			'We will save the profile under the new filename, even if the legacy import is partial
			If LoadLegacyProfile(profileName) Then SaveProfile()
		End If

		Return True
	End Function
	''' <summary>
	''' Overridable hook for derived classes, called once at the end of a successful file read with
	''' the parsed document; the base version reads nothing.
	''' </summary>
	Protected Overridable Function LoadSettingsFromXML(xDoc As XDocument) As Boolean
		Return True
	End Function


	''' <summary>
	''' Writes the current settings to _SettingsFilename and returns False when no profile name has
	''' set that filename or when the write fails. It starts from the file already on disk, so
	''' elements this class does not manage are kept. Each known section is found or created and
	''' emptied before it is refilled, so stale children inside it never remain.
	''' </summary>
	Public Function SaveProfile() As Boolean
		If _SettingsFilename = "" Then Return False

		'Load in any existing XDocument to retain settings not otherwise overriden
		Dim xDoc As XDocument = Nothing
		If File.Exists(_SettingsFilename) Then
			Try
				Using fStream As FileStream = File.Open(_SettingsFilename, FileMode.Open, _
																								FileAccess.Read, _
																								FileShare.Read Or FileShare.Write Or FileShare.Delete)
					xDoc = XDocument.Load(fStream)
				End Using
			Catch ex As Exception
			End Try
		End If

		' An absent or unreadable file starts a new document with a playoutSettings root. The
		' current Guid is written only here, so an existing file keeps whatever guid element it
		' already has.
		If xDoc Is Nothing Then
			xDoc = New XDocument
			xDoc.Add(New XElement("playoutSettings",
														New XElement("guid", Guid)))
		End If

		Dim xRoot As XElement = xDoc.Root


		'*** Multi-station mode ***
		With Me.MultiStation
			' RemoveAll clears both the child elements and the attributes of the section before it
			' is refilled; the same pattern repeats for every section below.
			Dim xSect As XElement = XmlFn.GetOrCreateElement(xRoot, "multiStation")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(MultiStationEnabled, _
																		"enabled"))

			' Each station becomes a station element with its StationId as the id attribute and a
			' mediaEngineMode child, the shape the loop in LoadProfile reads back; stations are
			' written in collection order.
			For Each xStation In (From s In .Stations _
															Select <station id=<%= s.StationId %>><%= XmlFn.ToXElement(s.MediaEngineMode, "mediaEngineMode") %></station>).ToList
				xSect.Add(xStation)
			Next
		End With


		'*** Startup settings ***
		With Startup
			Dim xSect As XElement = _
				XmlFn.GetOrCreateElement(xRoot, "startup")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(.AutoOpenDatabase, "autoOpenDatabase"))
			xSect.Add(XmlFn.ToXElement(.InitialDatabase, "initialDatabase"))
			xSect.Add(XmlFn.ToXElement(.AutoOpenStation, "autoOpenStation"))
			xSect.Add(XmlFn.ToXElement(.InitialStationId, "initialStationId"))
			xSect.Add(XmlFn.ToXElement(.UseFirstScreen, "useFirstScreen"))
			xSect.Add(XmlFn.ToXElement(.FirstScreen, "firstScreen"))
			xSect.Add(XmlFn.ToXElement(.UseNumberOfScreens, "useNumberOfScreens"))
			xSect.Add(XmlFn.ToXElement(.NumberOfScreens, "numberOfScreens"))
		End With


		'*** Keyboard settings ***
		With Keyboard
			Dim xSect As XElement = _
					XmlFn.GetOrCreateElement(xRoot, "keyboard")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(.UseLegacyPlayerShortcuts, "useLegacyPlayerShortcuts"))
		End With


		With AudioEditor
			Dim xSect As XElement = _
				XmlFn.GetOrCreateElement(xRoot, "audioEditor")
			xSect.RemoveAll()
			' Fills the section from the XML built by MediaEditorSettings.GetXML, the counterpart
			' of SetXML in LoadProfile.
			xSect.Add(_AudioEditor.GetXML.Descendants)
		End With


		'*** On-Air Control
		With OnAirControl
			Dim xSect As XElement = _
					XmlFn.GetOrCreateElement(xRoot, "onAirControl")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(.ControlMode, "controlMode"))
			xSect.Add(XmlFn.ToXElement(.LockLevel, "lockLevel"))
			xSect.Add(XmlFn.ToXElement(.TakeAtLogStart, "takeAtLogStart"))
		End With


		'Logging settings
		With Logging
			Dim xSect As XElement = _
							XmlFn.GetOrCreateElement(xRoot, "logging")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(.LogGoPressesInDirectory, "logGoPressesInDirectory"))
		End With

		'Directory login settings
		With Directory
			Dim xSect As XElement = XmlFn.GetOrCreateElement(xRoot, "directory")
			xSect.RemoveAll()
			xSect.Add(XmlFn.ToXElement(.AttemptAutoLoginOnStartup, "attemptAutoLoginOnStartup"))
			xSect.Add(XmlFn.ToXElement(.RememberLastLoginName, "rememberLastLoginName"))
			xSect.Add(XmlFn.ToXElement(.AllowCustomisation, "allowCustomisation"))
		End With


		'*** Connection / Service settings ***
		With Connections
			Dim xSect As XElement = _
				XmlFn.GetOrCreateElement(xRoot, "connections")
			xSect.RemoveAll()

			' Elements are matched by name when read, so their order here need not follow
			' LoadProfile; ServiceHostHttpPort is not written because LoadProfile always sets
			' 9180.
			xSect.Add(XmlFn.ToXElement(.SubscriberTimeout, "subscriberTimeout"))
			xSect.Add(XmlFn.ToXElement(.ServerMessageTimeout, "serverMessageTimeout"))
			xSect.Add(XmlFn.ToXElement(.ServiceLoggingLevel, "serviceLoggingLevel"))

			xSect.Add(XmlFn.ToXElement(.XKeysSupportEnabled, "XKeysSupportEnabled"))
			xSect.Add(XmlFn.ToXElement(.XKeysAllowOperationWhenLoggedOut, "XKeysAllowOperationWhenLoggedOut"))
			xSect.Add(XmlFn.ToXElement(.XKeysButtonSafetyMode, "XKeysButtonSafetyMode"))
			xSect.Add(XmlFn.ToXElement(.XKeysShowEmptyFavourites, "XKeysShowEmptyFavourites"))

			xSect.Add(XmlFn.ToXElement(.MidiControllerSupportEnabled, "MidiControllerSupportEnabled"))
			xSect.Add(XmlFn.ToXElement(.MidiControllerDeviceType, "MidiControllerDeviceType"))

			xSect.Add(XmlFn.ToXElement(.CmdProcessorTcpListenerEnabled, "cmdProcessorTcpListenerEnabled"))
			xSect.Add(XmlFn.ToXElement(.CmdProcessorTcpListenerPort, "cmdProcessorTcpListenerPort"))
			xSect.Add(XmlFn.ToXElement(.CmdProcessorUdpListenerEnabled, "cmdProcessorUdpListenerEnabled"))
			xSect.Add(XmlFn.ToXElement(.CmdProcessorUdpListenerPort, "cmdProcessorUdpListenerPort"))
			xSect.Add(XmlFn.ToXElement(.CmdProcessorSerialPortEnabled, "cmdProcessorSerialPortEnabled"))
			xSect.Add(XmlFn.ToXElement(.CmdProcessorSerialPort, "cmdProcessorSerialPort"))

			xSect.Add(XmlFn.ToXElement(.ServiceHostHttpEnabled, "serviceHostHttpEnabled"))
			xSect.Add(XmlFn.ToXElement(.ShowAnywhereConnectionCount, "showAnywhereConnectionCount"))
			xSect.Add(XmlFn.ToXElement(.EngineReference, "engineReference"))
			xSect.Add(XmlFn.ToXElement(.RequireOpenApiReadKey, "requireOpenApiReadKey"))
			xSect.Add(XmlFn.ToXElement(.OpenApiReadKey, "openApiReadKey"))
			xSect.Add(XmlFn.ToXElement(.RequireOpenApiWriteKey, "requireOpenApiWriteKey"))
			xSect.Add(XmlFn.ToXElement(.OpenApiWriteKey, "openApiWriteKey"))
		End With


		'.Updates is also in a readonly state as the Updates module must manage any changes, but we need to keep
		'the settings for writing.
		If Updates IsNot Nothing Then
			' The updates settings are stored as JSON inside a CDATA section; IgnoreAndPopulate
			' leaves properties at their default values out of the JSON, and deserialising later
			' fills those defaults back in.
			Dim xSect2 As XElement = XmlFn.GetOrCreateElement(xRoot, "updates")
			xSect2.RemoveAll()
			xSect2.Add(XmlFn.ToXElementCData(JsonConvert.SerializeObject(Updates.Settings, New JsonSerializerSettings With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate}), _
		                                   "settings"))
		End If

		' Derived classes receive the root after every base section is written, just before the
		' file is saved.
		StoreSettingsIntoXML(xRoot)

		Try
			' Saves the root element to the settings path; only a successful write marks Updates
			' as configured and returns True.
			xRoot.Save(_SettingsFilename)
			Updates.IsSettingsConfigured = True
			Return True
		Catch ex As Exception
			' A failure is reported with the filename through ___BRDebug.ReportError and gives
			' False; there is no retry.
			___BRDebug.ReportError(String.Format(My.Resources.PlayoutStringResources.SavingPlayoutSettingsErrorText, _SettingsFilename), _
														ex, False)
			Return False
		End Try
	End Function
	''' <summary>
	''' Overridable hook for derived classes, given the root element just before the file is
	''' written; the base version adds nothing and SaveProfile ignores its result.
	''' </summary>
	Protected Overridable Function StoreSettingsIntoXML(xml As XElement) As Boolean
		Return True
	End Function


	''' <summary>
	''' Imports audio editor settings from an older per-profile registry tree under
	''' HKEY_LOCAL_MACHINE; a True result tells LoadProfile to save the profile in the current
	''' format. Only the AudioEditor section is touched, and any value absent from the registry
	''' falls back to what that section already holds.
	''' </summary>
	Public Overridable Function LoadLegacyProfile(profile As String) As Boolean
		Dim legacyPath As String = "SOFTWARE\PrinoVik\AudioSettings\Profiles\" & profile

		' An empty profile name imports nothing and returns False, so LoadProfile saves no file.
		If profile = "" Then Return False
		If BRRegistry.KeyExists(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, legacyPath) >= 0 Then
			Return False
		End If

		With AudioEditor

			.EditorFilename = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, _
														legacyPath & "\AudioEditor", _
														"ExternalFilename", _
														.EditorFilename)
			' The editor is enabled only when a filename is present; an empty or missing
			' ExternalFilename leaves it disabled.
			.IsEnabled = (.EditorFilename > "")

			' Cleared first so that a missing TemporaryPath reads back as empty rather than as the
			' constructor's system temp path, which lets the flag below tell a configured path
			' from none.
			.TemporaryFilesPath = ""
			.TemporaryFilesPath = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, _
																								legacyPath & "\AudioEditor", _
																								"TemporaryPath", _
																								.TemporaryFilesPath)
			'Clean path up - don't allow trailing "\"
			Do While .TemporaryFilesPath.EndsWith("\")
				' Removes every trailing backslash in turn: "D:\Temp\\" becomes "D:\Temp", and a
				' lone "\" becomes empty.
				.TemporaryFilesPath = .TemporaryFilesPath.Remove(.TemporaryFilesPath.Length - 1)
			Loop
			.UseTemporaryFilesPath = (.TemporaryFilesPath > "")
			' With no configured path, the flag stays False but the path is still filled with the
			' system temp directory, so it is never left empty.
			If .TemporaryFilesPath = "" Then .TemporaryFilesPath = IO.Path.GetTempPath

			' Legacy priority code, 2 when absent; it is mapped below unless RunAtIdleSpeed
			' overrides it.
			Dim editPriority As Integer = _
				BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, _
																							legacyPath & "\AudioEditor", _
																							"Priority", 2)
			' A non-zero RunAtIdleSpeed wins over the Priority value and forces Idle.
			If BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, _
																									legacyPath & "\AudioEditor", _
																									"RunAtIdleSpeed", 0) <> 0 Then
				.PriorityClass = ProcessPriorityEnum.Idle
			Else
				' Maps the stored code: 0 gives Idle, 1 BelowNormal, 2 Normal and 5 to 8
				' AboveNormal, while 3, 4, values above 8 and other unmatched numbers fall to
				' Normal. For example, a stored 6 gives AboveNormal.
				Select Case editPriority
					Case 0
						.PriorityClass = ProcessPriorityEnum.Idle
					Case 1
						.PriorityClass = ProcessPriorityEnum.BelowNormal
					Case 2, -1
						.PriorityClass = ProcessPriorityEnum.Normal
					Case 5 To 8
						.PriorityClass = ProcessPriorityEnum.AboveNormal
					Case -1
						.PriorityClass = ProcessPriorityEnum.High
					Case Else
						.PriorityClass = ProcessPriorityEnum.Normal
				End Select
			End If
		End With

		' Reached whenever the checks at the top pass, even if every registry value was missing
		' and only defaults were applied.
		Return True
	End Function

#End Region


	''' <summary>
	''' Sets a fresh Guid and the audio editor defaults: disabled, not using its own temp path but
	''' pointing at the system temp directory, Normal priority, and an empty rather than null editor
	''' filename.
	''' </summary>
	Public Sub New()
		Dim licenseChecker As New PlayoutCoreLicenseChecker()

		Guid = System.Guid.NewGuid


		With _AudioEditor
			.UseTemporaryFilesPath = False
			.TemporaryFilesPath = IO.Path.GetTempPath
			.IsEnabled = False
			If .EditorFilename Is Nothing Then .EditorFilename = ""
			.PriorityClass = ProcessPriorityEnum.Normal
		End With
	End Sub
	''' <summary>
	''' The only way to set SoftwareType from outside, since its setter is private. It must be set
	''' here because the ProfileName setter and GetSettingsFilename use it to pick the registry key
	''' and the file name; the parameterless constructor leaves it Undefined.
	''' </summary>
	Public Sub New(softwareType As LocationInfo.SoftwareTypeEnum)
		Me.New()
		Me.SoftwareType = softwareType
	End Sub


#Region "Code that should be ported to new layout"

	Private _SoftwareType As GaldeLio.MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum = _
			GaldeLio.MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum.Undefined
	Public Property SoftwareType As GaldeLio.MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum
		Get
			Return _SoftwareType
		End Get
		Private Set(value As GaldeLio.MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum)
			If Me._SoftwareType.Equals(value) Then Return

			Me._SoftwareType = value
			Me.NotifyPropertyChanged("SoftwareType")
		End Set
	End Property


	Private _ProfileName As String
	Public Property ProfileName As String
		Get
			Return _ProfileName
		End Get
		Set(value As String)
			' The key and filename are recomputed only when the name changes, so assigning the
			' same name again does nothing; when there is no previous name, any value is taken,
			' including Nothing.
			If _ProfileName Is Nothing OrElse Not _ProfileName.Equals(value) Then
				_ProfileName = value
				NotifyPropertyChanged("ProfileName")

				' For example, profile "Studio1" under Scheduling gives
				' "SOFTWARE\GaldeLio\Profiles\Studio1\Myriad v6\Schedule". Any type other than
				' PlayoutEngine or Scheduling uses "\Playout".
				Select Case _SoftwareType
					Case MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum.PlayoutEngine
						_HkcuRegistryKey = "SOFTWARE\GaldeLio\Profiles\" & _ProfileName & "\Myriad v6\PlayoutEngine"
					Case MyriadDatabaseCore6.LocationInfo.SoftwareTypeEnum.Scheduling
						_HkcuRegistryKey = "SOFTWARE\GaldeLio\Profiles\" & _ProfileName & "\Myriad v6\Schedule"
					Case Else
						_HkcuRegistryKey = "SOFTWARE\GaldeLio\Profiles\" & _ProfileName & "\Myriad v6\Playout"
				End Select

				' The settings filename always points at the v6 location; only LoadProfile's
				' import step asks for the v5 one.
				_SettingsFilename = GetSettingsFilename(_ProfileName, _
																								MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v6)
			End If
		End Set
	End Property
	''' <summary>
	''' Picks the file in the profile's local-files directory for the given version according to the
	''' software type. For example, a PlayoutEngine profile gives PlayoutEngineSettings.xml for v5
	''' and PlayoutDaemonSettings.xml for any other version, Scheduling gives ScheduleSettings.xml,
	''' and Undefined or any other type gives PlayoutSettings.xml.
	''' </summary>
	Private Function GetSettingsFilename(profileName As String, _
																			 version As MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum) As String
		Select Case SoftwareType
			Case LocationInfo.SoftwareTypeEnum.PlayoutEngine
				If version = MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.v5 Then _
								Return MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, version) & _
											 "\PlayoutEngineSettings.xml" Else _
										 Return MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, version) & _
										 "\PlayoutDaemonSettings.xml"
			Case LocationInfo.SoftwareTypeEnum.Scheduling
				Return MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, version) & _
				 "\ScheduleSettings.xml"
			Case Else
				Return MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, version) & _
											 "\PlayoutSettings.xml"
		End Select
	End Function
	''' <summary>
	''' Returns the path set by the ProfileName setter; it is empty until a profile name is
	''' assigned, and SaveProfile refuses to write while it is empty.
	''' </summary>
	Public Function GetSettingsFilename() As String
		Return _SettingsFilename
	End Function
	''' <summary>
	''' Both fields are filled by the ProfileName setter and stay empty before it runs; they are
	''' protected so derived classes can use the same key and file.
	''' </summary>
	Protected _HkcuRegistryKey As String = ""
	Protected _SettingsFilename As String = ""
	''' <summary>
	''' Not kept in the XML file: every get and set goes straight to the per-profile key in
	''' HKEY_CURRENT_USER, so the value persists without SaveProfile, and a read with nothing stored
	''' gives an empty string.
	''' </summary>
	Public Property LastDatabase As String
		Get
			Return BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																					 _HkcuRegistryKey, _
																					 "LastDatabase", "")
		End Get
		Set(value As String)
			BRRegistry.WriteString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
													 _HkcuRegistryKey, _
													 "LastDatabase", value, "")
		End Set
	End Property

	''' <summary>
	''' Stored in the registry the same way as LastDatabase, as a DWORD that reads 0 when absent.
	''' </summary>
	Public Property LastStationId As Integer
		Get
			Return BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																				_HkcuRegistryKey, _
																				"LastStationId", 0)
		End Get
		Set(value As Integer)
			BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
													 _HkcuRegistryKey, _
													 "LastStationId", value, 0)
		End Set
	End Property


	''' <summary>
	''' Each section is a read-only property, so its instance stays the same for the life of this
	''' object and LoadProfile fills it in place; a listener attached before loading receives change
	''' events for the loaded values.
	''' </summary>
	Public ReadOnly Property Startup As StartupSettings = New StartupSettings
	''' <summary>
	''' Startup choices about opening a database and a station and about screens; each setter raises
	''' PropertyChanged only when the value changes.
	''' </summary>
	Public Class StartupSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
			Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		''' <summary>
		''' Initialised to True here, but both LoadProfile paths overwrite it, with False when it is
		''' missing from the file or the profile is new, and turning multi-station on forces it back
		''' to True.
		''' </summary>
		Private _AutoOpenDatabase As Boolean = True
		Public Property AutoOpenDatabase As Boolean
			Get
				Return _AutoOpenDatabase
			End Get
			Set(value As Boolean)
				If _AutoOpenDatabase.Equals(value) Then Return

				_AutoOpenDatabase = value
				NotifyPropertyChanged("AutoOpenDatabase")
			End Set
		End Property


		Private _InitialDatabase As String = ""
		Public Property InitialDatabase As String
			Get
				Return _InitialDatabase
			End Get
			Set(value As String)
				' A null current value always leads to assignment; otherwise String.Equals
				' compares case-sensitively, so a change of letter case alone counts as a change.
				If _InitialDatabase Is Nothing OrElse Not _InitialDatabase.Equals(value) Then
					_InitialDatabase = value
					NotifyPropertyChanged("InitialDatabase")
				End If
			End Set
		End Property

		''' <summary>
		''' Initialised to Always, which LoadProfile also uses for a file that lacks the element; a
		''' profile with no file is set to Prompt instead.
		''' </summary>
		Private _AutoOpenStation As OpenOnStartupEnum = OpenOnStartupEnum.Always
		Public Property AutoOpenStation As OpenOnStartupEnum
			Get
				Return _AutoOpenStation
			End Get
			Set(value As OpenOnStartupEnum)
				If _AutoOpenStation.Equals(value) Then Return

				_AutoOpenStation = value
				NotifyPropertyChanged("AutoOpenStation")
			End Set
		End Property
		Private _InitialStationId As Integer = 0
		Public Property InitialStationId As Integer
			Get
				Return _InitialStationId
			End Get
			Set(value As Integer)
				If _InitialStationId.Equals(value) Then Return
				_InitialStationId = value
				NotifyPropertyChanged("InitialStationId")
			End Set
		End Property
		Private _UseNumberOfScreens As Boolean = False
		Public Property UseNumberOfScreens As Boolean
			Get
				Return _UseNumberOfScreens
			End Get
			Set(value As Boolean)
				If _UseNumberOfScreens.Equals(value) Then Return
				_UseNumberOfScreens = value
				NotifyPropertyChanged("UseNumberOfScreens")
			End Set
		End Property
		Private _NumberOfScreens As Integer = 2
		Public Property NumberOfScreens As Integer
			Get
				Return _NumberOfScreens
			End Get
			Set(value As Integer)
				If _NumberOfScreens.Equals(value) Then Return
				_NumberOfScreens = value
				NotifyPropertyChanged("NumberOfScreens")
			End Set
		End Property

		Private _UseFirstScreen As Boolean = False
		Public Property UseFirstScreen As Boolean
			Get
				Return _UseFirstScreen
			End Get
			Set(value As Boolean)
				If _UseFirstScreen.Equals(value) Then Return
				_UseFirstScreen = value
				NotifyPropertyChanged("UseFirstScreen")
			End Set
		End Property
		Private _FirstScreen As Integer = 1
		Public Property FirstScreen As Integer
			Get
				Return _FirstScreen
			End Get
			Set(value As Integer)
				If _FirstScreen.Equals(value) Then Return
				_FirstScreen = value
				NotifyPropertyChanged("FirstScreen")
			End Set
		End Property
	End Class


	Private _MultiStationEnabled As Boolean = False
	Public Property MultiStationEnabled As Boolean
		Get
			Return _MultiStationEnabled
		End Get
		Set(value As Boolean)
			If Me._MultiStationEnabled.Equals(value) Then Return

			Me._MultiStationEnabled = value
			' Turning multi-station on also turns Startup.AutoOpenDatabase on, and turning it off
			' leaves that setting alone; Startup raises its own change event for it, separate from
			' this object's event.
			If _MultiStationEnabled Then Startup.AutoOpenDatabase = True

			Me.NotifyPropertyChanged("MultiStationEnabled")
		End Set
	End Property
	''' <summary>
	''' Holds the per-station entries. The collection instance never changes, so observers of
	''' Stations see additions made by LoadProfile and edits made elsewhere, and SaveProfile writes
	''' whatever it holds.
	''' </summary>
	Public Class MultiStationModeSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
			Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		Private _Stations As New ObjectModel.ObservableCollection(Of MultiStationSettings)
		Public ReadOnly Property Stations As ObjectModel.ObservableCollection(Of MultiStationSettings)
			Get
				Return _Stations
			End Get
		End Property
	End Class
	Public ReadOnly Property MultiStation As MultiStationModeSettings = New MultiStationModeSettings


	Public Class KeyboardSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
				Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		Private _UseLegacyPlayerShortcuts As Boolean
		Public Property UseLegacyPlayerShortcuts As Boolean
			Get
				Return _UseLegacyPlayerShortcuts
			End Get
			Set(value As Boolean)
				If _UseLegacyPlayerShortcuts.Equals(value) Then Return

				_UseLegacyPlayerShortcuts = value
				Me.NotifyPropertyChanged("UseLegacyPlayerShortcuts")
			End Set
		End Property
	End Class
	Public ReadOnly Property Keyboard As KeyboardSettings = New KeyboardSettings


	''' <summary>
	''' ControlMode and LockLevel start at their None members and TakeAtLogStart at True; the last
	''' two match LoadProfile's defaults for a missing element.
	''' </summary>
	Public Class OnAirControlSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
				Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		Private _ControlMode As MyriadDatabaseCore6.OnAirControl.ControlModeEnum = MyriadDatabaseCore6.OnAirControl.ControlModeEnum.None
		Public Property ControlMode As MyriadDatabaseCore6.OnAirControl.ControlModeEnum
			Get
				Return _ControlMode
			End Get
			Set(value As MyriadDatabaseCore6.OnAirControl.ControlModeEnum)
				If Me._ControlMode.Equals(value) Then Return

				Me._ControlMode = value
				Me.NotifyPropertyChanged("ControlMode")
			End Set
		End Property

		Private _LockLevel As MyriadDatabaseCore6.OnAirControl.LockLevelEnum = MyriadDatabaseCore6.OnAirControl.LockLevelEnum.None
		Public Property LockLevel As MyriadDatabaseCore6.OnAirControl.LockLevelEnum
			Get
				Return _LockLevel
			End Get
			Set(value As MyriadDatabaseCore6.OnAirControl.LockLevelEnum)
				If Me._LockLevel.Equals(value) Then Return

				Me._LockLevel = value
				Me.NotifyPropertyChanged("LockLevel")
			End Set
		End Property

		Private _TakeAtLogStart As Boolean = True
		Public Property TakeAtLogStart As Boolean
			Get
				Return _TakeAtLogStart
			End Get
			Set(value As Boolean)
				If _TakeAtLogStart.Equals(value) Then Return

				_TakeAtLogStart = value
				Me.NotifyPropertyChanged("TakeAtLogStart")
			End Set
		End Property

	End Class
	Public ReadOnly Property OnAirControl As OnAirControlSettings = New OnAirControlSettings


	''' <summary>
	''' Configured by the constructor and LoadLegacyProfile, and saved and restored through its own
	''' GetXML and SetXML.
	''' </summary>
	Public ReadOnly Property AudioEditor As MediaEditorSettings = New MediaEditorSettings


	''' <summary>
	''' Control-surface, command-listener, HTTP service and API key settings. Every setter raises
	''' PropertyChanged only on a real change, and two also keep related values in step: the
	''' read-key flag turns the write-key flag on, and the port setter also announces the URL
	''' derived from it.
	''' </summary>
	Public Class ConnectionSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
				Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		Private _ServiceLoggingLevel As LoggingLevelEnum = LoggingLevelEnum.Off
		Public Property ServiceLoggingLevel As LoggingLevelEnum
			Get
				Return _ServiceLoggingLevel
			End Get
			Set(value As LoggingLevelEnum)
				If _ServiceLoggingLevel.Equals(value) Then Return

				_ServiceLoggingLevel = value
				Me.NotifyPropertyChanged("ServiceLoggingLevel")
			End Set
		End Property

		Private _XKeysSupportEnabled As Boolean
		Public Property XKeysSupportEnabled As Boolean
			Get
				Return _XKeysSupportEnabled
			End Get
			Set(value As Boolean)
				If _XKeysSupportEnabled.Equals(value) Then Return

				_XKeysSupportEnabled = value
				Me.NotifyPropertyChanged("XKeysSupportEnabled")
			End Set
		End Property

		Private _XKeysAllowOperationWhenLoggedOut As Boolean
		Public Property XKeysAllowOperationWhenLoggedOut As Boolean
			Get
				Return _XKeysAllowOperationWhenLoggedOut
			End Get
			Set(value As Boolean)
				If _XKeysAllowOperationWhenLoggedOut.Equals(value) Then Return

				_XKeysAllowOperationWhenLoggedOut = value
				Me.NotifyPropertyChanged("XKeysAllowOperationWhenLoggedOut")
			End Set
		End Property

		Private _XKeysButtonSafetyMode As ButtonsSafetyModeEnum
		Public Property XKeysButtonSafetyMode As ButtonsSafetyModeEnum
			Get
				Return _XKeysButtonSafetyMode
			End Get
			Set(value As ButtonsSafetyModeEnum)
				If _XKeysButtonSafetyMode.Equals(value) Then Return

				_XKeysButtonSafetyMode = value
				Me.NotifyPropertyChanged("XKeysButtonSafetyMode")
			End Set
		End Property

		Private _XKeysShowEmptyFavourites As Boolean
		Public Property XKeysShowEmptyFavourites As Boolean
			Get
				Return _XKeysShowEmptyFavourites
			End Get
			Set(value As Boolean)
				If _XKeysShowEmptyFavourites.Equals(value) Then Return

				_XKeysShowEmptyFavourites = value
				Me.NotifyPropertyChanged("XKeysShowEmptyFavourites")
			End Set
		End Property

		Private _MidiControllerSupportEnabled As Boolean
		Public Property MidiControllerSupportEnabled As Boolean
			Get
				Return _MidiControllerSupportEnabled
			End Get
			Set(value As Boolean)
				If _MidiControllerSupportEnabled.Equals(value) Then Return
				_MidiControllerSupportEnabled = value
				Me.NotifyPropertyChanged("MidiControllerSupportEnabled")
			End Set
		End Property

		''' <summary>
		''' Values start at 1 and carry Description attributes holding display names; the field
		''' below names its default explicitly because 0 is not a member.
		''' </summary>
		Public Enum MidiControllerDeviceTypeEnum
			<ComponentModel.Description("KORG nanoKONTROL2")> KorgNanoKontrol2 = 1
			<ComponentModel.Description("Behringer X-TOUCH")> BehringerXTouch = 2
		End Enum
		Private _MidiControllerDeviceType As MidiControllerDeviceTypeEnum = MidiControllerDeviceTypeEnum.KorgNanoKontrol2
		Public Property MidiControllerDeviceType As MidiControllerDeviceTypeEnum
			Get
				Return _MidiControllerDeviceType
			End Get
			Set(value As MidiControllerDeviceTypeEnum)
				If _MidiControllerDeviceType.Equals(value) Then Return

				_MidiControllerDeviceType = value
				Me.NotifyPropertyChanged("MidiControllerDeviceType")
			End Set
		End Property

		Private _CmdProcessorTcpListenerEnabled As Boolean = False
		Public Property CmdProcessorTcpListenerEnabled As Boolean
			Get
				Return _CmdProcessorTcpListenerEnabled
			End Get
			Set(value As Boolean)
				If _CmdProcessorTcpListenerEnabled.Equals(value) Then Return

				_CmdProcessorTcpListenerEnabled = value
				Me.NotifyPropertyChanged("CmdProcessorTcpListenerEnabled")
			End Set
		End Property

		Private _CmdProcessorTcpListenerPort As Integer = 6950
		Public Property CmdProcessorTcpListenerPort As Integer
			Get
				Return _CmdProcessorTcpListenerPort
			End Get
			Set(value As Integer)
				If _CmdProcessorTcpListenerPort.Equals(value) Then Return

				_CmdProcessorTcpListenerPort = value
				Me.NotifyPropertyChanged("CmdProcessorTcpListenerPort")
			End Set
		End Property

		Private _CmdProcessorUdpListenerEnabled As Boolean = False
		Public Property CmdProcessorUdpListenerEnabled As Boolean
			Get
				Return _CmdProcessorUdpListenerEnabled
			End Get
			Set(value As Boolean)
				If _CmdProcessorUdpListenerEnabled.Equals(value) Then Return
				_CmdProcessorUdpListenerEnabled = value
				Me.NotifyPropertyChanged("CmdProcessorUdpListenerEnabled")
			End Set
		End Property

		Private _CmdProcessorUdpListenerPort As Integer = 6959
		Public Property CmdProcessorUdpListenerPort As Integer
			Get
				Return _CmdProcessorUdpListenerPort
			End Get
			Set(value As Integer)
				If _CmdProcessorUdpListenerPort.Equals(value) Then Return

				_CmdProcessorUdpListenerPort = value
				Me.NotifyPropertyChanged("CmdProcessorUdpListenerPort")
			End Set
		End Property

		Private _CmdProcessorSerialPortEnabled As Boolean = False
		Public Property CmdProcessorSerialPortEnabled As Boolean
			Get
				Return _CmdProcessorSerialPortEnabled
			End Get
			Set(value As Boolean)
				If _CmdProcessorSerialPortEnabled.Equals(value) Then Return

				_CmdProcessorSerialPortEnabled = value
				Me.NotifyPropertyChanged("CmdProcessorSerialPortEnabled")
			End Set
		End Property

		Private _CmdProcessorSerialPort As String = "COM1"
		Public Property CmdProcessorSerialPort As String
			Get
				Return _CmdProcessorSerialPort
			End Get
			Set(value As String)
				If _CmdProcessorSerialPort Is Nothing OrElse Not _CmdProcessorSerialPort.Equals(value) Then
					_CmdProcessorSerialPort = value
					Me.NotifyPropertyChanged("CmdProcessorSerialPort")
				End If
			End Set
		End Property


		Private _ServiceHostHttpEnabled As Boolean = False
		Public Property ServiceHostHttpEnabled As Boolean
			Get
				Return _ServiceHostHttpEnabled
			End Get
			Set(value As Boolean)
				If _ServiceHostHttpEnabled.Equals(value) Then Return

				_ServiceHostHttpEnabled = value
				Me.NotifyPropertyChanged("ServiceHostHttpEnabled")
			End Set
		End Property
		''' <summary>
		''' Initialised to 9180, the same value LoadProfile assigns on every load.
		''' </summary>
		Private _ServiceHostHttpPort As Integer = 9180
		Public Property ServiceHostHttpPort As Integer
			Get
				Return _ServiceHostHttpPort
			End Get
			Set(value As Integer)
				If _ServiceHostHttpPort.Equals(value) Then Return
				_ServiceHostHttpPort = value
				Me.NotifyPropertyChanged("ServiceHostHttpPort")
				' OpenAPIHttpSwaggerUrl is built from this port, so listeners are told that it
				' changed too.
				Me.NotifyPropertyChanged("OpenAPIHttpSwaggerUrl")
			End Set
		End Property

		Private _EngineReference As String = Nothing
		Public Property EngineReference As String
			Get
				Return _EngineReference
			End Get
			Set(value As String)
				' Assigns whenever the current value is null or differs from the new one;
				' assigning null over a non-null value counts as a change because Equals(Nothing)
				' is False.
				If (_EngineReference Is Nothing AndAlso value IsNot Nothing) OrElse _
					 (_EngineReference Is Nothing OrElse Not _EngineReference.Equals(value)) Then

					_EngineReference = value
					NotifyPropertyChanged("EngineReference")
				End If
			End Set
		End Property

		Private _RequireOpenApiReadKey As Boolean = True
		Public Property RequireOpenApiReadKey As Boolean
			Get
				Return _RequireOpenApiReadKey
			End Get
			Set(value As Boolean)
				If _RequireOpenApiReadKey.Equals(value) Then Return
				_RequireOpenApiReadKey = value
				Me.NotifyPropertyChanged("RequireOpenApiReadKey")

				' Requiring a read key also requires a write key; clearing the read requirement
				' leaves the write requirement untouched, and RequireOpenApiWriteKey can still be
				' turned off afterwards.
				If _RequireOpenApiReadKey Then RequireOpenApiWriteKey = True
			End Set
		End Property
		''' <summary>
		''' The default is the ChangeMeApiKeyText resource followed by GetMD5CheckSum of
		''' Environment.MachineName, computed when the object is built; the write key uses the same
		''' expression, so both defaults are equal.
		''' </summary>
		Private _OpenApiReadKey As String = My.Resources.PlayoutStringResources.ChangeMeApiKeyText & _
																				GetMD5CheckSum(Environment.MachineName)
		Public Property OpenApiReadKey As String
			Get
				Return _OpenApiReadKey
			End Get
			Set(value As String)
				If _OpenApiReadKey Is Nothing OrElse Not _OpenApiReadKey.Equals(value) Then
					_OpenApiReadKey = value
					NotifyPropertyChanged("OpenApiReadKey")
				End If
			End Set
		End Property

		Private _RequireOpenApiWriteKey As Boolean = True
		Public Property RequireOpenApiWriteKey As Boolean
			Get
				Return _RequireOpenApiWriteKey
			End Get
			Set(value As Boolean)
				If _RequireOpenApiWriteKey.Equals(value) Then Return
				_RequireOpenApiWriteKey = value
				Me.NotifyPropertyChanged("RequireOpenApiWriteKey")
			End Set
		End Property
		Private _OpenApiWriteKey As String = My.Resources.PlayoutStringResources.ChangeMeApiKeyText & _
																			 GetMD5CheckSum(Environment.MachineName)
		Public Property OpenApiWriteKey As String
			Get
				Return _OpenApiWriteKey
			End Get
			Set(value As String)
				If _OpenApiWriteKey Is Nothing OrElse Not _OpenApiWriteKey.Equals(value) Then
					_OpenApiWriteKey = value
					NotifyPropertyChanged("OpenApiWriteKey")
				End If
			End Set
		End Property


		Private _ShowAnywhereConnectionCount As Boolean
		Public Property ShowAnywhereConnectionCount As Boolean
			Get
				Return _ShowAnywhereConnectionCount
			End Get
			Set(value As Boolean)
				If _ShowAnywhereConnectionCount.Equals(value) Then Return
				_ShowAnywhereConnectionCount = value
				Me.NotifyPropertyChanged("ShowAnywhereConnectionCount")
			End Set
		End Property


		''' <summary>
		''' Built on every read from the current port through ToInvariantString, so port 9180 gives
		''' a localhost address with :9180 before the fixed path; the property has no setter.
		''' </summary>
		Public ReadOnly Property OpenAPIHttpSwaggerUrl As String
			Get
				Return String.Format("http://localhost:{0}/BrMyriadPlayout/v6/swagger/", 
													ToInvariantString(_ServiceHostHttpPort))
			End Get
		End Property


		Private _InfoUrlHttpService As String = "http://support.example/MV5PHTTP"
		Public ReadOnly Property InfoUrlHttpService As String
			Get
				Return _InfoUrlHttpService
			End Get
		End Property


		''' <summary>
		''' The defaults of 2 minutes here and 10 seconds below survive a load when the file lacks
		''' them, because LoadProfile passes the current values as defaults.
		''' </summary>
		Private _SubscriberTimeout As TimeSpan = TimeSpan.FromMinutes(2)
		Public Property SubscriberTimeout As TimeSpan
			Get
				Return _SubscriberTimeout
			End Get
			Set(value As TimeSpan)
				If Not _SubscriberTimeout.Equals(value) Then
					_SubscriberTimeout = value
					NotifyPropertyChanged("SubscriberTimeout")
				End If
			End Set
		End Property
		Private _ServerMessageTimeout As TimeSpan = TimeSpan.FromSeconds(10)
		Public Property ServerMessageTimeout As TimeSpan
			Get
				Return _ServerMessageTimeout
			End Get
			Set(value As TimeSpan)
				If Not _ServerMessageTimeout.Equals(value) Then
					_ServerMessageTimeout = value
					NotifyPropertyChanged("ServerMessageTimeout")
				End If
			End Set
		End Property

	End Class
	Public ReadOnly Property Connections As ConnectionSettings = New ConnectionSettings


	''' <summary>
	''' Reads a DWORD from HKEY_LOCAL_MACHINE, not HKEY_CURRENT_USER, at the shared key plus
	''' "\Updates". A missing value gives 1, and CType accepts any number without checking that it
	''' is a defined member, so the nullable result always has a value.
	''' </summary>
	Public Shared Function GetLegacyUpdateSource() As LegacySoftwareUpdatesSourceEnum?
		Return CType(BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, _
																			SharedHkcuRegistryKey & "\Updates", _
																			"UpdateSource", 1), LegacySoftwareUpdatesSourceEnum)
	End Function
	''' <summary>
	''' LoadProfile and SaveProfile both set IsSettingsConfigured, but only Settings is persisted to
	''' the file, as JSON.
	''' </summary>
	Public ReadOnly Property Updates As MyriadUpdateSettings = New MyriadUpdateSettings


	''' <summary>
	''' Shared across profiles under the shared key in HKEY_CURRENT_USER. The getter gives Nothing
	''' when the value is missing or does not parse; the setter stores the date in the round-trip
	''' "o" format, and assigning Nothing deletes the value.
	''' </summary>
	Public Shared Property SuppressSupportExpiredWarningUntilUtc As DateTime?
		Get
			Dim result As DateTime
			Dim temp As String = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
																								 SharedHkcuRegistryKey, _
																								 "SuppressSupportExpiredWarningUntilUtc", "")
			If temp > "" AndAlso DateTime.TryParse(temp, result) Then
				Return result
			Else
				Return Nothing
			End If
		End Get
		Set(value As DateTime?)
			If value.HasValue Then
				BRRegistry.WriteString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
															 SharedHkcuRegistryKey, _
															 "SuppressSupportExpiredWarningUntilUtc", value.Value.ToString("o"), "")
				Return
			End If
			BRRegistry.DeleteValue(BRRegistry.HiveConstants.HKEY_CURRENT_USER, _
														 SharedHkcuRegistryKey, _
														 "SuppressSupportExpiredWarningUntilUtc")
		End Set
	End Property


	Public Class LoggingSettings
		Implements ComponentModel.INotifyPropertyChanged


#Region "ComponentModel members"

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
				Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region


		Private _LogGoPressesInDirectory As Boolean = False
		Public Property LogGoPressesInDirectory As Boolean
			Get
				Return _LogGoPressesInDirectory
			End Get
			Set(value As Boolean)
				If _LogGoPressesInDirectory.Equals(value) Then Return

				_LogGoPressesInDirectory = value
				Me.NotifyPropertyChanged("LogGoPressesInDirectory")
			End Set
		End Property

	End Class
	Public ReadOnly Property Logging As LoggingSettings = New LoggingSettings

	''' <summary>
	''' How the program logs in to the Directory: automatically at startup (as the Windows user),
	''' offering the last login name, and whether users may customise their layouts.
	''' </summary>
	Public Class DirectorySettings
		''' <summary>
		''' Plain auto-properties without change notification, unlike the other sections;
		''' AttemptAutoLoginOnStartup starts False and the other two start True, matching
		''' LoadProfile's defaults.
		''' </summary>
		Public Property AttemptAutoLoginOnStartup As Boolean
		Public Property RememberLastLoginName As Boolean = True
		Public Property AllowCustomisation As Boolean = True
	End Class
	Public ReadOnly Property Directory As DirectorySettings = New DirectorySettings


	Protected ReadOnly _MetricsWatcher As New ObjectWatcher(Me)

#End Region


	''' <summary>
	''' Normal is LoadProfile's default for XKeysButtonSafetyMode when the element is missing.
	''' </summary>
	Public Enum ButtonsSafetyModeEnum
		Normal = 0
		Delayed = 1
		Disabled = 2
	End Enum


	''' <summary>
	''' The numbers must match the DWORD that GetLegacyUpdateSource casts from the registry, where a
	''' missing value gives 1.
	''' </summary>
	Public Enum LegacySoftwareUpdatesSourceEnum
		Disabled = 0
		BRServers = 1
		BRServersAutoCheck = 2
		CustomLocation = 3
	End Enum


	''' <summary>
	''' Always is the default for the field and for an existing file that lacks the element, and
	''' Prompt is the value given to a profile created without a file.
	''' </summary>
	Public Enum OpenOnStartupEnum
		Never = 0
		Prompt = 1
		Always = 2
		' The station the profile itself names (Startup.InitialStationId).
		ProfilesCustom = 3
	End Enum

End Class
