' Reads, writes and deletes rows of the Credentials table through connections obtained from the
' MyriadDatabase passed to the constructor. Reads fill a CredentialInfo, or a typed Credential
' subclass when secrets are wanted, and decode the stored secret according to its SecretVersion
' column. WriteCredentialAsync chooses between UPDATE and INSERT from the Reference and always
' stores the secret AES-encrypted as version 1. When a list query for ILM credentials finds
' nothing, the JSON setting "InternetServices.IlmCredentials" is decrypted, written as a new row
' and returned. Every public method reports failure through its result object rather than by
' throwing.
Imports System.Threading.Tasks
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.IlmClient
Imports Newtonsoft.Json

Namespace Credentials
    ''' <summary>
    ''' Each public method opens and disposes its own connection, so an instance keeps no state
    ''' between calls beyond the database it was built with.
    ''' </summary>
    Public Class CredentialsStorage
        ''' <summary>
        ''' Provides new connections, the database settings and the CredentialsStorage used for the
        ''' ILM migration write.
        ''' </summary>
        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
        End Sub

#Region "Read"

        ''' <summary>
        ''' Picks the concrete class for a credential type so type-specific fields can be set later:
        ''' ILM yields UsernamePasswordClientSecretCredential, PromoOnly yields
        ''' UsernamePasswordCredential, and every other value, including Unknown, yields a plain
        ''' Credential.
        ''' </summary>
        Private Shared Function GetNewCredential(credType As CredentialTypeEnum) As Credential
            Select Case credType
                Case CredentialTypeEnum.ILM
                    Return New UsernamePasswordClientSecretCredential With {.CredentialType = credType}
                Case CredentialTypeEnum.PromoOnly
                    Return New UsernamePasswordCredential With {.CredentialType = credType}
                Case Else
                    Return New Credential With {.CredentialType = credType}
            End Select
        End Function

        ''' <summary>
        ''' Copies the non-secret columns shared by every query here; a Credential can be passed
        ''' because it is stored in CredentialInfo lists, so the reader must include all eight
        ''' columns named below.
        ''' </summary>
        Private Sub FillCredential(reader As SqlDataReader, credentialInfo As CredentialInfo)
            credentialInfo.Reference = SafeItem(reader, "Reference", 0)
            credentialInfo.Guid = SafeItem(reader, "Guid", Guid.Empty)
            credentialInfo.LastModifiedDateTimeUtc = SafeItem(reader, "LastModifiedDateTimeUtc", Date.MinValue)
            ' StationId is nullable, so a DB NULL leaves the property untouched instead of turning
            ' it into the SafeItem default of 0.
            If Not IsDBNull(reader("StationId")) Then credentialInfo.StationId = SafeItem(reader, "StationId", 0)
            credentialInfo.CredentialType = SafeItem(reader, "CredentialType", CredentialTypeEnum.Unknown)
            credentialInfo.CredentialTypeReference = SafeItem(reader, "CredentialTypeReference", String.Empty)
            credentialInfo.DisplaySummary = SafeItem(reader, "DisplaySummary", String.Empty)
            credentialInfo.ItemStatus = SafeItem(reader, "ItemStatus", CType(0, ItemStatusFlags))
        End Sub

        ''' <summary>
        ''' Reads one credential's descriptive columns by Reference without touching the secret,
        ''' returning a result holding the CredentialInfo, an empty result when no row matches, or a
        ''' result carrying the error message and exception.
        ''' </summary>
        Public Async Function ReadCredentialInfoAsync(reference As Integer) As Task(Of ObjectResult(Of CredentialInfo))
            Debug.EnterMethod($"Reference: {reference}")
            Try
                Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Using dbCmd = dbConn.CreateCommand
                        ' The Secret and SecretVersion columns are left out, so no decryption
                        ' takes place on this path.
                        dbCmd.CommandText = "SELECT [Reference],[Guid],[LastModifiedDateTimeUtc],[StationId],[CredentialType],[CredentialTypeReference],[DisplaySummary],[ItemStatus] FROM [dbo].[Credentials] WHERE [Reference]=@Reference"
                        dbCmd.Parameters.AddWithValue("@Reference", reference)
                        Using reader = Await dbCmd.ExecuteReaderAsync
                            If Await reader.ReadAsync Then
                                Dim credentialInfo As New CredentialInfo
                                FillCredential(reader, credentialInfo)
                                Dim message As String = "Success"
                                Debug.Append(message)
                                Return New ObjectResult(Of CredentialInfo)(credentialInfo)
                            Else
                                Dim message As String = "No Credential found"
                                Debug.Append(message)
                                ' The parameterless result marks "not found" and is distinct from
                                ' the error result built in the Catch block.
                                Return New ObjectResult(Of CredentialInfo)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Dim message As String = Debug.ReportError($"reading Credential Reference ({reference}) from the database", ex)
                Return New ObjectResult(Of CredentialInfo)(message, ex)
            Finally
                Debug.ExitMethod
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as ReadCredentialInfoAsync but also reads the secret, returning a
        ''' type-specific Credential subclass with Secret decoded.
        ''' </summary>
        Public Async Function ReadCredentialAsync(reference As Integer) As Task(Of ObjectResult(Of Credential))
            Debug.EnterMethod($"Reference: {reference}")
            Try
                Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Using dbCmd = dbConn.CreateCommand
                        dbCmd.CommandText = "SELECT [Reference],[Guid],[LastModifiedDateTimeUtc],[StationId],[CredentialType],[CredentialTypeReference],[DisplaySummary],[Secret],[SecretVersion],[ItemStatus] FROM [dbo].[Credentials] WHERE [Reference]=@Reference"
                        dbCmd.Parameters.AddWithValue("@Reference", reference)
                        Using reader = Await dbCmd.ExecuteReaderAsync
                            If Await reader.ReadAsync Then
                                ' The type column is read before FillCredential so the object is
                                ' created as the right subclass; FillCredential then sets
                                ' CredentialType again from the same column.
                                Dim credential As Credential = GetNewCredential(SafeItem(reader, "CredentialType", CredentialTypeEnum.Unknown))
                                FillCredential(reader, credential)
                                Dim storedSecret As String = SafeItem(reader, "Secret", String.Empty)
                                ' A NULL or empty Secret column yields String.Empty, which fails
                                ' this test and leaves Secret unset.
                                If storedSecret > "" Then
                                    ' Version 0 is stored as plain text and version 1 is AES-CBC
                                    ' encrypted; any other version leaves Secret unset.
                                    Select Case SafeItem(reader, "SecretVersion", 0)
                                        Case 0
                                            credential.Secret = storedSecret
                                        Case 1
                                            credential.Secret = Crypto.CryptoAesCbc.DecryptString(storedSecret)
                                    End Select
                                End If
                                Dim message As String = "Success"
                                Debug.Append(message)
                                Return New ObjectResult(Of Credential)(credential)
                            Else
                                Dim message As String = "No Credential found"
                                Debug.Append(message)
                                Return New ObjectResult(Of Credential)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Dim message As String = Debug.ReportError($"reading Credential Reference ({reference}) from the database", ex)
                Return New ObjectResult(Of Credential)(message, ex)
            Finally
                Debug.ExitMethod
            End Try
        End Function

        ''' <summary>
        ''' Passing Nothing as the station makes the query match only rows whose StationId is NULL,
        ''' not all stations.
        ''' </summary>
        Public Async Function ReadDatabaseCredentialsAsync(credentialType As CredentialTypeEnum, includeSecrets As Boolean) As Task(Of ObjectResult(Of List(Of CredentialInfo)))
            Return Await ReadCredentialsInternalAsync(Nothing, credentialType, includeSecrets)
        End Function

        ''' <summary>
        ''' Matches only rows whose StationId equals the given id; rows with a NULL StationId are
        ''' not included.
        ''' </summary>
        Public Async Function ReadStationCredentialsAsync(stationId As Integer, credentialType As CredentialTypeEnum, includeSecrets As Boolean) As Task(Of ObjectResult(Of List(Of CredentialInfo)))
            Return Await ReadCredentialsInternalAsync(stationId, credentialType, includeSecrets)
        End Function

        ''' <summary>
        ''' Shared body of both list reads; the returned list holds Credential objects when
        ''' includeSecrets is True and plain CredentialInfo objects otherwise.
        ''' </summary>
        Private Async Function ReadCredentialsInternalAsync(stationId As Integer?, credentialType As CredentialTypeEnum, includeSecrets As Boolean) As Task(Of ObjectResult(Of List(Of CredentialInfo)))
            Debug.EnterMethod($"StationId: {If(stationId.HasValue, stationId.Value.ToString, "NULL")}, CredentialType: {credentialType}")
            Try
                Dim credentialList As New List(Of CredentialInfo)
                Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Using dbCmd = dbConn.CreateCommand
                        ' The secret columns are added only when requested, so rows read without
                        ' them must not reach the secret-decoding branch below.
                        Dim fields As String = "[Reference],[Guid],[LastModifiedDateTimeUtc],[StationId],[CredentialType],[CredentialTypeReference],[DisplaySummary],[ItemStatus]"
                        If includeSecrets Then
                            fields &= ",[Secret],[SecretVersion]"
                        End If
                        ' The OR makes one statement serve both cases: with @StationId = 5 only
                        ' rows with StationId 5 match, and with @StationId NULL the equality never
                        ' holds, so only rows whose StationId IS NULL match.
                        dbCmd.CommandText = $"SELECT {fields} FROM [dbo].[Credentials] WHERE ([StationId]=@StationId OR (@StationId IS NULL AND [StationId] IS NULL)) AND [CredentialType]=@CredentialType"
                        If stationId.HasValue Then
                            dbCmd.Parameters.AddWithValue("@StationId", stationId.Value)
                        Else
                            dbCmd.Parameters.AddWithValue("@StationId", DBNull.Value)
                        End If
                        ' The enum is sent as its integer value, matching how WriteCredentialAsync
                        ' stores it.
                        dbCmd.Parameters.AddWithValue("@CredentialType", CInt(credentialType))
                        Using reader = Await dbCmd.ExecuteReaderAsync
                            While Await reader.ReadAsync
                                ' Decodes each secret exactly as ReadCredentialAsync does for a
                                ' single row.
                                If includeSecrets Then
                                    Dim credential As Credential = GetNewCredential(SafeItem(reader, "CredentialType", CredentialTypeEnum.Unknown))
                                    FillCredential(reader, credential)
                                    Dim storedSecret As String = SafeItem(reader, "Secret", String.Empty)
                                    If storedSecret > "" Then
                                        Select Case SafeItem(reader, "SecretVersion", 0)
                                            Case 0
                                                credential.Secret = storedSecret
                                            Case 1
                                                credential.Secret = Crypto.CryptoAesCbc.DecryptString(storedSecret)
                                        End Select
                                    End If
                                    credentialList.Add(credential)
                                Else
                                    Dim credentialInfo As New CredentialInfo
                                    FillCredential(reader, credentialInfo)
                                    credentialList.Add(credentialInfo)
                                End If
                            End While
                        End Using
                    End Using
                End Using
                ' Fallback for ILM only: an empty result triggers conversion of the older JSON
                ' setting into a real row.
                If credentialList.Count = 0 AndAlso credentialType = CredentialTypeEnum.ILM Then
                    Dim legacySetting As String = _MyriadDatabase.DatabaseSettings("InternetServices.IlmCredentials", Nothing)
                    If legacySetting > "" Then
                        Try
                            ' The setting deserializes into IlmCredentials, whose ClientSecret and
                            ' Password are then decrypted with DbCoreShared.DecryptPassword before
                            ' being copied.
                            Dim legacyCredentials As IlmCredentials = JsonConvert.DeserializeObject(Of IlmCredentials)(legacySetting)
                            If legacyCredentials IsNot Nothing Then
                                legacyCredentials.ClientSecret = DbCoreShared.DecryptPassword(legacyCredentials.ClientSecret)
                                legacyCredentials.Password = DbCoreShared.DecryptPassword(legacyCredentials.Password)
                            End If
                            ' The cast holds because GetNewCredential returns
                            ' UsernamePasswordClientSecretCredential for the ILM type checked
                            ' above; the username doubles as the display summary.
                            Dim newCredential As UsernamePasswordClientSecretCredential = DirectCast(GetNewCredential(credentialType), UsernamePasswordClientSecretCredential)
                            newCredential.DisplaySummary = legacyCredentials.Username
                            newCredential.Username = legacyCredentials.Username
                            newCredential.Password = legacyCredentials.Password
                            newCredential.ClientSecret = legacyCredentials.ClientSecret
                            ' Persisting the converted credential means later calls find the row
                            ' and skip this fallback; it is added to the list only when the write
                            ' returns a positive Reference.
                            Dim writeResult As IntegerResult = Await _MyriadDatabase.CredentialsStorage.WriteCredentialAsync(newCredential)
                            If writeResult.Result > 0 Then
                                credentialList.Add(newCredential)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' The count covers database rows plus any credential converted from the setting.
                Dim message As String = $"Success - {credentialList.Count} credentials found"
                Debug.Append(message)
                Return New ObjectResult(Of List(Of CredentialInfo))(credentialList)
            Catch ex As Exception
                Dim message As String = Debug.ReportError($"reading Credentials for StationId ({If(stationId.HasValue, stationId.Value.ToString, "NULL")}) and CredentialType ({credentialType}) from the database", ex)
                Return New ObjectResult(Of List(Of CredentialInfo))(message, ex)
            Finally
                Debug.ExitMethod
            End Try
        End Function

