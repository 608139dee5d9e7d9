' Finds, reads and creates profiles, which live as folders under the local files directory or as
' subkeys of a legacy registry key. It also caches a global switch for whether multiple profiles
' are enabled. ReadProfilesInternal does the shared work: it gathers registry subkeys and local
' folders into one list, merges entries by name, and, when details are requested, loads each
' folder and copies registry-only profiles to disk. ReadProfile looks up a single name, preferring
' its folder over the registry key.
Imports System.IO

Public Class Profiles
    ''' <summary>
    ''' Calls InitDebug once, before any shared member of this class runs.
    ''' </summary>
    Shared Sub New()
        InitDebug()
    End Sub
    Private Shared _IsMultiProfilesEnabled As Boolean?

    Public Shared Property IsMultiProfilesEnabled() As Boolean
        Get
            'does result already exists?
            If _IsMultiProfilesEnabled IsNot Nothing Then Return _IsMultiProfilesEnabled
            ' Caching False before the registry read means an exception from ReadDWord leaves
            ' False cached for later reads.
            _IsMultiProfilesEnabled = False
            'check the registry
            Dim data = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE,
                                         "SOFTWARE\PrinoVik\Profiles",
                                         "EnableMultipleProfiles",
                                         0)
            ' With 0 passed as the default, any nonzero DWORD counts as enabled.
            _IsMultiProfilesEnabled = data <> 0

            'read the settings file. some Windows computers (Windows 8) were setting this to true AND have a settings file with multiProfilesEnabled=false
            'IMHO the settings file should win in that case.
            If Not Directory.Exists(GetLocalFilesDirectory) Then Return _IsMultiProfilesEnabled
            Dim settingsFile As String = GetLocalFilesDirectory() & "\globalSettings.xml"
            If Not File.Exists(settingsFile) Then Return _IsMultiProfilesEnabled
            Try
                Dim xdoc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(settingsFile)
                If xdoc Is Nothing Then
                    Return _IsMultiProfilesEnabled
                End If
                ' When the settings file parses, its profiles/multiProfilesEnabled value replaces
                ' the registry result: registry 1 with a file saying false gives False.
                _IsMultiProfilesEnabled = GaldeLio.Common6.XmlFn.ReadSettingFromXml(Of Boolean)(xdoc, "profiles/multiProfilesEnabled", False)
                Return _IsMultiProfilesEnabled
            Catch ex As Exception
                ' A file that fails to load forces False even when the registry said enabled, and
                ' that False stays cached for the rest of the process.
                _IsMultiProfilesEnabled = False
                Return _IsMultiProfilesEnabled
            End Try
        End Get
        Set(value As Boolean)
            ' Skips the write only when a value is already cached and equal; before the first read
            ' or write, the file is always rewritten.
            If Not _IsMultiProfilesEnabled Is Nothing AndAlso _IsMultiProfilesEnabled.Equals(value) Then Exit Property
            Dim text As String = String.Format("Setting multiProfilesEnabled to {0}", value.ToString)
            Append(text)
            Try
                Dim settingsFile As String = GetLocalFilesDirectory() & "\globalSettings.xml"
                ' The file is rebuilt with this one setting only, replacing anything else
                ' globalSettings.xml held. The directory is not created here, so a missing folder
                ' ends in the catch.
                Dim xdoc As System.Xml.Linq.XElement = <globalSettings>
                                                           <profiles>
                                                               <%= XmlFn.ToXElement(value, "multiProfilesEnabled") %>
                                                           </profiles>
                                                       </globalSettings>
                File.WriteAllText(settingsFile, xdoc.ToString)
            Catch ex As Exception
                Append(String.Format("Could not save multiProfilesEnabled: {0}", ex.Message))
                Exit Property
            End Try
            ' The cache takes the new value only after the file is written. Later reads in this process
            ' return it regardless of the file.
            _IsMultiProfilesEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' returns the number of existing profiles
    ''' </summary>
    ''' <param name="locationsType">the profile storage locations to use</param>
    ''' <returns>Nothing not returned, an interger: number of profiles found</returns>
    Public Shared Function GetNumberProfiles(locationsType As ProfileDescription.LocationTypeFlags) As Integer
        EnterMethod2(DebugMode.Normal, "")
        ' Passing readDetails False skips registry captions, folder loads and disk writes. The
        ' Modern branch still creates the local files directory and adds the default profile, so
        ' any request including Modern counts at least 1.
        Dim result As List(Of ProfileDescription) = ReadProfilesInternal(locationsType, False)
        If result Is Nothing Then
            ExitMethod("no profiles found")
            Return 0
        Else
            ExitMethod(String.Format("found {0}", result.Count))
            Return result.Count
        End If
    End Function

    Private Shared Function ReadProfilesInternal(locationsType As ProfileDescription.LocationTypeFlags, readDetails As Boolean) As List(Of ProfileDescription)
        EnterMethod(String.Format("locationsType: {0},readDetails {1}", locationsType.ToString, readDetails.ToString))
        Dim result As New List(Of ProfileDescription)
        ' Flags are tested with And and a nonzero result converts to True, so All runs both
        ' branches, while SQL alone runs neither and yields an empty list.
        If (locationsType And ProfileDescription.LocationTypeFlags.LegacyRegistry) Then
            Dim subKeyNames As List(Of String) = BRRegistry.ReadSubKeyNames(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\PrinoVik\Profiles")
            If Not subKeyNames Is Nothing Then
                For Each profileName In subKeyNames
                    Dim caption As String = ""
                    If readDetails Then
                        caption = BRRegistry.ReadString(GaldeLio.Common6.BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE,
                                                        GetLegacyProfileKey(profileName),
                                                        "ProfileDescription",
                                                        profileName)
                    End If
                    ' Registry entries start as LegacyRegistry only; without readDetails their
                    ' caption stays empty.
                    Dim profile As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, profileName, caption) With {.LocationType = ProfileDescription.LocationTypeFlags.LegacyRegistry}
                    result.Add(profile)
                Next
            End If

        End If
        If (locationsType And ProfileDescription.LocationTypeFlags.Modern) Then
            SharedMethods.CreateDirectory(GetLocalFilesDirectory)
            ' Any exception while enumerating or loading stops the scan silently and keeps the
            ' entries gathered so far.
            Try
                Dim folders As List(Of String) = IO.Directory.EnumerateDirectories(GetLocalFilesDirectory, ".", IO.SearchOption.TopDirectoryOnly).ToList
                For Each folder In folders
                    Dim profileName As String = IO.Path.GetFileName(folder)
                    ' Names match case-insensitively, so folder p1 merges with registry subkey P1,
                    ' and that entry's LocationType becomes 4097 instead of a second entry being
                    ' added.
                    Dim profile As ProfileDescription = result.Where(Function(p) p.ProfileName.Equals(profileName, System.StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
                    If profile Is Nothing Then
                        profile = New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, profileName, profileName)
                        result.Add(profile)
                    Else
                        profile.LocationType = profile.LocationType Or ProfileDescription.LocationTypeFlags.Modern
                    End If
                    If readDetails Then
                        profile.LoadFromDirectory(folder)
                    End If
                Next
            Catch ex As Exception

            End Try
            ' The equality test picks registry-only entries: 4096 matches, while an entry merged
            ' with a folder (4097) is skipped. Each match is written silently to its folder, but
            ' its LocationType in the returned list stays LegacyRegistry.
            If readDetails Then
                're-write any legacy profiles to the modern location
                For Each profile In result.Where(Function(p) p.LocationType = ProfileDescription.LocationTypeFlags.LegacyRegistry)
                    profile.WriteToFolder(GetLocalProfileDirectory(profile.ProfileName), True)
                Next
            End If
            ' The default Profile1 is added only inside the Modern branch, so a
            ' LegacyRegistry-only request with no subkeys returns an empty list. It is written to
            ' disk only when details are requested.
            If result.Count = 0 Then
                'we need at least 1 profile!
                Dim profile As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, "Profile1", "Profile 1")
                If readDetails Then
                    profile.WriteToFolder(GetLocalProfileDirectory(profile.ProfileName), True)
                End If
                result.Add(profile)
            End If
        End If
        ExitMethod(String.Format("Found {0}", result.Count))
        If result.Count > 0 Then
            Return result.OrderBy(Function(o) o.ProfileName).ToList
        End If
        Return result
    End Function
    Public Shared Function ReadAllProfiles(locationsType As ProfileDescription.LocationTypeFlags
                                           ) As List(Of ProfileDescription)
        Return ReadProfilesInternal(locationsType, True)
    End Function
    Public Shared Function ReadProfile(profileName As String) As ProfileDescription
        Dim profileFolder As String = GetLocalProfileDirectory(profileName)
        Dim result As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, profileName, profileName)
        ' LoadFromDirectory succeeds whenever the folder exists, so an existing folder wins over
        ' the registry even with no XML, leaving the caption equal to the name.
        If result.LoadFromDirectory(profileFolder) Then
            Return result
        End If
        Dim profileKey As String = GetLegacyProfileKey(profileName)
        Dim keyStatus As Integer = BRRegistry.KeyExists(GaldeLio.Common6.BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, profileKey)
        ' A KeyExists status of 0 returns Nothing, the only case where no profile object comes
        ' back.
        If keyStatus = 0 Then Return Nothing
        Dim caption As String = BRRegistry.ReadString(GaldeLio.Common6.BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE,
                                                profileKey,
                                                "ProfileDescription",
                                                profileName)
        result = New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, profileName, caption) With {.LocationType = ProfileDescription.LocationTypeFlags.LegacyRegistry}
        Return result
    End Function
    ''' <summary>
    ''' Without a product folder this is GetLocalFilesDirectory(profileName); with one such as Tool,
    ''' the result is that path followed by \Tool.
    ''' </summary>
    Public Shared Function GetLocalProfileDirectory(profileName As String, Optional productNameFolder As String = "") As String
        If String.IsNullOrWhiteSpace(productNameFolder) Then
            Return GetLocalFilesDirectory(profileName)
        Else
            Return String.Format("{0}\{1}", GetLocalFilesDirectory(profileName), productNameFolder)
        End If
    End Function
    ''' <summary>
    ''' Profile P1 with no product key gives the root key plus \Profiles\P1; with productNameKey
    ''' Tool, it gives the root key plus \Tool\Profiles\P1.
    ''' </summary>
    Public Shared Function GetLegacyProfileKey(profileName As String, Optional productNameKey As String = "") As String
        If String.IsNullOrWhiteSpace(productNameKey) Then
            Return "SOFTWARE\PrinoVik\Profiles\" & profileName
        Else
            Return String.Format("{0}\{1}\Profiles\{2}", "SOFTWARE\PrinoVik", productNameKey, profileName)
        End If
    End Function
    Public Shared Function CreateProfile(profileName As String, caption As String) As Boolean
        EnterMethod2(DebugMode.Normal, String.Format("Creating profile {0}", profileName))
        Dim profileDescription As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, profileName, caption)
        ' Writes with silentMode False, so failures go to ReportError non-silently. There is no
        ' existence check, so an existing description file is overwritten.
        Dim result As Boolean = profileDescription.WriteToFolder(GaldeLio.Common6.Profiles.GetLocalProfileDirectory(profileName), False)
        ExitMethod2(DebugMode.Normal, String.Format("Result {0}", result.ToString))
        Return result
    End Function
    Public Shared Function CheckProfileExists(profileName As String) As Boolean
        ' True when the profile folder exists or the legacy key's status is nonzero.
        Dim description As ProfileDescription = ReadProfile(profileName)
        If description Is Nothing Then Return False
        Return True
    End Function

End Class
