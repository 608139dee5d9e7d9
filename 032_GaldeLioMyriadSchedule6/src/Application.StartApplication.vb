Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6

Partial Public Class Application
    Inherits System.Windows.Application
    Implements IAppCallback
    Implements INotifyPropertyChanged


#Region "Startup"

    Private Async Function StartApplicationAsync() As Task(Of MyriadMediaEngineCore6.ExitCodesEnum)

1:      MainSplash.SetCurrentAction(MyriadDatabaseCore6.My.Resources.DatabaseResources.LoadingSharedSettingsEllipsisText)

        Dim NewSharedSettings As SharedSettings = Nothing
        Dim NewScheduleSettings As ScheduleSettings = Nothing

2:      If AzureMethods.AzureStorage.IsConnected Then

            Dim SettingsInfo = AzureMethods.AzureStorage.CurrentSettings
            If SettingsInfo.SharedSettings IsNot Nothing Then SettingsInfo.SharedSettings.ProfileName = ProfileName
            NewSharedSettings = SettingsInfo.SharedSettings
            SettingsInfo = Nothing

3:          Try
4:              NewScheduleSettings = New ScheduleSettings With {
                    .ProfileName = ProfileName,
                    .MultiStationEnabled = False
                }
5:              With NewScheduleSettings.Startup
6:                  .AutoOpenDatabase = True
7:                  .InitialDatabase = AzureMethods.AzureStorage.CurrentSettings.DatabasesLocationSettings.databaseName
8:                  .AutoOpenStation = PlayoutSettingsCore.OpenOnStartupEnum.ProfilesCustom
9:                  .InitialStationId = AzureMethods.AzureStorage.StationId
10:             End With

11:             With NewScheduleSettings.OnAirControl
12:                 .ControlMode = ControlModeEnum.All
13:                 .TakeAtLogStart = True
14:                 .LockLevel = LockLevelEnum.All
15:             End With

16:             With NewScheduleSettings.Connections
17:                 .ServiceHostHttpEnabled = True
18:                 .CmdProcessorTcpListenerEnabled = False
19:                 .RequireOpenApiReadKey = True
20:                 .OpenApiReadKey = AzureMethods.AzureStorage.CurrentSettings.PlayoutAPIKeys?.OpenApi?.ReadKeys?.FirstOrDefault.Value
21:                 .RequireOpenApiWriteKey = True
22:                 .OpenApiWriteKey = AzureMethods.AzureStorage.CurrentSettings.PlayoutAPIKeys?.OpenApi?.WriteKeys?.FirstOrDefault.Value
23:             End With

24:         Catch nfe As Azure.RequestFailedException
25:             ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.ReadingSettingsFromAzureText, nfe, False)
26:             ExitMethod2(DebugMode.Error, "Station not found in storage")
27:             Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntReadSharedDatabaseSettings
28:         Catch ex As Exception
29:             ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.ReadingSettingsFromAzureText, ex, False)
30:             ExitMethod2(DebugMode.Error, "Station not found in storage")
31:             Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntReadSharedDatabaseSettings
32:         End Try
33:     End If

34:     Dim Res As SharedSettings.LoadSettingsResultEnum
35:     If NewSharedSettings Is Nothing Then
36:         NewSharedSettings = New SharedSettings

