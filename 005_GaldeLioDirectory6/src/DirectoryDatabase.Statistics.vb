' Gathers directory settings and row counts from the SQL database and sends them to analytics as
' separate named events. Each event's dictionary starts as its own copy of the caller's shared
' properties, so every event carries them and the caller's dictionary is never changed. The
' settings event goes first; then one connection is opened and the count queries run in groups,
' each group inside its own Try. A failed group is reported, and its event is still sent with
' whatever keys were added before the failure. Being an Async Sub, the method cannot be awaited,
' so callers get no signal when it finishes.
Imports System.Data.SqlClient

Partial Public Class DirectoryDatabase

    ''' <summary>
    ''' Sends database statistics to the analytics
    ''' </summary>
    Public Async Sub SendDatabaseStatisticsAsync(sharedProps As Dictionary(Of String, String), silentMode As Boolean)

        ' When metrics are not initialized the method returns at once: no event, no metric and no
        ' error report.
        If Not GaldeLio.Common6.Metrics.IsInitialized Then Exit Sub

        ' Started first so the duration metric covers the settings event, the connection opening
        ' and every query.
        Dim timer = Stopwatch.StartNew

        ' A Nothing argument becomes an empty dictionary because every event dictionary below is
        ' built by the copy constructor, which throws on Nothing.
        If IsNothing(sharedProps) Then sharedProps = New Dictionary(Of String, String)

        Try

            ' Add some extra custom props:
            Dim props As New Dictionary(Of String, String)(sharedProps)
            ' Boolean settings go through CStr, so they arrive as "True" or "False".
            With DirectorySettings
                props("CompanyName") = .CompanyName
                props("AllowLoginViaEmailAddress") = CStr(.AllowLoginViaEmailAddress)
                props("PrimaryEmailAddressesMustBeUnique") = CStr(.PrimaryEmailAddressesMustBeUnique)
                props("AllowBlankPasswords") = CStr(.AllowBlankPasswords)
                props("AutomaticallyAddUsers") = CStr(.AutomaticallyAddUsers)
                props("IsMFAEnabled") = CStr(.IsMFAEnabled)
                props("IsMFAEnabledLocalAuth") = CStr(.IsMFAEnabledLocalAuth)
                props("IsMFAEnabledRemoteAuth") = CStr(.IsMFAEnabledRemoteAuth)
                props("IsMFARequiredRemoteAuth") = CStr(.IsMFARequiredRemoteAuth)
                props("IsLDAPEnabled") = CStr(.IsLDAPEnabled)
            End With

            ' Sent before the database is opened, so settings still reach analytics when the
            ' connection later fails.
            MetricsWatcher.TrackEvent("Settings", props, Nothing)

            ' If opening fails, control jumps to the outer Catch, and none of the statistics
            ' events or the duration metric are sent.
            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' ***************************************************************************************************************************
                ' Count total contacts, users and active accounts in the database

                Dim properties As New Dictionary(Of String, String)(sharedProps)

                ' Both stay zero until their queries succeed. They are kept in variables because
                ' the total is built from them later.
                Dim usersCount As Integer
                Dim contactsCount As Integer
                ' One failing query skips the rest of this block. Counts already added stay in
                ' properties and are still sent with the Contacts.Statistics event.
                Try

                    ' ***************************************************************************************************************************
                    ' Get contacts count
                    Using contactCommand As New SqlCommand("SELECT count(Reference) from Contacts where ([LoginName] is null OR [LoginName]='')", connection)
                        ' A row counts as a plain contact when LoginName is null or empty. Users
                        ' are rows with a non-blank LoginName, so the two counts split the table.
                        contactsCount = CInt(Await contactCommand.ExecuteScalarAsync())
                        ' Dictionary.Add throws on a duplicate key, so a shared property with the
                        ' same name would end this block early.
                        properties.Add("contactsCount", ToInvariantString(contactsCount))
                    End Using

                    ' ***************************************************************************************************************************
                    ' Get users count:
                    Using usersCommand As New SqlCommand("SELECT count([Reference]) FROM [Contacts] WHERE [LoginName]>''", connection)
                        usersCount = CInt(Await usersCommand.ExecuteScalarAsync())
                        properties.Add("usersCount", ToInvariantString(usersCount))
                    End Using

                    ' ***************************************************************************************************************************
                    ' Calculate contacts with active directory accounts:
                    Using adCommand As New SqlCommand("SELECT count([Reference]) FROM [Contacts] WHERE UseADAccountName<>0", connection)
                        ' Any non-zero UseADAccountName counts. A null value fails the comparison
                        ' and is not counted.
                        Dim adUsersCount As Integer = CInt(Await adCommand.ExecuteScalarAsync())
                        properties.Add("adUsersCount", ToInvariantString(adUsersCount))
                    End Using

                    ' ***************************************************************************************************************************
                    ' Calculate contacts with OTP accounts:
                    Using otpCommand As New SqlCommand("SELECT count([Reference]) FROM [Contacts] WHERE [OTPKey]>''", connection)
                        Dim otpUsersCount As Integer = CInt(Await otpCommand.ExecuteScalarAsync())
                        properties.Add("otpUsersCount", ToInvariantString(otpUsersCount))
                    End Using

                    ' ***************************************************************************************************************************
                    ' Users with blank passwords
                    Using blankPasswordCommand As New SqlCommand("SELECT COUNT(Reference) from Contacts where ([LoginName]>'' AND ([Password] is null OR [Password]=''))", connection)
                        ' Only rows with a login name are checked, so plain contacts with no
                        ' password are not counted here.
                        Dim blankPasswordCount As Integer = CInt(Await blankPasswordCommand.ExecuteScalarAsync())
                        properties.Add("usersWithBlankPasswords", ToInvariantString(blankPasswordCount))
                    End Using

                    ' ***************************************************************************************************************************
                    ' Total Accounts
                    properties.Add("totalContactsCount", ToInvariantString(usersCount + contactsCount))


                    ' ***************************************************************************************************************************
                    ' Calculate active user tokens 
                    Using activeUserTokenCommand As New SqlCommand("SELECT COUNT(Reference) from [UserSecurityTokens] where ([Status]=0 AND UserSecurityTokens.ExpiresUtc>=GETUTCDATE() )", connection)
                        ' A token counts when its Status is 0 and its expiry is not yet past by
                        ' the server's UTC clock at query time.
                        Dim activeTokenCount As Integer = CInt(Await activeUserTokenCommand.ExecuteScalarAsync())
                        properties.Add("activeUserTokenCount", ToInvariantString(activeTokenCount))
                    End Using

                Catch ex As Exception

                    ' After reporting, execution continues with the extended queries, using the
                    ' same connection.
                    ReportError(My.Resources.DirectoryStringResources.ReadingBasicContactStatsErrorText, ex, silentMode, False)

                End Try

                ' ***************************************************************************************************************************
                ' Extended properties that involve string searching within the database:
                Try

                    ' A contact is counted once when any of its three email columns is non-blank,
                    ' however many it has.
                    Using emailsCommand As New SqlCommand("SELECT count(reference) FROM Contacts WHERE ([Email1]>'' OR [Email2]>'' OR [Email3]>'')", connection)
                        Dim contactsWithEmail As Integer = CInt(Await emailsCommand.ExecuteScalarAsync())
                        properties.Add("contactsWithEmailsCount", ToInvariantString(contactsWithEmail))
                    End Using


                    ' ***************************************************************************************************************************
                    ' How many contacts have an organisation name supplied?
                    Using companyCommand As New SqlCommand("SELECT count(reference) FROM Contacts WHERE [Company]>''", connection)
                        Dim contactsWithCompany As Integer = CInt(Await companyCommand.ExecuteScalarAsync())
                        properties.Add("contactsWithCompanyCount", ToInvariantString(contactsWithCompany))
                    End Using

                Catch ex As Exception

                    ReportError(My.Resources.DirectoryStringResources.ReadingBasicExtendedContactStatsErrorText, ex, silentMode, False)

                End Try

                ' Sent whether or not the two blocks above failed, so it can hold only the shared
                ' properties plus some of the counts.
                MetricsWatcher.TrackEvent("Contacts.Statistics", properties, Nothing)

                ' ***************************************************************************************************************************
                ' Send the category counts:
                Dim categoryProps As New Dictionary(Of String, String)(sharedProps)
                ' The category, security group and event sections follow one pattern: a fresh
                ' dictionary, one count query, and an event sent even when the query fails.
                Try

                    Using categoriesCommand As New SqlCommand("SELECT COUNT([Reference]) FROM [ContactCategories]", connection)
                        Dim categoriesCount As Integer = CInt(Await categoriesCommand.ExecuteScalarAsync)
                        categoryProps.Add("categoriesCount", ToInvariantString(categoriesCount))
                    End Using

                Catch ex As Exception

                    ReportError(My.Resources.DirectoryStringResources.ReadingBasicCategoryStatsErrorText, ex, silentMode, False)

                End Try

                MetricsWatcher.TrackEvent("Category.Statistics", categoryProps, Nothing)

                ' ***************************************************************************************************************************
                ' Send the Security Group Counts:
                Dim securityGroupProps As New Dictionary(Of String, String)(sharedProps)
                Try

                    Using securityGroupCommand As New SqlCommand("SELECT COUNT([Reference]) FROM [SecurityGroups]", connection)
                        Dim securityGroupCount As Integer = CInt(Await securityGroupCommand.ExecuteScalarAsync)
                        ' The count is formatted with CStr here, where the contact counts use
                        ' ToInvariantString.
                        securityGroupProps.Add("securityGroupsCount", CStr(securityGroupCount))
                    End Using

                Catch ex As Exception

                    ReportError(My.Resources.DirectoryStringResources.ReadingBasicSecurityGroupStatsErrorText, ex, silentMode, False)

                End Try

                MetricsWatcher.TrackEvent("SecurityGroup.Statistics", securityGroupProps, Nothing)

                ' ***************************************************************************************************************************
                ' Send the Event Counts:
                Dim eventProps As New Dictionary(Of String, String)(sharedProps)
                Try

                    Using eventCommand As New SqlCommand("SELECT COUNT([Reference]) FROM [Events]", connection)
                        Dim eventCount As Integer = CInt(Await eventCommand.ExecuteScalarAsync)
                        eventProps.Add("eventsCount", CStr(eventCount))
                    End Using

                Catch ex As Exception

                    ReportError(My.Resources.DirectoryStringResources.ReadingBasicEventStatsErrorText, ex, silentMode, False)

                End Try

                MetricsWatcher.TrackEvent("Event.Statistics", eventProps, Nothing)

            End Using

            ' Reached only when the connection block finishes. A run that took 850 ms sends 850 as
            ' StatisticsLoadDuration.
            MetricsWatcher.TrackMetric("StatisticsLoadDuration", timer.ElapsedMilliseconds, Nothing)

        Catch ex As Exception

            ' Catches connection failures and anything else not handled by the inner catches, so
            ' no exception escapes the Async Sub.
            ReportError(My.Resources.DirectoryStringResources.OpeningDatabaseForStatsErrorText, ex, silentMode, False)

        End Try

    End Sub
End Class
