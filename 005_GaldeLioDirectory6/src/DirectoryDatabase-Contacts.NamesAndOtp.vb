' Reads a contact's name, company and login name from the Contacts table, and manages the
' contact's one-time-password key. Each database method opens its own connection from
' SqlConnectionSettings and passes the contact reference as a parameter. Setting a key first loads
' the contact and checks it, then updates the row and records an audit event. Verifying a code
' reads the stored key and passes it with the code to MFAHandler, so it depends on a key having
' been stored through the update path.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Returns the name and company for the specified person
    ''' </summary>
    ''' <param name="reference">The reference for the person</param>
    ''' <param name="silentMode">Indicates if errors should be returned silently or not</param>
    Public Async Function ReadContactNameAsync(ByVal reference As Integer, ByVal silentMode As Boolean) As Task(Of Tuple(Of String, String))

        ' Failures here are rethrown to the caller rather than wrapped in a result object, unlike
        ' ReadContactLoginNameAsync.
        Try

            Using conn _
                    As SqlConnection = _
                        Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, _
                                                                               silentMode)


                Using comm _
                        As New SqlCommand("SELECT [Name],[Company] FROM [Contacts] WHERE [Reference] = @Reference", _
                                          conn)

                    comm.Parameters.AddWithValue("@Reference", reference)

                    Using reader _
                            As SqlDataReader = Await comm.ExecuteReaderAsync()

                        Dim name As String = ""

                        Dim company As String = ""

                        ' Only the first matching row is read. An unknown reference returns a
                        ' tuple of two empty strings, not Nothing.
                        If Await reader.ReadAsync() Then

                            ' Concatenating with an empty string turns a DBNull column into ""
                            ' instead of raising a cast error.
                            name = reader("Name") & ""

                            company = reader("Company") & ""

                        End If


                        Return New Tuple(Of String, String)(name, _
                                                            company)

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Dim failMessage As String = String.Format("Failed to read contact name : {0}", _
                                                      ex.Message)

            ' A bare Throw rethrows the original exception with its stack trace intact.
            Throw

        End Try

    End Function


    ''' <summary>
    ''' Returns the login name for the specified contact
    ''' </summary>
    ''' <param name="reference">The reference for the person</param>
    Public Async Function ReadContactLoginNameAsync(ByVal reference As Integer) As Task(Of StringResult)

        Try

            Using conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, _
                                                                                                True)

                Using comm _
                        As New SqlCommand("SELECT [LoginName] FROM [Contacts] WHERE [Reference] = @Reference", _
                                          conn)

                    comm.Parameters.AddWithValue("@Reference", reference)


                    ' ExecuteScalarAsync yields Nothing when no row matches, so an unknown
                    ' reference gives a StringResult holding Nothing.
                    Dim result As String = Await comm.ExecuteScalarAsync()


                    Return New StringResult(result)

                End Using

            End Using

        Catch ex As Exception
            Dim failMessage As String = ReportError(Nothing, _
                                                    My.Resources.DirectoryStringResources.ReadingContactsLoginNameFromDatabaseErrorText, _
                                                    ex, _
                                                    True, _
                                                    False)

            ' Errors are not thrown here. The exception and the reported message travel back
            ' inside the StringResult.
            Return New StringResult(Nothing, ex) With _
                {.FailMessage = failMessage}

        End Try

    End Function


    ''' <summary>
    ''' Updates OTP information for a user
    ''' </summary>
    Public Async Function ChangeUserOTPKeyAsync(ByVal reference As Integer, ByVal otpKey As String) As Task(Of Boolean)

        ' Both checks below throw DirectoryException before any connection is opened. These
        ' exceptions are outside the Try block, so they reach the caller rather than being logged.
        Dim contact As Contact = Await ReadContactAsync(reference, True)

        If contact Is Nothing Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.UserCannotBeFoundErrorText)
        End If

        If contact.IsSystemAccount Then
            Throw _
                New DirectoryException(String.Format(My.Resources.DirectoryStringResources.CannotChangeOTPForSystemAccountErrorText,
                                                      DirectoryShared.DIRECTORY_DESCRIPTION))
        End If


        Dim success As Boolean = False

        Try

            Dim result As Integer

            Using conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, _
                                                                                                False)

                Using comm As New SqlCommand("UPDATE [Contacts] SET [OTPKey] = @newOTPKey,[LastPasswordSetDate] = GETUTCDATE()  WHERE [Reference] = @Reference", _
                                             conn)

                    ' A blank or whitespace key is stored as NULL, which clears the OTP key.
                    ' VerifyUserOTPCodeAsync then reports NoOTPKey for this contact.
                    comm.Parameters.AddWithValue("@newOTPKey", If(Not String.IsNullOrWhiteSpace(otpKey), CObj(otpKey), DBNull.Value))
                    ' The reference comes from the loaded contact rather than the argument, so the
                    ' update targets the row that passed the checks above.
                    comm.Parameters.AddWithValue("@Reference", contact.Reference)

                    result = Await comm.ExecuteNonQueryAsync()

                End Using


                ' Success requires exactly one updated row. For example, if the contact is removed
                ' between the read and the update, zero rows change and the method returns False.
                success = (result = 1)

            End Using

        Catch ex As Exception
            success = False
            ReportError(Nothing, _
                        "changing the user OTP information", _
                        ex, _
                        True, _
                        False)

        End Try

        ' The audit event is built whether the update succeeded or failed. Only its status
        ' differs, and only success is tracked as a metric.
        Dim evt As New EventItem(201, _
                                 DirectoryDatabaseEventsEnum.Information) With _
            {.IsSystemEvent = False,
             .ContactReference = contact.Reference,
             .Notes = String.Format(My.Resources.DirectoryStringResources.ChangedOTPInformationViaText, _
                                    _ProductInfo.ProductName)}


        If success Then
            evt.Status = DirectoryEventStatusEnum.Success
            MetricsWatcher.TrackEvent("UserPasswordOTPChanged")
        Else
            evt.Status = DirectoryEventStatusEnum.Failed
        End If

        ' The event is written after the update's connection has been disposed.
        Await AddEventAsync(evt)


        Return success

    End Function


    ''' <summary>
    ''' Verifies an OTP code for the specified contact
    ''' </summary>
    Public Async Function VerifyUserOTPCodeAsync(ByVal contactReference As Integer,
                                                 ByVal code As String) As Task(Of VerifyUserOTPCodeResult)

        ' A missing or whitespace key ends verification early, without calling MFAHandler.
        Dim otpKey As String = Await ReadUserOTPKeyAsync(contactReference)

        If String.IsNullOrWhiteSpace(otpKey) Then
            ___BRDebug.ExitMethod("No OTPKey found")
            Return VerifyUserOTPCodeResult.NoOTPKey
        End If

        Dim result As Boolean = MFAHandler.VerifyOTPCode(otpKey,
                                                         code)
        ___BRDebug.ExitMethod($"Result: {result}")
        ' The Boolean from MFAHandler is converted to a VerifyUserOTPCodeResult value: 255 when
        ' the code verifies and 0 when it does not.
        Return If(result, 255, 0)

    End Function


End Class