37:         Res = NewSharedSettings.LoadProfile(ProfileName, False, If(CmdLineSilent, SharedSettings.LoadProfileReportingLevelFlags.None, SharedSettings.LoadProfileReportingLevelFlags.All))
38:         If Res = SharedSettings.LoadSettingsResultEnum.NeverSaved Or Environment.CommandLine.IndexOf("/setupwizard", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

39:             IsFirstRun = True

40:             If Not DoSetupWizard() Then
41:                 Return ExitCodesEnum.SetupWizardCancelled
42:             End If
43:             NewSharedSettings = New SharedSettings

44:             Res = NewSharedSettings.LoadProfile(ProfileName, False, If(CmdLineSilent, SharedSettings.LoadProfileReportingLevelFlags.None, SharedSettings.LoadProfileReportingLevelFlags.All))

45:         End If

46:         If Res <> SharedSettings.LoadSettingsResultEnum.Success Then


47:             Dim UES As New ScheduleSettingsWindow(ProfileName)
48:             If UES.ShowDialog = False Then
49:                 ExitMethod("failed to get new sharedsettings from user")
50:                 Return ExitCodesEnum.CouldntReadSharedDatabaseSettings
51:             End If

52:             Res = NewSharedSettings.LoadProfile(ProfileName, True, If(CmdLineSilent, SharedSettings.LoadProfileReportingLevelFlags.None, SharedSettings.LoadProfileReportingLevelFlags.All))
53:             Select Case Res
                    Case SharedSettings.LoadSettingsResultEnum.LoadedFromCustomLocation, SharedSettings.LoadSettingsResultEnum.LoadedFromExistingLocation
55:                 Case Else
56:                     ExitMethod("failed to SharedSettings.LoadProfile after user edit")
57:                     Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntReadSharedDatabaseSettings
58:             End Select
59:         End If

60:     End If

61:     SharedSettings = NewSharedSettings

62:     If NewScheduleSettings Is Nothing Then
63:         MainSplash.SetCurrentAction(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.LoadingPlayoutSettingsEllipsisText)

64:         NewScheduleSettings = New ScheduleSettings

65:         If (NewScheduleSettings.LoadProfile(ProfileName, False) = False) Then
66:             ExitMethod("couldn't load Playout Settings")
67:             Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntLoadPlayoutSettings
68:         End If

69:     End If

70:     ScheduleSettings = NewScheduleSettings
71:     PlayoutSettingsCore.SetLastProfile(LocationInfo.SoftwareTypeEnum.Schedule, ProfileName)

72:     Dim LoginSettings = SharedSettings.FileLocations.SqlConnectionSettings

73:     MainSplash.SetCurrentAction(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.TestingConnectionToTheDatabaseServerEllipsisText)

74:     If LoginSettings.ConnectionString.IndexOf("localdb", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
75:         Await LoginSettings.TestServerConnectionAsync(5, True)
76:     End If
77:     If Not Await LoginSettings.TestServerConnectionAsync(10, CmdLineSilent) Then
78:         ExitMethod("failed to Test connection to the database server")
79:         Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntReadSharedDatabaseSettings
80:     End If
81:     LoginSettings = Nothing

82:     MainSplash.SetCurrentAction(MyriadMediaEngineCore6.My.Resources.MediaResources.LoadingMediaEngineEllipsisText)
83:     If Not Await CreateSharedMediaEngineAsync(ProfileName) Then
84:         ExitMethod("failed to load media engine")
85:         Return ExitCodesEnum.CouldntLoadMediaEngine
86:     End If

87:     If AllowedFeatures.Security Then

88:         MainSplash.SetCurrentAction(Localisation.My.Resources.GeneralResources.LoadingSecurityDirectoryEllipsisText)

89:         Dim PI As ProductInfo
90:         If LicenseManager.IsEvaluationLicense Then
91:             PI = New ProductInfo("Evaluation", "EVAL", MYRIAD_DIRECTORY_APPNAME, LICENSE_PRODUCTID)
92:         Else
93:             PI = New ProductInfo(LicenseManager.LicenseName, LicenseManager.PSQUID, MYRIAD_DIRECTORY_APPNAME, LICENSE_PRODUCTID)
94:         End If

95:         Dim NewDirectoryDatabase As DirectoryDatabase = New DirectoryDatabase(PI)
96:         With NewDirectoryDatabase

98:             .LoadProfile(SharedSettings.ProfileName, True)
99:             .SqlConnectionSettings = New SqlConnectionSettings(SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString)

127:            If SharedSettings.FileLocations.UseCustomDirectoryName AndAlso SharedSettings.FileLocations.CustomDirectoryName > "" Then .DatabaseName = SharedSettings.FileLocations.CustomDirectoryName
128:        End With

129:        Try
130:            If Not Await NewDirectoryDatabase.OpenDefaultDatabaseAsync(True, CmdLineSilent) Then
131:                ExitMethod("failed to open Directory Database")
132:                Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntLoadDirectoryProfileErorr
133:            End If
134:        Catch ex As Exception
135:            ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.OpeningTheDirectoryDatabaseErrorText, ex, CmdLineSilent)
136:            ExitMethod("failed to open Directory Database")
137:            Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntLoadDirectoryProfileErorr
138:        End Try

139:        Dim X As MyriadMediaEngineCore6.ExitCodesEnum = Await DbCoreShared.CheckDirectoryAppSecurityAreas(NewDirectoryDatabase, CmdLineSilent)

140:        If X <> ExitCodesEnum.Success Then
141:            ExitMethod2(DebugMode.Error, "checking the Directory Application and security information ")
142:            Return X
143:        End If

145:        Me.DirectoryDatabase = NewDirectoryDatabase

146:    End If


147:    With SharedSettings.FileLocations

148:        MainSplash.SetCurrentAction(MyriadDatabaseCore6.My.Resources.DatabaseResources.CheckingForDatabaseEllipsisText)

149:        Dim NewDBase As String = ""

150:        Dim CommandLineDatabase As String
151:        If NewDBase = "" Then
152:            CommandLineDatabase = GetStringSection2(Environment.CommandLine, "/Database", "=", False, " ", True)
153:            If CommandLineDatabase > "" Then
154:                MainSplash.SetCurrentAction(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.CheckingCommandLineDatabaseExistsEllipsisText, CommandLineDatabase))