#End Region

#Region "Write"

        ''' <summary>
        ''' Saves a credential and returns its Reference: a positive Reference updates that row,
        ''' while zero or a negative value inserts a new row and writes the new identity back into
        ''' the object.
        ''' </summary>
        Public Async Function WriteCredentialAsync(credential As Credential) As Task(Of IntegerResult)
            ' The null check comes before EnterMethod, so this early return has no matching
            ' ExitMethod to call.
            If credential Is Nothing Then
                Dim message As String = My.Resources.DatabaseResources.CredentialObjectNullCallingWritecredentialasyncText
                Debug.Append(message)
                Return New IntegerResult(message, Nothing)
            End If
            Debug.EnterMethod($"Reference: {credential.Reference}, Type: {credential.CredentialType}")
            Try
                Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync
                    Using dbCmd = dbConn.CreateCommand
                        ' Example: Reference 12 runs the UPDATE keyed on 12, while Reference 0
                        ' runs the INSERT, whose trailing SELECT returns the identity just
                        ' created.
                        If credential.Reference > 0 Then
                            dbCmd.CommandText = "UPDATE [dbo].[Credentials] SET [Guid]=@Guid, [LastModifiedDateTimeUtc]=@LastModifiedDateTimeUtc, [StationId]=@StationId, [CredentialType]=@CredentialType, [CredentialTypeReference]=@CredentialTypeReference, [DisplaySummary]=@DisplaySummary, [Secret]=@Secret,[SecretVersion]=@SecretVersion, [ItemStatus]=@ItemStatus WHERE [Reference]=@Reference"
                            dbCmd.Parameters.AddWithValue("@Reference", credential.Reference)
                        Else
                            dbCmd.CommandText = "INSERT INTO [dbo].[Credentials] ([Guid],[LastModifiedDateTimeUtc],[StationId],[CredentialType],[CredentialTypeReference],[DisplaySummary],[Secret],[SecretVersion],[ItemStatus]) VALUES (@Guid,@LastModifiedDateTimeUtc,@StationId,@CredentialType,@CredentialTypeReference,@DisplaySummary,@Secret,@SecretVersion,@ItemStatus); SELECT CAST(SCOPE_IDENTITY() AS INT)"
                        End If
                        ' The object's timestamp changes before the command runs, so it stays
                        ' updated even if the write later fails.
                        credential.LastModifiedDateTimeUtc = Date.UtcNow
                        dbCmd.Parameters.AddWithValue("@Guid", credential.Guid)
                        dbCmd.Parameters.AddWithValue("@LastModifiedDateTimeUtc", credential.LastModifiedDateTimeUtc)
                        ' Nothing is stored as DB NULL, which the list queries treat as a
                        ' credential not tied to any station.
                        If credential.StationId IsNot Nothing Then
                            dbCmd.Parameters.AddWithValue("@StationId", credential.StationId.Value)
                        Else
                            dbCmd.Parameters.AddWithValue("@StationId", DBNull.Value)
                        End If
                        dbCmd.Parameters.AddWithValue("@CredentialType", CInt(credential.CredentialType))
                        dbCmd.Parameters.AddWithValue("@CredentialTypeReference", If(String.IsNullOrEmpty(credential.CredentialTypeReference), DBNull.Value, credential.CredentialTypeReference))
                        dbCmd.Parameters.AddWithValue("@DisplaySummary", If(String.IsNullOrEmpty(credential.DisplaySummary), DBNull.Value, credential.DisplaySummary))
                        ' New and updated rows always get version 1, so saving a row read as
                        ' version 0 re-stores its secret encrypted.
                        Dim secretVersion As Integer = 1
                        dbCmd.Parameters.AddWithValue("@SecretVersion", secretVersion)
                        Dim realSecret As String = Nothing
                        Select Case secretVersion
                            Case 0
                                realSecret = credential.Secret
                            Case 1
                                realSecret = Crypto.CryptoAesCbc.EncryptString(credential.Secret)
                        End Select
                        ' An empty result of the secret step is stored as NULL, which the readers
                        ' treat as "no secret".
                        dbCmd.Parameters.AddWithValue("@Secret", If(String.IsNullOrEmpty(realSecret), DBNull.Value, realSecret))
                        dbCmd.Parameters.AddWithValue("@ItemStatus", CInt(credential.ItemStatus))
                        ' ExecuteNonQueryAsync returns the affected row count, so 0 means no row
                        ' had this Reference and the call fails with a not-found message.
                        If credential.Reference > 0 Then 'Update
                            Dim result As Integer = Await dbCmd.ExecuteNonQueryAsync
                            If result > 0 Then
                                Dim message As String = $"Success - Updated Reference {credential.Reference}"
                                Debug.Append(message)
                                Return New IntegerResult(credential.Reference)
                            Else
                                Dim message As String = $"No rows updated for Reference {credential.Reference}"
                                Debug.Append(message)
                                Return New IntegerResult(String.Format(My.Resources.DatabaseResources.NoCredentialFoundWithReference0Text, credential.Reference), Nothing)
                            End If
                        Else 'Insert
                            ' The batch's SELECT CAST(SCOPE_IDENTITY() AS INT) is the scalar
                            ' returned here, giving the identity created by this insert.
                            Dim rowReference As Integer = CInt(Await dbCmd.ExecuteScalarAsync)
                            credential.Reference = rowReference
                            Dim message As String = $"Success - Inserted new Reference {rowReference}"
                            Debug.Append(message)
                            Return New IntegerResult(rowReference)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' The message includes the Reference, which is still 0 when an insert fails before
                ' an identity was assigned.
                Dim message As String = Debug.ReportError(String.Format(My.Resources.DatabaseResources.WritingCredentialReference0ToDatabaseText, credential.Reference), ex)
                Return New IntegerResult(message, ex)
            Finally
                Debug.ExitMethod
            End Try
        End Function

        ''' <summary>
        ''' Deletes one row by Reference; the result is False both when no row matched and when the
        ''' command threw, with the exception attached only in the latter case.
        ''' </summary>
        Public Async Function DeleteCredentialAsync(reference As Integer) As Task(Of BooleanResult)
            Debug.EnterMethod($"Reference: {reference}")
            Try
                Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync
                    Using dbCmd = dbConn.CreateCommand
                        dbCmd.CommandText = "DELETE FROM [dbo].[Credentials] WHERE [Reference]=@Reference"
                        dbCmd.Parameters.AddWithValue("@Reference", reference)
                        Dim result As Integer = Await dbCmd.ExecuteNonQueryAsync
                        ' A positive affected-row count means the row existed and was removed.
                        If result > 0 Then
                            Dim message As String = "Success"
                            Debug.Append(message)
                            Return New BooleanResult(True)
                        Else
                            Dim message As String = "No rows deleted"
                            Debug.Append(message)
                            Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.NoCredentialFoundWithReference0Text, reference))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Dim message As String = Debug.ReportError(String.Format(My.Resources.DatabaseResources.DeletingCredentialReference0FromDatabaseText, reference), ex)
                Return New BooleanResult(False, message, ex)
            Finally
                Debug.ExitMethod
            End Try
        End Function

#End Region
    End Class

End Namespace
