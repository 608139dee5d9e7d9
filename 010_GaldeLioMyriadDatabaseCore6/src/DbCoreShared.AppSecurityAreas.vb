' Brings the Directory Database's records of application areas, their events and their permissions
' up to version 6.00701. It also shortens log-event retention when Azure storage is connected. The
' one shared method checks each area from GetAllApplicationAreas in turn: it reads the stored
' version, registers the area, registers its events enum and then records the new version. A
' failed version query or a failed first registration ends the run with
' FailedToSaveDirectoryDatabase. Other failures are reported and the run goes on.
Imports System.IO
Imports System.Security.Cryptography

Imports Newtonsoft.Json

Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadMediaEngineCore6

Imports SecurityLogging


Partial Public Class DbCoreShared

    Public Shared Async Function CheckDirectoryAppSecurityAreas(db As DirectoryDatabase, silentMode As Boolean) As Task(Of ExitCodesEnum)
        EnterMethod2(DebugMode.Enabled, "")

        Dim _db As DirectoryDatabase = db

        With _db

            ' Clean-up is forced on with a 90-day limit when it is off or keeps events longer. For
            ' example, a 365-day setting becomes 90, while a 30-day setting is left alone.
            If AzureStorage.IsConnected AndAlso
               (Not .DirectorySettings.AutoRemoveLogEvents OrElse
                .DirectorySettings.AutoRemoveLogEventsAfterDays > 90) Then

                With .DirectorySettings
                    .AutoRemoveLogEvents = True
                    .AutoRemoveLogEventsAfterDays = 90
                End With

                ' The new values are set in memory before this write, so if the save fails they
                ' stay changed in memory and the failure is only reported.
                Try
                    Using conn As SqlClient.SqlConnection = Await .SqlConnectionSettings.GetDatabaseConnectionAsync(.DatabaseName, False)
                        Common6.DatabaseMethods.WriteSettingToDatabase(conn, "Events.AutoRemove", .DirectorySettings.AutoRemoveLogEvents, True, False)
                        Common6.DatabaseMethods.WriteSettingToDatabase(conn, "Events.AutoRemoveAfterDays", .DirectorySettings.AutoRemoveLogEventsAfterDays, 365, False)
                    End Using
                Catch ex As Exception
                    ReportError("Failed to save the event clean-up settings to the Directory Database", ex, False)
                End Try

            End If

            Dim AppAreas As List(Of ApplicationAreaInfo) = GetAllApplicationAreas()

            ' Once this flag is set it stays true for the rest of the loop, so every later area
            ' also has its events registered. It also triggers the permission registration after
            ' the loop.
            Dim NewApplicationAreaCreated As Boolean = False

            For Each AppArea As ApplicationAreaInfo In AppAreas

                Try

                    Dim MyAppAreaVersion As Single = Await .QueryRegisteredApplicationAreaVersionAsync(AppArea.AppAreaId, silentMode)

                    ' A stored version of 0 marks an unregistered area, so the area is first
                    ' recorded with version 0 before its events are added.
                    If MyAppAreaVersion = 0 Then
                        NewApplicationAreaCreated = True

                        Try
                            Await .RegisterApplicationAreaAsync(AppArea.AppAreaId, EnumFunctions.EnumDescription(AppArea.AppAreaId), 0F, silentMode)
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.DatabaseResources.RegisteringApplicationAreaValueWithDirectoryText, EnumFunctions.EnumDescription(AppArea.AppAreaId)), ex, False)
                            ExitMethod2(DebugMode.Enabled, $"failed to register the Application Area '{EnumFunctions.EnumDescription(AppArea.AppAreaId)}'")
                            Return ExitCodesEnum.FailedToSaveDirectoryDatabase
                        End Try

                    End If

                    ' Example: a stored 6.005 lies between 0 and 6.00701, so its events are
                    ' registered again. A stored 6.00701 skips this step unless the flag is
                    ' already set.
                    If NewApplicationAreaCreated OrElse (MyAppAreaVersion > 0 And MyAppAreaVersion < 6.00701F) Then
                        NewApplicationAreaCreated = True

                        Try
                            Await .RegisterApplicationEventInfosAsync(AppArea.AppAreaId, AppArea.EventsEnum, silentMode)
                        Catch ex As Exception
                            Append($"Failed to register application events for '{EnumFunctions.EnumDescription(AppArea.AppAreaId)}' in the Directory Database", DebugMode.Enabled, DebugIndent.None)
                            ' Moving on to the next area leaves its stored version unchanged, so a
                            ' later run retries these events.
                            Continue For
                        End Try

                    End If

                    ' A new or outdated area gets its events registered first, then its stored
                    ' version is raised to 6.00701.
                    If MyAppAreaVersion < 6.00701F Then

                        Try
                            Await .RegisterApplicationAreaAsync(AppArea.AppAreaId, EnumFunctions.EnumDescription(AppArea.AppAreaId), 6.00701F, silentMode)

                            NewApplicationAreaCreated = True
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.DatabaseResources.UpdatingRegistrationForApplicationAreaValueWithDirectoryText, EnumFunctions.EnumDescription(AppArea.AppAreaId)), ex, False)
                        End Try

                    End If

                Catch ex As Exception
                    ReportError(String.Format(My.Resources.DatabaseResources.QueryingRegisteredApplicationAreaValueWithDirectoryText, EnumFunctions.EnumDescription(AppArea.AppAreaId)), ex, False)
                    ExitMethod2(DebugMode.Enabled, $"failed to Query the registered Application Area '{EnumFunctions.EnumDescription(AppArea.AppAreaId)}'")
                    ' A failed version query stops the whole run, and any areas after this one are
                    ' not checked.
                    Return ExitCodesEnum.FailedToSaveDirectoryDatabase
                End Try

            Next

            ' Permissions and the basic security check run only when at least one area was created
            ' or updated in this run.
            If NewApplicationAreaCreated Then

                Try
                    Dim AllAppSecurityAreas As List(Of ApplicationPermissionInfo) = MyriadPermissions.GetAllPermissionIDs()

                    Await .RegisterApplicationPermissionInfosAsync(AllAppSecurityAreas, silentMode)

                    Dim CheckBasicSecurity As Boolean = Await CheckBasicDirectorySecurityAsync(db, silentMode)

                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.UpdatingRegistrationForApplicationPermissionsWithDirectoryText, ex, False)
                End Try

            End If

        End With

        _db = Nothing

        ExitMethod2(DebugMode.Enabled, "")

        ' Nothing converts to the enum's zero value, which is returned whenever neither early
        ' return is taken.
        Return Nothing

    End Function

End Class