155:                If Await Common6.Databases.CheckDatabaseExistsAsync(.SqlConnectionSettings.ConnectionString, CommandLineDatabase, CmdLineSilent) Then
156:                    NewDBase = CommandLineDatabase
157:                Else
158:                    CommandLineDatabase = ""
159:                End If
160:            End If
161:        End If

162:        If NewDBase = "" Then

163:            With _ScheduleSettings.Startup
164:                If .AutoOpenDatabase And .InitialDatabase > "" Then
165:                    MainSplash.SetCurrentAction(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.CheckingStartupDatabaseValueExistsEllipsisText, .InitialDatabase))
166:                    If Await Common6.Databases.CheckDatabaseExistsAsync(SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, .InitialDatabase, CmdLineSilent) Then
167:                        NewDBase = .InitialDatabase
168:                    End If
169:                End If
170:            End With
171:        End If


172:        Dim SelectedDatabase As String = NewDBase
173:        If SelectedDatabase = "" Then

174:            Dim SetDBParams As New SelectDatabaseParams With {.SelectedDatabase = _ScheduleSettings.LastDatabase, .AllowEditing = True}

175:            Dim DatabaseDescriptions = Databases.ReadAllDatabaseDescriptions(SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.All, 2, CmdLineSilent)
176:            If DatabaseDescriptions Is Nothing OrElse DatabaseDescriptions.Count = 0 Then
177:                Dim NewDatabaseName As String = "Myriad6"
178:                If Databases.CreateDatabase(SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, NewDatabaseName, DatabaseDescription.DatabaseTypeEnum.All, CmdLineSilent) Then
179:                    SetDBParams.SelectedDatabase = NewDatabaseName
180:                End If
181:            End If

182:            MainSplash.TopMost = False
183:            MainSplash.SetCurrentAction(MyriadDatabaseCore6.My.Resources.DatabaseResources.AskingUserToSelectDatabaseEllipsisText)
184:            SelectedDatabase = SelectDatabaseWindow.Show(MainSplash.Dialog, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.All, "Select database", SetDBParams)
185:            If SelectedDatabase = "" Then
186:                ExitMethod("User didn't select a database")
187:                Return ExitCodesEnum.NoDatabaseSelected
188:            End If
189:            MainSplash.TopMost = SplashIsTopMost
190:        End If

