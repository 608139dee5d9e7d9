' Checks whether a directory database still looks freshly set up and, if it does, writes preset
' permission sets for four named security groups. The single async method reads login contacts,
' then the permissions of group reference 1, then the list of security groups, and it can stop
' early at each of these points with True or False. Only when every check passes does it rewrite
' the New Users, Presenters, Producers and Administrators groups. Each group goes through the same
' steps: read, adjust through DirectoryPermissions and then MyriadPermissions, and write back.
' Every database call receives silentMode, and one shared catch reports any exception.
Imports System.ServiceModel.Channels

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPublicData.Core
Imports System.Data.Common
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports System.Text.RegularExpressions
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceModel
Imports CsvHelper
Imports System.IO.Compression

Imports Telerik.Windows.Controls.RecurrencePattern
Imports GaldeLio.HardCoreClient6
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Documents.Model
Imports System.Globalization.CultureInfo
Imports GaldeLio.Common6.MyriadDataSource.Representatives
Imports GaldeLio.IlmClient.Dtos
Imports GaldeLio.MyriadCommon.Extensions
Imports System.Security.Cryptography
Imports System.Text.Json.Serialization
Imports GaldeLio.SmoothStream6
Imports System.Xml.Serialization

Partial Public Class DbCoreShared

    ''' <summary>
    ''' Returns False in three cases: more than one non-guest login exists, the single remaining
    ''' login's group already has permission items, or a group-1 or group-list read yields Nothing.
    ''' Returns True when group 1 already has permissions, when there are fewer than four groups, or
    ''' after the group updates. It also returns True after an exception has been caught and
    ''' reported, so True alone does not show whether anything was written.
    ''' </summary>
    Public Shared Async Function CheckBasicDirectorySecurityAsync(db As GaldeLio.Directory6.DirectoryDatabase, silentMode As Boolean) As Task(Of Boolean)
        Dim directoryDb = db
        Try
            ' Any exception from this contact check goes to the catch below, which reports it,
            ' and nothing is written.
            Dim supervisors = Await (directoryDb.ReadContactsWithLoginNameAsync(silentMode))
            ' When this read returns Nothing, the whole contact check is skipped and the code goes
            ' straight on to group 1's permissions.
            If supervisors IsNot Nothing Then
                '20211020 - don't check guest account!
                supervisors.RemoveAll(Function(c) String.Equals(c.LoginName, "GUEST", StringComparison.InvariantCultureIgnoreCase))
                ' Counted after GUEST is removed. A list of GUEST plus two other logins gives 2
                ' and returns False at once. GUEST plus one other login gives 1 and falls through
                ' to the permission check.
                If supervisors.Count > 1 Then
                    'we're more interested in users than supervisors
                    Return False
                Else
                    ' At most one contact reaches this loop, so only that contact's group is
                    ' checked; an empty list skips the loop.
                    For Each supervisorContact As Contact In supervisors
                        ' The contact's SecurityGroup value is passed as the group reference whose
                        ' permissions are read.
                        Dim permissions = Await (directoryDb.ReadSecurityGroupPermissionsAsync(supervisorContact.SecurityGroup, silentMode))
                        'for the main directory admin, we can't tell at present whether they are supervisor or user
                        If permissions IsNot Nothing AndAlso permissions.Items.Count > 0 Then
                            ' Any permission item on that contact's group stops the method here,
                            ' before any group list is read or anything is written.
                            Return False
                        End If
                    Next
                End If
            End If

            'the supervisor account will have default admin rights (duh)
            Dim permissionsList = Await (directoryDb.ReadSecurityGroupPermissionsAsync(1, silentMode))
            ' Group reference 1 is read whether or not a contact was checked; Nothing here ends
            ' the method with False.
            If permissionsList Is Nothing Then
                Return False
            Else
                ' An existing item for group 1 returns True without touching the other groups.
                ' Only an empty list lets the preset updates below run.
                If permissionsList.Items.Count > 0 Then
                    Return True
                End If
            End If

            'do we have a security group named presenter?
            Dim securityGroups = Await (directoryDb.ReadSecurityGroupsAsync(silentMode))
            ' A Nothing group list ends the method with False, as with the permission reads above.
            If securityGroups Is Nothing Then
                Return False
            Else
                ' With three or fewer groups, e.g. Count 3, the method returns True and writes
                ' nothing. Four or more groups go on to the updates.
                If securityGroups.Count < 4 Then
                    'three original plus new users...
                    Return True
                End If

                ' Matches Description ignoring case and takes only the first match. If two groups
                ' share the name, only the first is updated; if no group has it, this block is
                ' skipped.
                Dim newusersSecurityGroup = securityGroups.Where(Function(g) g.Description.Equals("New Users", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                If newusersSecurityGroup IsNot Nothing Then
                    Dim newusersPermissionsList = Await (directoryDb.ReadSecurityGroupPermissionsAsync(newusersSecurityGroup.Reference, silentMode))
                    ' A Nothing permission list skips this group without writing, and the later
                    ' groups are still processed.
                    If newusersPermissionsList IsNot Nothing Then
                        'ideally, properly set up
                        Dim newusersPermissions = New DirectoryPermissions()
                        ' Loading from the stored list first means only the flags set below are
                        ' decided here; every other value comes from what the sync reads.
                        newusersPermissions.SyncFromPermissions(newusersPermissionsList)

                        ' New Users lose all five directory flags that this method sets.
                        newusersPermissions.CanEditDirectorySettings = False
                        newusersPermissions.CanEditContacts = False
                        newusersPermissions.CanEditUsers = False
                        newusersPermissions.CanEditUsersAnywhere = False
                        newusersPermissions.CanViewUserHistory = False

                        ' The directory flags go into the list before MyriadPermissions is loaded
                        ' from that same list, so both sets of changes end up in the one list that
                        ' is saved.
                        newusersPermissions.SyncToPermissions(newusersPermissionsList)

                        Dim newusersMyriadPermissions = New MyriadPermissions()

                        newusersMyriadPermissions.SyncMyriadPermissionsFromPermissions(newusersPermissionsList)

                        With newusersMyriadPermissions.General
                            .CanEditApplicationSettings = False
                            .CanEditDatabaseSettings = False
                            .CanEditStationAttributes = False
                            ' Remote access is the only general right granted to New Users. The
                            ' Anywhere Live role is still set, to Announcer, while
                            ' CanUseMyriadAnywhereLive is False.
                            .CanAccessRemotely = True

                            .CanChangeStation = False
                            .CanEditLiveReadScripts = False
                            .CanEditScheduleClocks = False
                            .CanSetMediaItemScheduling = False
                            .CanUseMyriadAnywhereLive = False
                            .MyriadAnywhereLiveRole = GeneralPermissions.MyriadAnywhereLiveRoleEnum.Announcer

                            ' CanSyncRead and CanSyncWrite are not set for this group, so they
                            ' keep whatever the sync from the list produced.
                            .CanUseMyriadSchedule = False
                            .CanUsePlayoutRemote = False
                        End With

                        With newusersMyriadPermissions.MediaItems
                            .CanEditLocalJumps = False
                            ' Personal jumps are the only MediaItems edit right left on for New
                            ' Users, matching personal favourites below.
                            .CanEditPersonalJumps = True
                            .CanEditSharedJumps = False
                            .CanExportLocally = False
                            .CanExportPersonalMediaRemotely = False
                            .CanExportRemotely = False
                            .CanImportMediaPacks = False
                            .CanImportRemotely = False
                            .CanPublishItems = False
                            .CanEditMediaItemCommandDetails = False
                            .CanEditMediaItemStreamDetails = False
                            ' Clearing WriteRanges leaves this group with no write ranges; the
                            ' Producers and Administrators blocks do not clear theirs.
                            .WriteRanges.Clear()
                        End With

                        With newusersMyriadPermissions.Favourites
                            .CanEditPersonal = True
                            .CanEditShared = False
                        End With

                        With newusersMyriadPermissions.Log
                            .CanEditLog = False
                            .CanMassEditLog = False
                            .CanEditOnAirHourAnywhere = False
                            .CanLockUnlockItems = False
                            .CanMassEditLogRemotely = False
                            .CanRecordVoiceLinks = False
                            .RestrictStationAccess = False
                        End With

                        With newusersMyriadPermissions.News
                            .CanApproveStories = False
                            .CanEditSettings = False
                            .CanEditStories = False
                            .CanUseMyriadNews = False
                        End With

                        ' CanRunPlayLogReports is the only Reports value set for this group.
                        newusersMyriadPermissions.Reports.CanRunPlayLogReports = False

                        With newusersMyriadPermissions.StationConnections
                            .CanStartStopEncoders = False
                            .CanUpdateNowPlayingInformation = False
                        End With

                        ' The Myriad flags are merged into the same list after the directory
                        ' flags, and the result is written under the group's Reference.
                        newusersMyriadPermissions.SyncMyriadPermissionsToPermissions(newusersPermissionsList)
                        ' Each group is written separately. An exception here leaves earlier
                        ' groups already saved and skips the groups after this one.
                        Await (directoryDb.WriteSecurityGroupPermissionsAsync(newusersSecurityGroup.Reference, newusersPermissionsList, silentMode))
                    End If
                End If

                ' Presenters go through the same steps as New Users but are granted more rights;
                ' the differences are noted below.
                Dim presenterSecurityGroup = securityGroups.Where(Function(g) g.Description.Equals("Presenters", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                If presenterSecurityGroup IsNot Nothing Then
                    Dim presenterPermissionsList = Await (directoryDb.ReadSecurityGroupPermissionsAsync(presenterSecurityGroup.Reference, silentMode))
                    If presenterPermissionsList IsNot Nothing Then
                        'ideally, properly set up
                        Dim presenterPermissions = New DirectoryPermissions()
                        presenterPermissions.SyncFromPermissions(presenterPermissionsList)

                        presenterPermissions.CanEditDirectorySettings = False
                        presenterPermissions.CanEditContacts = False
                        presenterPermissions.CanEditUsers = False
                        presenterPermissions.CanEditUsersAnywhere = False
                        presenterPermissions.CanViewUserHistory = False

                        presenterPermissions.SyncToPermissions(presenterPermissionsList)

                        Dim presenterMyriadPermissions = New MyriadPermissions()

                        presenterMyriadPermissions.SyncMyriadPermissionsFromPermissions(presenterPermissionsList)

                        With presenterMyriadPermissions.General
                            .CanEditApplicationSettings = False
                            .CanEditDatabaseSettings = False
                            .CanEditStationAttributes = False
                            .CanAccessRemotely = True

                            ' Unlike New Users, presenters may change station, use Anywhere Live
                            ' with the Presenter role and use the playout remote.
                            .CanChangeStation = True
                            .CanEditLiveReadScripts = False
                            .CanEditScheduleClocks = False
                            .CanSetMediaItemScheduling = False
                            .CanUseMyriadAnywhereLive = True
                            .MyriadAnywhereLiveRole = GeneralPermissions.MyriadAnywhereLiveRoleEnum.Presenter

                            .CanUseMyriadSchedule = False
                            .CanUsePlayoutRemote = True
                        End With

                        With presenterMyriadPermissions.MediaItems
                            .CanEditLocalJumps = False
                            .CanEditPersonalJumps = True
                            .CanEditSharedJumps = False
                            ' Presenters can import remotely, export locally and export personal
                            ' media remotely, while shared jumps and remote export stay off.
                            .CanImportRemotely = True
                            .CanExportLocally = True
                            .CanExportPersonalMediaRemotely = True
                            .CanExportRemotely = False
                            .CanImportMediaPacks = False
                            .CanPublishItems = False
                            .CanEditMediaItemCommandDetails = False
                            .CanEditMediaItemStreamDetails = False
                            .WriteRanges.Clear()
                        End With

                        With presenterMyriadPermissions.Favourites
                            .CanEditPersonal = True
                            .CanEditShared = False
                        End With

                        With presenterMyriadPermissions.Log
                            ' Presenters may edit the log and record voice links, but mass edits,
                            ' lock changes and editing the on-air hour anywhere stay off.
                            .CanEditLog = True
                            .CanMassEditLog = False
                            .CanEditOnAirHourAnywhere = False
                            .CanLockUnlockItems = False
                            .CanMassEditLogRemotely = False
                            .CanRecordVoiceLinks = True
                            .RestrictStationAccess = False
                        End With

                        With presenterMyriadPermissions.News
                            ' Presenters may use news and edit stories but cannot approve them or
                            ' change news settings.
                            .CanUseMyriadNews = True
                            .CanEditStories = True
                            .CanApproveStories = False
                            .CanEditSettings = False
                        End With

                        presenterMyriadPermissions.Reports.CanRunPlayLogReports = False

                        With presenterMyriadPermissions.StationConnections
                            .CanStartStopEncoders = False
                            ' Presenters may update now-playing information but cannot start or
                            ' stop encoders.
                            .CanUpdateNowPlayingInformation = True
                        End With

                        presenterMyriadPermissions.SyncMyriadPermissionsToPermissions(presenterPermissionsList)
                        Await (directoryDb.WriteSecurityGroupPermissionsAsync(presenterSecurityGroup.Reference, presenterPermissionsList, silentMode))
                    End If
                End If

                ' Producers get wider rights than Presenters, including schedule clocks, media
                ' publishing and story approval, but not application, database or directory
                ' settings.
                Dim producerSecurityGroup = securityGroups.Where(Function(g) g.Description.Equals("Producers", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                If producerSecurityGroup IsNot Nothing Then
                    Dim producerPermissionsList = Await (directoryDb.ReadSecurityGroupPermissionsAsync(producerSecurityGroup.Reference, silentMode))
                    If producerPermissionsList IsNot Nothing Then
                        'ideally, properly set up
                        Dim producerPermissions = New DirectoryPermissions()
                        producerPermissions.SyncFromPermissions(producerPermissionsList)

                        producerPermissions.CanEditDirectorySettings = False
                        producerPermissions.CanEditContacts = True
                        producerPermissions.CanEditUsers = True
                        producerPermissions.CanEditUsersAnywhere = True
                        ' Producers may edit contacts and users anywhere and view user history,
                        ' directory rights that Presenters and New Users do not get.
                        producerPermissions.CanViewUserHistory = True

                        producerPermissions.SyncToPermissions(producerPermissionsList)

                        Dim producerMyriadPermissions = New MyriadPermissions()

                        producerMyriadPermissions.SyncMyriadPermissionsFromPermissions(producerPermissionsList)

                        With producerMyriadPermissions.General
                            .CanEditApplicationSettings = False
                            .CanEditDatabaseSettings = False
                            .CanEditStationAttributes = True
                            .CanAccessRemotely = True

                            .CanChangeStation = True
                            .CanEditLiveReadScripts = True
                            .CanEditScheduleClocks = True
                            .CanSetMediaItemScheduling = True
                            .CanUseMyriadAnywhereLive = True
                            .MyriadAnywhereLiveRole = GeneralPermissions.MyriadAnywhereLiveRoleEnum.Producer

                            ' Producers are the first group here to set the sync flags: read on,
                            ' write off.
                            .CanSyncRead = True
                            .CanSyncWrite = False

                            .CanUseMyriadSchedule = True
                            .CanUsePlayoutRemote = True
                        End With

                        With producerMyriadPermissions.MediaItems
                            .CanEditLocalJumps = True
                            .CanEditPersonalJumps = True
                            .CanEditSharedJumps = True
                            .CanImportRemotely = True
                            .CanExportLocally = True
                            .CanExportPersonalMediaRemotely = True
                            .CanExportRemotely = True
                            .CanImportMediaPacks = True
                            .CanPublishItems = True
                            .CanEditMediaItemCommandDetails = True
                            ' WriteRanges is not cleared for Producers, so any stored ranges are
                            ' kept as loaded.
                            .CanEditMediaItemStreamDetails = True
                        End With

                        With producerMyriadPermissions.Favourites
                            .CanEditPersonal = True
                            .CanEditShared = True
                        End With

                        With producerMyriadPermissions.Log
                            .CanEditLog = True
                            .CanMassEditLog = True
                            .CanEditOnAirHourAnywhere = True
                            .CanLockUnlockItems = True
                            .CanMassEditLogRemotely = True
                            .CanRecordVoiceLinks = True
                            .RestrictStationAccess = False
                        End With

                        With producerMyriadPermissions.News
                            .CanUseMyriadNews = True
                            .CanEditStories = True
                            .CanApproveStories = True
                            .CanEditSettings = False
                        End With

                        ' This With block sets nothing, so Producers keep the Reports values read
                        ' from the list.
                        With producerMyriadPermissions.Reports
                        End With

                        With producerMyriadPermissions.StationConnections
                            .CanStartStopEncoders = True
                            .CanUpdateNowPlayingInformation = True
                        End With

                        producerMyriadPermissions.SyncMyriadPermissionsToPermissions(producerPermissionsList)
                        ' Producers are saved before Administrators, so a failure here leaves the
                        ' Administrators group unchanged.
                        Await (directoryDb.WriteSecurityGroupPermissionsAsync(producerSecurityGroup.Reference, producerPermissionsList, silentMode))
                    End If
                End If

                ' Administrators get every directory and Myriad flag in this method turned on,
                ' except RestrictStationAccess, which stays False as it does for every group.
                Dim administratorSecurityGroup = securityGroups.Where(Function(g) g.Description.Equals("Administrators", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                If administratorSecurityGroup IsNot Nothing Then
                    Dim administratorPermissionsList = Await (directoryDb.ReadSecurityGroupPermissionsAsync(administratorSecurityGroup.Reference, silentMode))
                    If administratorPermissionsList IsNot Nothing Then
                        'ideally, properly set up
                        Dim administratorPermissions = New DirectoryPermissions()
                        administratorPermissions.SyncFromPermissions(administratorPermissionsList)

                        administratorPermissions.CanEditDirectorySettings = True
                        administratorPermissions.CanEditContacts = True
                        administratorPermissions.CanEditUsers = True
                        administratorPermissions.CanEditUsersAnywhere = True
                        administratorPermissions.CanViewUserHistory = True

                        administratorPermissions.SyncToPermissions(administratorPermissionsList)

                        Dim administratorMyriadPermissions = New MyriadPermissions()

                        administratorMyriadPermissions.SyncMyriadPermissionsFromPermissions(administratorPermissionsList)

                        With administratorMyriadPermissions.General
                            .CanEditApplicationSettings = True
                            .CanEditDatabaseSettings = True
                            .CanEditStationAttributes = True
                            .CanAccessRemotely = True

                            .CanChangeStation = True
                            .CanEditLiveReadScripts = True
                            .CanEditScheduleClocks = True
                            .CanSetMediaItemScheduling = True
                            .CanSyncRead = True
                            ' Administrators are the only group given sync write access.
                            .CanSyncWrite = True
                            .CanUseMyriadAnywhereLive = True
                            ' Administrators share the Producer role for Anywhere Live; no
                            ' separate role value is used.
                            .MyriadAnywhereLiveRole = GeneralPermissions.MyriadAnywhereLiveRoleEnum.Producer

                            .CanUseMyriadSchedule = True
                            .CanUsePlayoutRemote = True
                        End With

                        With administratorMyriadPermissions.MediaItems
                            .CanEditLocalJumps = True
                            .CanEditPersonalJumps = True
                            .CanEditSharedJumps = True
                            .CanImportRemotely = True
                            .CanExportLocally = True
                            .CanExportPersonalMediaRemotely = True
                            .CanExportRemotely = True
                            .CanImportMediaPacks = True
                            .CanPublishItems = True
                            .CanEditMediaItemCommandDetails = True
                            .CanEditMediaItemStreamDetails = True
                        End With

                        With administratorMyriadPermissions.Favourites
                            .CanEditPersonal = True
                            .CanEditShared = True
                        End With

                        With administratorMyriadPermissions.Log
                            .CanEditLog = True
                            .CanMassEditLog = True
                            .CanEditOnAirHourAnywhere = True
                            .CanLockUnlockItems = True
                            .CanMassEditLogRemotely = True
                            .CanRecordVoiceLinks = True
                            .RestrictStationAccess = False
                        End With

                        With administratorMyriadPermissions.News
                            .CanUseMyriadNews = True
                            .CanEditStories = True
                            .CanApproveStories = True
                            ' News settings editing is granted only to Administrators among the
                            ' four groups.
                            .CanEditSettings = True
                        End With

                        With administratorMyriadPermissions.Reports
                            ' Play log reports are enabled only for Administrators; New Users and
                            ' Presenters have them set off, and Producers keep the stored value.
                            .CanRunPlayLogReports = True
                        End With

                        With administratorMyriadPermissions.StationConnections
                            .CanStartStopEncoders = True
                            .CanUpdateNowPlayingInformation = True
                        End With

                        administratorMyriadPermissions.SyncMyriadPermissionsToPermissions(administratorPermissionsList)
                        ' Administrators are written last, so any earlier failure leaves this
                        ' group unchanged.
                        Await (directoryDb.WriteSecurityGroupPermissionsAsync(administratorSecurityGroup.Reference, administratorPermissionsList, silentMode))
                    End If
                End If

            End If
            ' Reached after the update blocks, whether or not any of the four groups was found and
            ' written.
            Return True
        Catch ex As Exception
            ' One report covers a failure from any read or write above, using the resource text
            ' and silentMode.
            ___BRDebug.ReportError(My.Resources.DatabaseResources.CheckingDefaultSecurityGroupInformationInDirectoryDatabaseText, ex, silentMode)
        End Try
        ' Reached only after the catch, so a reported exception returns True, the same value as a
        ' completed update.
        Return True
    End Function

End Class
