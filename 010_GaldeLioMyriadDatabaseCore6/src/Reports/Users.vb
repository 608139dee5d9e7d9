' Builds the user summary report by reading contacts that have login names, contact categories and
' security groups from the directory database at the same time, then turning each contact into one
' UserSummaryReportItem that is added to the caller's results. The outer Users class only groups
' the report. UsersSummaryReport takes its plumbing from ReportBase and overrides
' DoCreateReportWorkAsync, which needs DirectoryDatabase to be assigned before it runs. Each item
' holds the user's category and security group descriptions, local and remote login status text,
' OTP status, personal media range and last login time, which is read one user at a time.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Research
Imports GaldeLio.MyriadPublicData.Core

Namespace Reports

    Public Class Users

#Region "Reports"

        Public Class UsersSummaryReport
            Inherits ReportBase

#Region "UsersSummaryReportItem"

            ''' <summary>
            ''' One report row per user. Properties that the work method does not fill stay at their
            ''' defaults: Nothing for text, zero for the range and the default Date for the last
            ''' login.
            ''' </summary>
            Public Class UserSummaryReportItem
                Inherits ReportItem

#Region "Argument Properties"

                Public Property LoginName As String
                Public Property FullName As String
                Public Property LastLoginDateUtc As Date
                Public Property CategoryDescription As String
                Public Property SecurityGroupDescription As String

                ''' <summary>
                ''' Copied from the user's MediaItems permissions after FillMyriadPermissions has
                ''' run, so both ends are only meaningful once permissions are filled.
                ''' </summary>
                Public Property PersonalMediaStartId As Integer
                Public Property PersonalMediaEndId As Integer

                Public Property LocalLoginStatus As String
                Public Property RemoteLoginStatus As String
                Public Property OTPStatus As String

#End Region

#Region "Argument Constructors"

                Public Sub New()

                End Sub

                ''' <summary>
                ''' The null-conditional reads let a Nothing user build an empty row, with
                ''' Reference, LoginName and FullName all left as Nothing.
                ''' </summary>
                Public Sub New(user As MyriadUser)
                    Me.Reference = user?.Reference
                    Me.LoginName = user?.LoginName
                    Me.FullName = user?.Name
                End Sub

#End Region

            End Class

#End Region

#Region "Shared Properties"

            ''' <summary>
            ''' Must be assigned before the report runs. If it is Nothing, DoCreateReportWorkAsync
            ''' returns False without reading anything or adding rows.
            ''' </summary>
            Public DirectoryDatabase As DirectoryDatabase

#End Region

#Region "Constructors"

            Public Sub New()
                MyBase.New

                Me.TitlePrefix = Directory6.My.Resources.DirectoryStringResources.UserSummaryReportText
            End Sub

#End Region
            ''' <summary>
            ''' Fixed to False, so this report does not ask for run dates.
            ''' </summary>
            Private _UsesRunDates As Boolean = False
            Public Overrides ReadOnly Property UsesRunDates As Boolean
                Get
                    Return _UsesRunDates
                End Get
            End Property

            ''' <summary>
            ''' Fixed at -1, so the report is not tied to a particular station.
            ''' </summary>
            Private _StationId As Integer = -1
            Public Overrides ReadOnly Property StationId As Integer
                Get
                    Return _StationId
                End Get
            End Property


#Region "DoCreateStreamReportWork"

            ''' <summary>
            ''' Returns True only when every contact has become a row. It returns False when the
            ''' database is missing, the contact read gives Nothing, cancellation is requested or
            ''' any exception occurs. Rows added before a cancel or an error stay in results.
            ''' </summary>
            Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)

                If Me.DirectoryDatabase Is Nothing Then Return False

                Try

                    Dim oDirectoryDatabase As DirectoryDatabase = Me.DirectoryDatabase

                    ' All three reads start before any await, so they run at the same time, and
                    ' WhenAll waits for all of them before any Result is touched.
                    Dim oContactsTask As Task(Of List(Of Contact)) = oDirectoryDatabase.ReadContactsWithLoginNameAsync(SilentMode)
                    Dim oCategoriesTask As Task(Of List(Of Category)) = oDirectoryDatabase.ReadContactCategoriesAsync(SilentMode)
                    Dim oSecurityGroupsTask As Task(Of List(Of SecurityGroup)) = oDirectoryDatabase.ReadSecurityGroupsAsync(SilentMode)

                    Await Task.WhenAll(oContactsTask, oCategoriesTask, oSecurityGroupsTask)

                    ' Each top-level category is expanded with GetSelfAndChildren, so the lookup
                    ' of a user's category reference also searches the entries each category
                    ' returns.
                    Dim oCategories As New List(Of Category)
                    If oCategoriesTask.Result IsNot Nothing Then
                        For Each oCategory As Category In oCategoriesTask.Result
                            oCategories.AddRange(oCategory.GetSelfAndChildren)
                        Next
                    End If

                    Dim oSecurityGroups As List(Of SecurityGroup) = oSecurityGroupsTask.Result

                    Dim oUsers As List(Of Contact) = oContactsTask.Result

                    If oUsers Is Nothing Then Return False

                    ' Sorting by login name sets the order of rows in the report.
                    oUsers = oUsers.OrderBy(Function(u) u.LoginName).ToList

                    For iContactIndex As Integer = 0 To oUsers.Count - 1

                        ' The contact is copied into a MyriadUser so that FillMyriadPermissions
                        ' can run. It has to run before MyriadPermissions is read for remote
                        ' access and the media range below.
                        Dim oUser As New MyriadUser
                        oUsers(iContactIndex).CloneInto(oUser)
                        oUser.FillMyriadPermissions()

                        Dim oSummaryItem As New UserSummaryReportItem(oUser)

                        With oSummaryItem

                            If progress IsNot Nothing Then
                                progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Checking0Text, oUser.Name)
                                ' VB's / is floating division, so with 4 users the second user
                                ' (index 1) reports 100 * (1 / 4) = 25. The loop body only runs
                                ' when Count is above zero.
                                progress.CurrentActionProgress = 100 * (iContactIndex / oUsers.Count)
                            End If

                            ' Cancellation is checked once per user, after the progress update and
                            ' before any lookups. A cancel returns False and leaves earlier rows
                            ' in place.
                            If ct.IsCancellationRequested Then Return False

                            ' FirstOrDefault leaves the description as Nothing when no category or
                            ' group has a matching reference.
                            .CategoryDescription = oCategories.Where(Function(c) c.Reference = oUser.Category).Select(Function(c) c.Description).FirstOrDefault
                            .SecurityGroupDescription = oSecurityGroups.Where(Function(s) s.Reference = oUser.SecurityGroup).Select(Function(s) s.Description).FirstOrDefault

                            Dim oLocalLoginStatuses As New List(Of String)
                            Dim oRemoteLoginStatuses As New List(Of String)
                            Dim oLastLoginEvent As EventItem

                            With oUser

                                If .LoginDisabled Then
                                    oLocalLoginStatuses.Add(My.Resources.DatabaseResources.LoginDisabledText)
                                    oRemoteLoginStatuses.Add(My.Resources.DatabaseResources.LoginDisabledText)
                                End If

                                ' The local login is marked as having no password when the stored
                                ' hash is blank or equals the hash of an empty string. The
                                ' comparison ignores case, so upper-case and lower-case hex
                                ' digests match.
                                If String.IsNullOrWhiteSpace(.PasswordMd5) OrElse .PasswordMd5.Equals(DirectoryShared.CreateMd5Hash(""), StringComparison.InvariantCultureIgnoreCase) Then
                                    oLocalLoginStatuses.Add(My.Resources.DatabaseResources.NoPasswordSetText)
                                End If

                                ' Remote status is also marked when the hash equals the hash of
                                ' the login name itself, in addition to the blank and
                                ' empty-password cases used for local status.
                                If String.IsNullOrWhiteSpace(.PasswordMd5) OrElse .PasswordMd5.Equals(DirectoryShared.CreateMd5Hash(.LoginName), StringComparison.InvariantCultureIgnoreCase) OrElse .PasswordMd5.Equals(DirectoryShared.CreateMd5Hash(""), StringComparison.InvariantCultureIgnoreCase) Then
                                    oRemoteLoginStatuses.Add(My.Resources.DatabaseResources.PasswordSimpleMayBeRefusedText)
                                End If

                                If Not .MyriadPermissions.General.CanAccessRemotely Then
                                    oRemoteLoginStatuses.Add(My.Resources.DatabaseResources.RemoteAccessDisabledText)
                                End If

                            End With

                            .PersonalMediaStartId = oUser.MyriadPermissions.MediaItems.PersonalMediaRangeStartId
                            .PersonalMediaEndId = oUser.MyriadPermissions.MediaItems.PersonalMediaRangeEndId
                            ' A side with no notes at all is shown as the single OK text.
                            If oLocalLoginStatuses.Count = 0 Then
                                oLocalLoginStatuses.Add(Localisation.My.Resources.GeneralResources.OkText)
                            End If
                            If oRemoteLoginStatuses.Count = 0 Then
                                oRemoteLoginStatuses.Add(Localisation.My.Resources.GeneralResources.OkText)
                            End If
                            ' Statuses are joined with a bare comma, so a disabled login with no
                            ' password reads as the disabled text, a comma, then the no-password
                            ' text.
                            .LocalLoginStatus = String.Join(",", oLocalLoginStatuses.ToArray)
                            .RemoteLoginStatus = String.Join(",", oRemoteLoginStatuses.ToArray)

                            ' MFA disabled on the login takes precedence, so a stored OTP key is
                            ' only reported as Yes when MFA is not disabled.
                            If oUser.LoginDisableMFA Then
                                .OTPStatus = Localisation.My.Resources.GeneralResources.DisabledText
                            Else
                                .OTPStatus = If(oUser.HasOTPKey, Localisation.My.Resources.GeneralResources.YesText, Localisation.My.Resources.GeneralResources.NoText)
                            End If

                            ' Awaited inside the loop, so last-login reads run one user at a time
                            ' after the parallel reads above.
                            oLastLoginEvent = Await Me.DirectoryDatabase.ReadContactLastLoginAsync(oUser.Reference, SilentMode)

                            ' With no login event, LastLoginDateUtc keeps its default Date value.
                            If oLastLoginEvent IsNot Nothing Then .LastLoginDateUtc = oLastLoginEvent.EventDateUtc

                        End With

                        results.Add(oSummaryItem)

                    Next

                Catch ex As Exception
                    ' Any failure in the reads or the loop is reported with the user-summary
                    ' message, respecting SilentMode, and the method returns False.
                    ReportError(My.Resources.DatabaseResources.ReadingUserInformationFromDatabaseToCreateUserSummaryReportText, ex, SilentMode)
                    Return False
                End Try

                Return True

            End Function

#End Region

        End Class

#End Region

    End Class

End Namespace