191:        _ScheduleSettings.LastDatabase = SelectedDatabase
192:        MainSplash.SetCurrentAction(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.ConnectingToDatabaseValueEllipsisText, SelectedDatabase))

194:        Me.MyriadDatabase = New MyriadDatabase(_MediaEngine.Settings, SharedSettings.FileLocations, DirectoryDatabase)

195:        With MyriadDatabase

196:            MainSplash.SetCurrentAction(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.OpeningDatabaseValueEllipsisText, SelectedDatabase))

197:            If (Await .OpenDatabaseAsync(SelectedDatabase, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, New OpenDatabaseParams(True, CmdLineSilent)) = False) Then
198:                ExitMethod("Failed to Open the Myriad Database")
199:                Return MyriadMediaEngineCore6.ExitCodesEnum.CouldntOpenThePlayoutDatabase
200:            End If

201:            If .DatabaseSettings.Remote.StoreReplicationInformation AndAlso DirectoryDatabase IsNot Nothing AndAlso DirectoryDatabase.DirectorySettings.StoreReplicationInformation = False Then
202:                DirectoryDatabase.DirectorySettings.StoreReplicationInformation = True
203:                DirectoryDatabase.WriteSettings(DirectoryDatabase.DirectorySettings)
204:            End If
205:            .StartHousekeepingTimer()
206:            Metrics.AddRaygunTag("AudioFormat" & .DatabaseSettings.Media.PrimaryAudioFormat.FormatType.ToString)

207:        End With

208:        MyriadDatabaseCore6.UI.DbCoreUIShared.SharedPrimaryMyriadDatabase = MyriadDatabase

209:        MainSplash.SetCurrentAction(Localisation.My.Resources.GeneralResources.GettingRegisteringLocationIdEllipsisText)

210:        Dim LocationId As IntegerResult = Await MyriadDatabase.RegisterLocationAsync(New RegisterLocationParams(Environment.MachineName, LocationInfo.SoftwareTypeEnum.Schedule, GetApplicationInformationalVersion(True), Nothing, ProfileName))
211:        If LocationId.Result = 0 Then
212:            If CmdLineSilent = False Then
213:                MessageBox.Show($"{LocationId.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
214:            End If
215:            ExitMethod("Failed to Open the Myriad Database")
216:            Return MyriadMediaEngineCore6.ExitCodesEnum.CouldNotRegisterSoftwareLocation
217:        End If
218:        SharedSettings.LocationId = LocationId.Result
219:        MyriadDatabase.LocationId = LocationId.Result

220:        Me.LocationInfo = Await MyriadDatabase.ReadLocationInfoAsync(LocationId.Result, CmdLineSilent)

221:        MyriadDatabaseCore6.DbCoreShared.CopyReportTemplates(My.Application.Info, SharedSettings.FileLocations, False, CmdLineSilent)

193:    End With

222:    If AllowedFeatures.SmartInfo Then SmartInfoEngines = New SmartInfoEngines(MyriadDatabase, MyriadDatabase.DatabaseSettings.SmartInfo, True)

223:    Dim T = ScheduleSettings

224:    MainSplash.TopMost = SplashIsTopMost

225:    MainSplash.SetCurrentAction(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.InitialisingPadEllipsisText)
226:    PadMediaListPlayer = New MediaListPlayer
        With PadMediaListPlayer
            .RaisePlayLogEvents = False
            .MediaList = New MediaList With {.ObserveItemChanges = True}
            .MediaPlayers = MediaEngine.MediaPlayers
        End With

227:    Return MyriadMediaEngineCore6.ExitCodesEnum.Success

228: End Function


#End Region

End Class
