' Two shared helpers pull outside data into the directory and the media items. The first reads a
' JSON secret from Azure storage and, if it holds a login name, writes it as a new allowed-login
' user with an MD5 password hash, placed in the first security group named Administrators when one
' is found. The second rewrites the JSON media location of a station or music provider item,
' replacing a "contact:" URL with the stream URL read for that contact reference. The first does
' nothing unless Azure storage reports it is connected.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods

Partial Public Class DbCoreShared

    ''' <summary>
    ''' An empty StringResult with no FailMessage means there was nothing to do (no connection or no
    ''' secret); real failures always set FailMessage.
    ''' </summary>
    Public Shared Async Function CreateDefaultUserAccountFromAzureAsync(dirDatabase As DirectoryDatabase, silentMode As Boolean) As Task(Of StringResult)
        If AzureStorage.IsConnected = True Then
            Dim resultLogin = Await AzureStorage.ReadSecretAsync("DefaultUserAccount")
            ' VB string comparison treats Nothing as an empty string, so a missing result and
            ' empty secret text both fail this test.
            If resultLogin?.Result > "" Then
                Dim accountName As String = ""

                Try
                    ' Bad JSON, or a missing "loginName" or "password" key, throws here and is
                    ' reported by the Catch, where accountName may still be empty.
                    Dim newUserJson = Newtonsoft.Json.Linq.JObject.Parse(resultLogin.Result)
                    accountName = newUserJson("loginName").ToObject(Of String)()
                    Dim pwd As String = newUserJson("password").ToObject(Of String)()

                    If accountName > "" Then
                        Dim development As New MyriadUser
                        development.LoginName = accountName
                        development.PasswordMd5 = GetMD5CheckSum(pwd)
                        development.Name = accountName
                        development.AllowLogin = True

                        Dim devGroups = Await dirDatabase.ReadSecurityGroupsByNameAsync("Administrators", False)

                        ' If no Administrators group is found, the user is still written, just
                        ' without a SecurityGroup.
                        If devGroups IsNot Nothing AndAlso devGroups.Count > 0 Then
                            development.SecurityGroup = devGroups.FirstOrDefault.Reference
                        End If

                        Dim success = Await dirDatabase.WriteContactAsync(development, silentMode)

                        If success = True Then
                            Return New StringResult(String.Format(My.Resources.DatabaseResources.CreatedNewUserAccountValueText, accountName))
                        Else
                            Return New StringResult("") With {.FailMessage = String.Format(My.Resources.DatabaseResources.FailedToCreateNewUserAccountValueText, accountName)}
                        End If
                    Else
                        Return New StringResult("") With {.FailMessage = My.Resources.DatabaseResources.DefaultUserAccountsUsernameCouldNotBeReadText}
                    End If
                Catch ex As Exception
                    Dim errMessageText = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.CreatingDefaultUserAccountForValueText, accountName), ex, silentMode)
                    Return New StringResult(CType(Nothing, String), ex) With {.FailMessage = errMessageText}
                End Try
            Else
                Return New StringResult()
            End If
        Else
            Return New StringResult()
        End If
    End Function

    Public Shared Async Function ResolveMediaItemLocationAsync(item As MediaItem, directory As DirectoryDatabase) As Task
        If item IsNot Nothing AndAlso directory IsNot Nothing Then
            Dim streamItem = item
            If streamItem.ContentType = MediaContentTypesEnum.Station Or streamItem.ContentType = MediaContentTypesEnum.MusicProvider Then
                ' Only locations containing "{" are parsed as JSON; plain URLs pass through
                ' untouched.
                If streamItem.MediaLocation.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                    Try
                        Dim mediaLink = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MediaItemStreamLocation)(streamItem.MediaLocation)
                        If mediaLink.Url.StartsWith("contact:", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Non-numeric text after "contact:" makes Convert.ToInt32 throw, and
                            ' the empty Catch then leaves the location unchanged, as a reference
                            ' of 0 does.
                            Dim contactRef = Convert.ToInt32(GetStringSection2(mediaLink.Url, "contact", ":", False, " ", True))
                            If contactRef <> 0 Then
                                Dim contactResult = Await directory.ReadContactStreamUrlAsync(contactRef)
                                ' An empty stream URL from the directory also leaves the stored
                                ' location as it was.
                                If contactResult?.Result > "" Then
                                    mediaLink.Url = contactResult?.Result
                                    streamItem.MediaLocation = Newtonsoft.Json.JsonConvert.SerializeObject(mediaLink)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
            streamItem = Nothing
        End If
    End Function
End Class
