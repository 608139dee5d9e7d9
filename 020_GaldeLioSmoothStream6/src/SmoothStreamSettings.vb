' Keeps one process-wide set of audio format, play buffer and recording pre-roll settings, created
' lazily through Current. Constructing an instance loads "Profile1" from Settings.xml in that
' profile's local folder. If the file is missing, values are read from the older registry keys and
' written out as XML. A file whose version attribute is below SETTINGS_VERSION is read and then
' saved again in the current format. Buffer lengths are clamped to at least 10 ms and 20 ms on
' every path that sets them.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6

Public Class SmoothStreamSettings
#Region "Constants"
  Friend Const RECORDING_PREROLL_SECONDS As Single = 0.05F
  Private Const SETTINGS_VERSION As Single = 5.02F 'recording/levelTriggerPreRoll stored in XML time format
#End Region '/Constants

#Region "Properties"
  ''' <summary>Returns the Current SmoothStream settings.</summary>
  Public Shared Property Current As SmoothStreamSettings
    Get
      ' The first access constructs an instance, and the constructor loads the default profile.
      If _Current Is Nothing Then Current = New SmoothStreamSettings
      Return _Current
    End Get
    Private Set(ByVal value As SmoothStreamSettings)
      If (_Current Is Nothing OrElse (Not _Current.Equals(value))) Then
        _Current = value
      End If
    End Set
  End Property
  Private Shared _Current As SmoothStreamSettings   'SmoothStreamSettings.Current holds a reference

  ''' <summary>Gets or Sets the SmoothStream Sample Rate Setting.</summary>
  Public Property SampleRate As AudioFormat.SamplerateEnum
    Get
      Return _SampleRate
    End Get
    Friend Set(value As AudioFormat.SamplerateEnum)
      _SampleRate = value
    End Set
  End Property
  Private _SampleRate As AudioFormat.SamplerateEnum = DEFAULT_SAMPLERATE

  ''' <summary>Gets or Sets the SmoothStream Channels Setting.</summary>
  Public Property Channels As AudioFormat.ChannelsEnum
    Get
      Return _Channels
    End Get
    Friend Set(value As AudioFormat.ChannelsEnum)
      _Channels = value
    End Set
  End Property
  Private _Channels As AudioFormat.ChannelsEnum = DEFAULT_NUM_CHANNELS

  ''' <summary>Gets or Sets the SmoothStream Play Buffer Length Setting.</summary>
  Public Property PlayBufferLengthMS As Integer
    Get
      ' Reloads only while this instance has no profile name. LoadProfile sets the name before
      ' reading, so this runs at most until a load has been attempted.
      If _Profilename = "" Then LoadDefaultProfile(False)
      Return _PlayBufferLengthMS
    End Get
    Friend Set(value As Integer)
      ' Enforces a 10 ms minimum: a value of 5 is stored as 10.
      _PlayBufferLengthMS = Math.Max(10, value)
    End Set
  End Property
  Private _PlayBufferLengthMS As Integer = DEF_PLAY_BUFFER_LENGTH_MS

  ''' <summary>Gets or Sets the SmoothStream Total Play Queue Buffer Length Setting.</summary>
  Public Property TotalPlayBufferLengthMS As Integer
    Get
      If _Profilename = "" Then LoadDefaultProfile(False)
      Return _TotalPlayBufferLengthMS
    End Get
    Friend Set(value As Integer)
      ' Enforces a 20 ms minimum, matching the clamp used when loading.
      _TotalPlayBufferLengthMS = Math.Max(20, value)
    End Set
  End Property
  Private _TotalPlayBufferLengthMS As Integer = DEF_PLAY_TOTALBUFFER_LENGTH_MS

  ''' <summary> Gets or sets the amount of time the automatic recording system
  ''' records before the level trigger is activated.</summary>
  Public Property RecordingLevelTriggerPreRoll As TimeSpan
    Get
      Return _RecordingLevelTriggerPreRoll
    End Get
    Set(value As TimeSpan)
      If (Not _RecordingLevelTriggerPreRoll.Equals(value)) Then
        _RecordingLevelTriggerPreRoll = value
      End If
    End Set
  End Property
  ''' <summary>
  ''' 0.05 seconds is 50 ms.
  ''' </summary>
  Private _RecordingLevelTriggerPreRoll As TimeSpan = TimeSpan.FromSeconds(0.05) 'default to RECORDING_PREROLL_SECONDS

  ''' <summary>Gets or sets the debug mode of the debug session.</summary>
  Public Property DebugMode As SmoothStreamDebugMode
    Get
      ' The cast depends on the enum values 0, 5 and 10 matching the numeric values of BRDebug's
      ' DebugMode.
      Return CType(BRDebug.DebugMode, SmoothStreamDebugMode)
    End Get
    Set(value As SmoothStreamDebugMode)
      ' Any mode other than Off initialises the debug session before the mode is set. Switching to
      ' Off only changes the mode.
      If (Not value = SmoothStreamDebugMode.Off) Then BRDebug.InitDebug("", Nothing, CType(value, DebugMode), Nothing, True)
      BRDebug.DebugMode = CType(value, DebugMode)
    End Set
  End Property
  Public Enum SmoothStreamDebugMode
    Off = 0
    [Normal] = 5
    Maximum = 10
    NoDebugging = Off
    DebugNormal = [Normal]
    DebugMaximum = Maximum
  End Enum
#End Region '/Properties

  Public Sub New()
    LoadDefaultProfile(False)
  End Sub

#Region "XML settings"
  Private _Profilename As String = ""
  Private _SettingsFilename As String = ""
  ''' <summary>Load an XMLFile containing profile settings.</summary>
  Public Function LoadDefaultProfile(forceReload As Object) As Boolean
    If (forceReload OrElse (Not _DefaultProfileLoaded)) Then
      _DefaultProfileLoaded = LoadProfile("Profile1", False)
    End If
    Return _DefaultProfileLoaded
  End Function
  Private Shared _DefaultProfileLoaded As Boolean = False
  Public Function LoadProfile(profileName As String, silentMode As Boolean) As Boolean
    BRDebug.EnterMethod2(DebugMode.Normal, $"profileName={profileName}, silentMode={silentMode}")

    ' A null or empty name falls back to "Profile1".
    If (String.IsNullOrEmpty(profileName) OrElse (profileName = "")) Then profileName = "Profile1"

    Dim localFolder = $"{BRGeneral.GetLocalFilesDirectory(profileName)}\SmoothStream v6"
    Try
      ' A failure to create the folder is only reported. The file then does not exist, so the
      ' registry path below is taken.
      If Not Directory.Exists(localFolder) Then Directory.CreateDirectory(localFolder)
    Catch ex As Exception
      BRDebug.ReportError($"trying to create the folder '{localFolder}'", ex, False)
    End Try

    Dim settingsFilename = $"{localFolder}\Settings.xml"

    ' The name and path are recorded before reading, so SaveProfile writes back to this path even
    ' if the read fails.
    _Profilename = profileName
    _SettingsFilename = settingsFilename
    If (File.Exists(settingsFilename)) Then

      dim xdoc As XDocument = nothing
      Try
        ' allow shared read so that we can read in a live system
        Using fs = File.Open(settingsFilename, FileMode.Open, FileAccess.Read, FileShare.Read Or FileShare.Write Or FileShare.Delete)
          xdoc = XDocument.Load(fs)
        End Using
      Catch ex As Exception
        BRDebug.ReportError($"reading the settings file '{settingsFilename}'", ex, silentMode)
      End Try
      ' If loading failed, xdoc is Nothing and every field keeps its current value.
      If (Not xdoc Is Nothing) Then

        ' This default pre-roll is used as the fallback for the typed read below.
        Dim recordingLevelTriggerPreRoll As TimeSpan = TimeSpan.FromSeconds(RECORDING_PREROLL_SECONDS)
        Dim fileVersion As Single = 0.0
        dim attrStr = xdoc.Root.@version
        If (attrStr IsNot Nothing) Then
          ' Val parses the leading number, so "5.02" becomes 5.02, narrowed to Single for the
          ' comparisons below.
          fileVersion = Val(attrStr)

          'File format changed at some point in the past to xml duration format
          If (fileVersion < SETTINGS_VERSION) Then
            ' Only files marked exactly 5.01 have their pre-roll string parsed here. For example,
            ' "PT0.1S" gives 100 ms, and a value that cannot be parsed keeps the 50 ms default.
            If (fileVersion.Equals(5.01F)) Then
              Dim str As String = XmlFn.ReadSettingFromXml(xdoc, "./recording/levelTriggerPreRoll", "")
              If str > "" AndAlso str.StartsWith("PT", StringComparison.InvariantCulture) Then
                Try
                  recordingLevelTriggerPreRoll = XmlConvert.ToTimeSpan(str)
                Catch ex As Exception
                  'leave recordingLevelTriggerPreRoll as default
                End Try
              End If
            End If
          End If
        End If

        'SINCE version 5.00
        _SampleRate = XmlFn.ReadSettingFromXml(Of AudioFormat.SamplerateEnum)(xdoc, "./format/sampleRate", 44100)
        ' Reads channels from the format element with a fallback of 2, alongside the sample rate
        ' with a fallback of 44100.
        _Channels = XmlFn.ReadSettingFromXml(Of AudioFormat.ChannelsEnum)(xdoc, "./format/channels", 2)

        ' Applies the same minimums as the setters, so a stored 0 loads as 10 ms and 20 ms.
        _PlayBufferLengthMS = Math.Max(10, XmlFn.ReadSettingFromXml(Of Integer)(xdoc, "./playBuffers/individualLengthMs", 250))
        _TotalPlayBufferLengthMS = Math.Max(20, XmlFn.ReadSettingFromXml(Of Integer)(xdoc, "./playBuffers/totalLengthMs", 8000))

        ' The pre-roll read falls back to the value worked out above, and Max raises any negative
        ' result to zero.
        _RecordingLevelTriggerPreRoll = Max(XmlFn.ReadSettingFromXml(Of TimeSpan)(xdoc, "./recording/levelTriggerPreRoll", recordingLevelTriggerPreRoll), TimeSpan.FromSeconds(0)) 'ensure is zero at lowest

        ' Rewrites older files with the current version number. For example, a 5.01 file is saved
        ' as 5.02, so the migration above does not run again.
        If (fileVersion < SETTINGS_VERSION) Then SaveProfile()
      End If

    Else
        ' With no XML file present, settings are migrated from the registry.
        BRDebug.Append("Loading legacy profile", DebugMode.Normal, 0)

        ' ReadLegacySettings returns True, so the migrated values are always written to
        ' Settings.xml.
        If (ReadLegacySettings()) Then
          SaveProfile()
        End If
    End If

    BRDebug.ExitMethod2(DebugMode.Normal, "")
    ' Returns True on every path, including when the file could not be read.
    return true
  End Function

  ''' <summary>
  ''' Serialises the current fields to _SettingsFilename. If no profile has been loaded, the
  ''' filename is empty and the function exits returning the Boolean default, False.
  ''' </summary>
  Public Function SaveProfile() As Boolean
    BRDebug.EnterMethod()

    If (_SettingsFilename = "") Then
      BRDebug.ExitMethod("No settings filename")
      Exit Function
    End If
    Try
      ' The version attribute takes SETTINGS_VERSION, so a saved file is never migrated again. The
      ' pre-roll is written through ToXElement under the recording element.
      Dim root = <smoothStreamSettings version=<%= SETTINGS_VERSION %>>
                   <format>
                     <sampleRate><%= _SampleRate %></sampleRate>
                     <channels><%= _Channels %></channels>
                   </format>
                   <playBuffers>
                     <individualLengthMs><%= _PlayBufferLengthMS %></individualLengthMs>
                     <totalLengthMs><%= _TotalPlayBufferLengthMS %></totalLengthMs>
                   </playBuffers>
                   <recording>
                     <%= _RecordingLevelTriggerPreRoll.ToXElement("levelTriggerPreRoll") %>
                   </recording>
                 </smoothStreamSettings>
      ' Replaces the whole file with the newly built document.
      root.Save(_SettingsFilename)

      BRDebug.ExitMethod()
      Return True
    Catch ex As Exception
      ' Save errors are always reported, not silenced.
      BRDebug.ReportError($"saving the playout settings to '{_SettingsFilename}'", ex, False)
      BRDebug.ExitMethod("Failed")
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Each value is read from the older key first, and that result becomes the default for the newer
  ''' key, so the newer key wins when present. For example, 48000 under the older key with nothing
  ''' under the newer key gives 48000.
  ''' </summary>
  Private Function ReadLegacySettings() As Boolean

    _SampleRate = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream3", "SampleRate", 44100)
    _SampleRate = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream4", "SampleRate", _SampleRate)

    _Channels = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream3", "Channels", 2)
    _Channels = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream4", "Channels", _Channels)

    ' Both reads clamp to 10 ms, so a stored 0 in either key cannot produce a length below the
    ' minimum.
    _PlayBufferLengthMS = Math.Max(10, BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream3", "PlayBufferLengthMS", 250))
    _PlayBufferLengthMS = Math.Max(10, BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream4", "PlayBufferLengthMS", _PlayBufferLengthMS))

    _TotalPlayBufferLengthMS = Math.Max(20, BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream3", "TotalPlayBufferLengthMS", 8000))
    _TotalPlayBufferLengthMS = Math.Max(20, BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\PrinoVik\SmoothStream4", "TotalPlayBufferLengthMS", _TotalPlayBufferLengthMS))

    Return True
  End Function

#End Region '/XML settings

End Class
