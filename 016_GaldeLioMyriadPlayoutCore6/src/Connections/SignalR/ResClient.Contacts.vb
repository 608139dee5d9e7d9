Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections.RES
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Interfaces
Imports GaldeLio.MyriadDatabaseCore6.NodeRef
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

#Region "Interface Implementations"
    Public Async Function ReadContactsAsync(params As IConnectionBase.ReadContactsParams) _
        As Task(Of ObjectResult(Of List(Of FilteredContact)))

        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of FilteredContact)) With {
                .FailMessage = GeneralResources.NotConnectedText
            }
        End If
        If params Is Nothing Then
            Return New ObjectResult(Of List(Of FilteredContact)) With {
                .FailMessage = RemoteResources.InvalidRESTParamsSpecifiedText
            }
        End If
        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of FilteredContact)))("ReadContacts", params)
        Catch ex As Exception
            Dim FailMessage As String = ReportError("reading the Contacts from the remote connection", ex, True, False)
            Return New ObjectResult(Of List(Of FilteredContact))(FailMessage, ex)
        End Try
    End Function

    Public Async Function WriteContactAsync(contact As Contact, params As DirectoryDatabase.WriteParams) _
    As Task(Of IntegerResult)

        If _HubProxy Is Nothing Then
            Return New IntegerResult() With {.FailMessage = GeneralResources.NotConnectedText}
        End If
        If contact Is Nothing Then
            Return New IntegerResult() With {.FailMessage = PlayoutStringResources.InvalidContactSpecifiedText}
        End If
        Try
            Return Await _HubProxy.Invoke(Of IntegerResult)("WriteContactWithParams", contact, params)
        Catch ex As Exception
            Dim FailMessage As String = ReportError("writing the Contact to the remote connection", ex, True, False)
            Return New IntegerResult(0, ex) With {.FailMessage = FailMessage}
        End Try
    End Function

    Public Async Function _
        ReadUserParametersAsync(contactReference As Integer) As _
        Task(Of ObjectResult(Of DirectoryDatabase.UserParameters))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of DirectoryDatabase.UserParameters) With {
                .FailMessage = GeneralResources.NotConnectedText
            }
        End If
        Try
            Dim Result As StringResult = Await _HubProxy.Invoke(Of StringResult)("ReadUserParameters", contactReference)
            If Result?.Result > "" Then
                Dim Encryptor As New Simple3Des(_Connection.ConnectionId)
                Dim DecryptedData As String
                Try
                    DecryptedData = Encryptor.DecryptData(Result.Result)
                    Return New ObjectResult(Of DirectoryDatabase.UserParameters)(
                        JsonConvert.DeserializeObject(Of DirectoryDatabase.UserParameters)(DecryptedData))
                Catch ex As Exception
                    Dim FailMessage As String = ReportError("recieving the User Parameters", ex, True, True)
                    Return New ObjectResult(Of DirectoryDatabase.UserParameters)(FailMessage, ex)
                End Try
            Else
                Return New ObjectResult(Of DirectoryDatabase.UserParameters)(Result)
            End If
        Catch ex As Exception
            Dim FailMessage As String = ReportError("reading the User Parameters from the remote connection", ex, True, False)
            Return New ObjectResult(Of DirectoryDatabase.UserParameters)(FailMessage, ex)
        End Try
    End Function

    Public Async Function _
        ReadMediaItemAsync(mediaId As Integer, additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum,
                           useReadCache As Boolean) As Task(Of ObjectResult(Of MyriadMediaEngineCore6.MediaItem))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of MyriadMediaEngineCore6.MediaItem) With {
                .FailMessage = GeneralResources.NotConnectedText
            }
        End If
        If mediaId <= 0 Then
            Return New ObjectResult(Of MyriadMediaEngineCore6.MediaItem) With {
                .FailMessage = PlayoutStringResources.InvalidMediaIdSpecifiedText
            }
        End If
        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of MyriadMediaEngineCore6.MediaItem))("ReadMediaItem", mediaId,
                                                                                                additionalInfo, useReadCache)
        Catch ex As Exception
            Dim FailMessage As String =
                    ReportError($"reading Media Item {mediaId.ToInvariantString}", ex, True, False)
            Return New ObjectResult(Of MyriadMediaEngineCore6.MediaItem)(FailMessage, ex)
        End Try
    End Function

    Public Async Function WriteUserParametersAsync(userParameters As DirectoryDatabase.UserParameters) _
    As Task(Of BooleanResult)

        If _HubProxy Is Nothing Then
            Return New BooleanResult() With {.FailMessage = GeneralResources.NotConnectedText}
        End If
        Try
            Dim Encryptor As New Simple3Des(_Connection.ConnectionId)
            Dim EncryptedData As String = Encryptor.EncryptData(JsonConvert.SerializeObject(userParameters))
            Return Await _HubProxy.Invoke(Of BooleanResult)("WriteUserParameters", EncryptedData)
        Catch ex As Exception
            Dim FailMessage As String =
                    ReportError("writing the User Parameters to the remote connection", ex, True, False)
            Return New BooleanResult(FailMessage, ex)
        End Try
    End Function

    Public Async Function _
    TombstoneContactAsync(contactReference As Integer, params As DirectoryDatabase.TombstoneParams) _
    As Task(Of BooleanResult)

        If _HubProxy Is Nothing Then
            Return New BooleanResult() With {.FailMessage = GeneralResources.NotConnectedText}
        End If
        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("TombstoneContact", contactReference, params)
        Catch ex As Exception
            Dim FailMessage As String =
                    ReportError("tombstoning the Contact over the remote connection", ex, True, False)
            Return New BooleanResult(FailMessage, ex)
        End Try
    End Function

#End Region

End Class
End Namespace
