Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.General
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.Multimedia6
Imports NetSparkle
Imports Prism
Imports Newtonsoft.Json

Partial Public Class Application
    Inherits System.Windows.Application

#Region "User Login"

    Friend Async Function PromptForLoginAsync(reason As [LoginReasonEnum], forceLoginUsername As String, silentMode As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Login, "", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 955)
        My.Application.IsLoginProcessActive = True

        My.Application.AppMetrics.TrackEvent("PromptForLogin", Common6.Metrics.GetPropertiesFromPairsArray("reason", reason.ToString), Nothing)
        Dim DirectoryDatabase = My.Application.DirectoryDatabase

        Dim loginVerified As Boolean = False

        If forceLoginUsername > "" Then
            Try
                Dim contact As Contact = Await DirectoryDatabase.ReadContactAsync(forceLoginUsername, My.Application.CmdLineSilent)
                If contact IsNot Nothing Then
                    loginVerified = DirectoryDatabase.LoginContact(contact, My.Application.CmdLineSilent)
                End If

            Catch ex As Exception
                If Not silentMode Then
                    MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.LoginFailedErrorText, Environment.NewLine, ex.Message), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If

            End Try
        End If

        If Not loginVerified Then
            Try

                Dim autoLoginAllowed = False
                Dim autoLoginName As String = ""
                If reason = LoginReasonEnum.StartUp Then autoLoginAllowed = My.Application.ScheduleSettings.Directory.AttemptAutoLoginOnStartup
                If My.Application.ScheduleSettings.Directory.RememberLastLoginName Then autoLoginName = My.Settings.LastLoginName

                ' If there are no user then create a new one for current LAN login name, unless specifically told not to (if it from a mini-application)
                Try

                    Dim numLoginEnabledContacts = Await DirectoryDatabase.ReadNumberLoginEnabledContactsAsync(True, True)

                    If numLoginEnabledContacts <= 0 AndAlso DirectoryDatabase.DirectorySettings.AutomaticallyAddUsers Then

                        Await DirectoryDatabase.CreateContactForWindowsLoginAsync(Me.CmdLineSilent)

                    End If

                Catch ex As Exception

                End Try

                If Not Await DirectoryUIMethods.LoginAsync(DirectoryDatabase, My.Application?.MainWindow, autoLoginAllowed, autoLoginName, silentMode) Then
                    My.Application.IsLoginProcessActive = False
                    Return False
                End If

                ' Try to read OTP key, if there is no key then prompt the user to collect one
                If Not silentMode Then

                    If DirectoryDatabase.DirectorySettings.IsMFAEnabled AndAlso DirectoryDatabase.DirectorySettings.IsMFAEnabledLocalAuth AndAlso Not DirectoryDatabase.CurrentUser.LoginDisableMFA Then
                        If Not DirectoryDatabase.CurrentUser.IsSystemAccount Then
                            If autoLoginAllowed AndAlso Environment.UserName.Equals(DirectoryDatabase.CurrentUser.LoginName, StringComparison.InvariantCultureIgnoreCase) Then
                                ' The user is logged in as the currently windows user. Don't bother checking for OTP reminder
                            Else
                                Try
                                    Dim otpKey = Await DirectoryDatabase.ReadUserOTPKeyAsync(DirectoryDatabase.CurrentUser.Reference)
                                    If String.IsNullOrWhiteSpace(otpKey) Then

                                        Dim messageBoxResult As MessageBoxResult = MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.SysAdminSetupExtraSecurityNeedOneTimePinText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes)
                                        If messageBoxResult = MessageBoxResult.Yes Then
                                            Await DirectoryUIMethods.ShowManageContactOTPAsync(DirectoryDatabase, My.Application.MainWindow, DirectoryDatabase.CurrentUser.Reference)
                                        End If

                                    End If

                                Catch ex As Exception

                                End Try

                            End If

                        End If

                    End If
                End If

            Catch ex As Exception
                My.Application.IsLoginProcessActive = False
                ___BRDebug.ExitMethod2(DebugMode.Login, "Failed", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1078)
                Return False
            End Try
        End If

        ' once successfully logged into the DB, we need to check the security group
        Dim SysAdminsSecurityGroups As List(Of SecurityGroup)
        Dim loginContactReference As Int32 = 0
        Try
            loginContactReference = Await DirectoryDatabase.ReadNumberLoginEnabledContactsAsync(True, True)
        Catch ex As Exception
        End Try

        If DirectoryDatabase.CurrentUser.SecurityGroup = 1 AndAlso loginContactReference = 1 Then
            SysAdminsSecurityGroups = Await DirectoryDatabase.ReadSecurityGroupsByNameAsync("Admin", True)
            If SysAdminsSecurityGroups IsNot Nothing AndAlso SysAdminsSecurityGroups.Any Then
                Dim tempContact = Await DirectoryDatabase.ReadContactAsync(DirectoryDatabase.CurrentUser.Reference, True)
                If tempContact IsNot Nothing Then
                    tempContact.SecurityGroup = SysAdminsSecurityGroups.FirstOrDefault.Reference
                    If Await DirectoryDatabase.WriteContactAsync(tempContact, True) Then
                        tempContact = Await DirectoryDatabase.ReadContactAsync(tempContact.Reference, True)
                        If tempContact IsNot Nothing Then
                            Await DirectoryDatabase.LogoutAsync
                            DirectoryDatabase.LoginContact(tempContact, True)
                            DirectoryDatabase.CurrentUser.SecurityGroup = tempContact.SecurityGroup
                        End If
                    End If
                End If
            End If
        End If

        Dim user As New MyriadUser
        DirectoryDatabase.CurrentUser.CloneInto(user)
        DirectoryDatabase.CurrentUser = user

        My.Settings.LastLoginName = user.LoginName
        Try
            My.Settings.Save()
        Catch ex As Exception

        End Try

        Dim userPreferences = Preferences.LoadUserPreferences(user.LoginName, My.Application.SharedSettings.FileLocations.Users, My.Application.CmdLineSilent)
        If userPreferences Is Nothing Then
            Await DirectoryDatabase.LogoutAsync
            My.Application.IsLoginProcessActive = False
            ___BRDebug.ExitMethod2(DebugMode.Login, "failed to Preferences.LoadUserPreferences", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1149)
            Return False
        End If
        user.Preferences = userPreferences

        user.Preferences.SendPreferenceMetrics()

        user.FillMyriadPermissions()
        If user.Preferences.MediaItems.HomeItemMediaId = 0 Then
            If user.MyriadPermissions?.MediaItems IsNot Nothing Then
                If user.MyriadPermissions.MediaItems.PersonalMediaRangeStartId > 0 Then
                    user.Preferences.MediaItems.HomeItemMediaId = user.MyriadPermissions.MediaItems.PersonalMediaRangeStartId
                End If
            End If
        End If

        If user.MyriadPermissions.General.CanEditApplicationSettings Then
            If Not user.Preferences.General.HideOSWarningMessage AndAlso Environment.OSVersion.Version.Major < 10 Then
                Dim osDescription = RuntimeInformation.OSDescription
                If MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.RunningOlderVersionOfWindowsText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.No Then
                    user.Preferences.General.HideOSWarningMessage = True
                End If
            End If
        End If

        If Not user.MyriadPermissions.General.CanUseMyriadSchedule Then
            AddEventToDirectoryAsync(New EventItem With {.EventDateUtc = DateTime.UtcNow, .ApplicationAreaId = 201, .EventId = 9, .Status = DirectoryEventStatusEnum.None, .Notes = $"User '{user.LoginName}' does not have permission to use the Myriad Schedule application"})
            If Not silentMode Then
                MessageBox.Show("You do not have the correct security permission to use the Myriad Schedule application", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
            Await My.Application.DirectoryDatabase.LogoutAsync
            ___BRDebug.ExitMethod2(DebugMode.Login, "User does not have access to Myriad Schedule application", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1197)
            Return False
        End If

        If Not user.MyriadPermissions.General.CanEditDatabaseSettings Then
            With user.MyriadPermissions
                If .Log.RestrictStationAccess Then
                    Dim databaseName = My.Application.MyriadDatabase.DatabaseName
                    If Not .CanUserAccessDatabase(databaseName) Then
                        AddEventToDirectoryAsync(New EventItem With {.EventDateUtc = DateTime.UtcNow, .ApplicationAreaId = 201, .EventId = 9, .Status = DirectoryEventStatusEnum.None, .Notes = $"User '{user.LoginName}' did not have access to any station in the '{databaseName}' database"})
                        If Not silentMode Then
                            MessageBox.Show("You do not have permissions to access any Stations in this Database", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                        End If
                        Await My.Application.DirectoryDatabase.LogoutAsync
                        ___BRDebug.ExitMethod2(DebugMode.Login, "User does not have access to the Myriad Database", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1228)
                        Return False
                    Else

                        If My.Application.ActiveStations.Count > 0 Then
                            Dim userHasAccessToAStation = False
                            For Each stationId In My.Application.ActiveStations.Keys
                                If .CanUserAccessStation(databaseName, stationId) Then userHasAccessToAStation = True
                            Next

                            If Not userHasAccessToAStation Then
                                If Not silentMode Then
                                    MessageBox.Show("You cannot Login as you do not have permissions to access any of the Stations that are currently open", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                                End If
                                AddEventToDirectoryAsync(New EventItem With {.EventDateUtc = DateTime.UtcNow, .ApplicationAreaId = 201, .EventId = 9, .Status = DirectoryEventStatusEnum.None, .Notes = $"User '{user.LoginName}' did not have access to any opened stations in the '{databaseName}' database"})
                                Await My.Application.DirectoryDatabase.LogoutAsync()
                                ___BRDebug.ExitMethod2(DebugMode.Login, "User does not have access to any of the open stations", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1258)
                                Return False
                            End If
                        End If

                    End If
                End If
            End With
        End If

        TelerikMethods.SetTheme(user.Preferences.General.ScheduleTheme, My.Application.Resources.MergedDictionaries)
        UpdateTheme()

        Dim prefrencesFileName = Path.Combine(user.Preferences.BaseDirectory, "OtherPreferences6x.xml")
        If Not CheckFileExists(prefrencesFileName) Then
            prefrencesFileName = Path.Combine(user.Preferences.BaseDirectory, "OtherPreferences6.xml")
        End If
        If Not CheckFileExists(prefrencesFileName) Then
            ' Convert from a V5 "OtherPreferences.xml" file into OtherPreferences6.xml
            DbCoreMethods.ConvertV5FileToV6(Path.Combine(user.Preferences.BaseDirectory, "OtherPreferences.xml"), prefrencesFileName)
        End If
        Dim otherPreferences As TilePreferencesDictionary = DesktopAppShared.ReadUserTilePreferences(prefrencesFileName)
        If otherPreferences IsNot Nothing Then
            Dim tilePrefName = NameOf(MediaReportWindow) & "." & NameOf(MediaLibraryView) ' MediaReportWindow.MediaLibraryView
            Try
                If otherPreferences.ContainsKey(tilePrefName) Then
                    MediaReportWindowPreferences = otherPreferences(tilePrefName)
                Else
                    MediaReportWindowPreferences = New MediaLibraryTilePreferences
                End If
            Catch ex As Exception
                MediaReportWindowPreferences = New MediaLibraryTilePreferences
            End Try
            MediaReportWindowPreferences.AutoShowSmartInfo = False

            Dim tileReplicateMediaPrefName = NameOf(ReplicateMediaWindow) & "." & NameOf(MediaLibraryView) ' ReplicateMediaWindow.MediaLibraryView
            Try
                If otherPreferences.ContainsKey(tileReplicateMediaPrefName) Then
                    ReplicateMediaWindowLibraryPreferences = otherPreferences(tileReplicateMediaPrefName)
                Else
                    ReplicateMediaWindowLibraryPreferences = New MediaLibraryTilePreferences
                End If
            Catch ex As Exception
                ReplicateMediaWindowLibraryPreferences = New MediaLibraryTilePreferences
            End Try

            Try
                tilePrefName = NameOf(LogWindow) ' LogWindow
                If otherPreferences.ContainsKey(tilePrefName) Then
                    LogWindowPreferences = otherPreferences(tilePrefName)
                Else
                    Dim tilePrefsBase As TilePreferencesBase
                    tilePrefName = NameOf(LogWindow) & "." & NameOf(LogView) ' LogWindow.LogView
                    If otherPreferences.ContainsKey(tilePrefName) Then
                        tilePrefsBase = otherPreferences(tilePrefName)
                        If TypeOf (tilePrefsBase) Is LogTilePreferences Then
                            ' Possible issue with the Serialization/Deserialization of preferences, where derived classes are serialized baes class which doesn't include only the base classes info.
                            ' So the specific derived class is lost and only then base info is in the deserialized class
                            tilePrefsBase = JsonConvert.DeserializeObject(Of LogWindowPreferences)(JsonConvert.SerializeObject(tilePrefsBase))
                            LogWindowPreferences = tilePrefsBase
                        Else
                            LogWindowPreferences = New LogWindowPreferences
                        End If
                    Else
                        LogWindowPreferences = New LogWindowPreferences
                    End If
                End If
            Catch ex As Exception
                LogWindowPreferences = New LogWindowPreferences
            End Try

            Dim tilePrefNameGrid = NameOf(MediaGridWindow) & "." & NameOf(MediaGridView)
            Try
                If otherPreferences.ContainsKey(tilePrefNameGrid) Then
                    MediaGridWindowPreferences = otherPreferences(tilePrefNameGrid)
                Else
                    MediaGridWindowPreferences = New MediaGridTilePreferences
                End If
            Catch ex As Exception
                MediaGridWindowPreferences = New MediaGridTilePreferences
            End Try
        End If

        My.Application.CurrentUser = user
        Await ProcessCurrentUserChangeAsync(reason)

        DirectoryDatabase = Nothing

        ' Raise request to tell a main Window for each station that a new user has logged in - each Station has one main window open with certain functionality based on our security permissions for the current user
        Dim allMainWindowsCopy As New List(Of IMainWindowBasic)(My.Application.AllMainWindows)
        allMainWindowsCopy.ForEach(Sub(w) w.ProcessUserLogin(My.Application.CurrentUser))

        If Not My.Application.CmdLineSilent Then
            My.Application.SuppressApplicationMessageBoxes = False
        End If

        ' Keep track of each login that is done as an event of this instance - for the statusbar
        Interlocked.Increment(LoginCount)

        My.Application.IsLoginProcessActive = False
        ___BRDebug.ExitMethod2(DebugMode.Login, "Completed", "PromptForLoginAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1408)
        Return True

    End Function

#End Region

End Class
