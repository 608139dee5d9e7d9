' Forwards directory-settings and importer-group reads and writes to a remote SignalR hub, with
' one hub method per call. Each method follows the same path. If the shared _HubProxy field is
' Nothing, it returns a failed result with the not-connected text and never contacts the hub.
' Otherwise it invokes the hub method by its string name and awaits the typed reply. Any exception
' raised while invoking is reported through ___BRDebug.ReportError and folded into a failed
' result, so callers inspect the returned object rather than catching. _HubProxy must be set
' elsewhere in the class before these calls can reach the server.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Security.SimpleEncryption
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.Helpers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Audio
Imports GaldeLio.MyriadDatabaseCore6.EventsDiaries.Data
Imports GaldeLio.MyriadDatabaseCore6.EventsDiaries.RuloDescription
Imports GaldeLio.MyriadDatabaseCore6.Grids
Imports GaldeLio.MyriadDatabaseCore6.Grids.Data
Imports GaldeLio.MyriadDatabaseCore6.Grids.Placeholders
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups.Storage
Imports GaldeLio.MyriadDatabaseCore6.Libraries
Imports GaldeLio.MyriadDatabaseCore6.Libraries.Data
Imports GaldeLio.MyriadDatabaseCore6.Libraries.ExportDescriptions
Imports GaldeLio.MyriadDatabaseCore6.MediaServer.DTO
Imports GaldeLio.MyriadDatabaseCore6.MediaServer.DTO.Requests
Imports GaldeLio.MyriadDatabaseCore6.MediaServer.DTO.Responses
Imports GaldeLio.MyriadDatabaseCore6.MediaServer.Notices


Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

#Region " === IDirectoryServerSignalR Interface === "

    Public Async Function WriteDirectorySettingsAsync(settings As Directory6.DirectorySettings, params As RES.IDirectorySr.WriteDirectorySettingsParams) As Task(Of BooleanResult)

        Dim result As BooleanResult
        ' Checking the proxy first gives a disconnected client an ordinary failed result instead
        ' of a NullReferenceException, and the same guard opens each method below.
        If _HubProxy Is Nothing Then
            result = New BooleanResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Else

            Try
                ' The hub method name is a string matched at run time, so it must equal the
                ' server's name, which carries "WithParams" here, not the .NET method name. A
                ' mismatch only shows up as an exception caught below. Arguments are sent
                ' positionally, so their order must match the server signature.
                result = Await _HubProxy.Invoke(Of BooleanResult)("WriteDirectorySettingsWithParams", settings, params)
            Catch ex As Exception
                ' ReportError returns the text that becomes the result's failure message, and the
                ' exception is kept in the result alongside it.
                Dim errMsg = ___BRDebug.ReportError("writing the Directory settings", ex)
                result = New BooleanResult(errMsg, ex)
            End Try
        End If

        Return result
    End Function
#End Region

#Region "=== IFifthDimensionSr Interface ==="

#Region "===Audio file import group==="

    Public Async Function ReadImporterGroupInfosAsync(locationId As Integer?) As Task(Of ObjectResult(Of List(Of ImporterGroupInfo)))
        Dim result As ObjectResult(Of List(Of ImporterGroupInfo))
        If _HubProxy Is Nothing Then
            result = New ObjectResult(Of List(Of ImporterGroupInfo)) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Else


            Try
                ' locationId is passed through unchanged, including Nothing, so the server decides
                ' what a missing location selects.
                result = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ImporterGroupInfo)))("ReadImporterGroupInfos", locationId)
            Catch ex As Exception
                Dim errMsg = ___BRDebug.ReportError("reading the Import Groups from the remote connection", ex)
                result = New ObjectResult(Of List(Of ImporterGroupInfo))(errMsg, ex)
            End Try
        End If

        Return result
    End Function

    Public Async Function ReadMediaItemsModifiedByRangeAsync(startMediaId As Integer, endMediaId As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Dim result As ObjectResult(Of List(Of MediaItemsModifiedSinceResult))
        If _HubProxy Is Nothing Then
            result = New ObjectResult(Of List(Of MediaItemsModifiedSinceResult)) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Else

            Try
                ' Both range bounds are sent exactly as given, and nothing here checks that
                ' startMediaId is not above endMediaId.
                result = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))("ReadMediaItemsModifiedByRange", startMediaId, endMediaId)
            Catch ex As Exception
                Dim errMsg = ___BRDebug.ReportError("reading Media Item's modified information", ex)
                result = New ObjectResult(Of List(Of MediaItemsModifiedSinceResult))(errMsg, ex)
            End Try
        End If

        Return result
    End Function

#End Region

#Region "Import Groups"

    Public Async Function ReadImporterGroupAsync(groupReference As Integer) As Task(Of ObjectResult(Of ImporterGroup))
        Dim result As ObjectResult(Of ImporterGroup)
        If _HubProxy Is Nothing Then
            result = New ObjectResult(Of ImporterGroup) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Else


            Try
                result = Await _HubProxy.Invoke(Of ObjectResult(Of ImporterGroup))("ReadImporterGroup", groupReference)
            Catch ex As Exception
                Dim errMsg = ___BRDebug.ReportError("reading the Import Group settings from the remote connection", ex)
                result = New ObjectResult(Of ImporterGroup)(errMsg, ex)
            End Try
        End If

        Return result
    End Function

    Public Async Function WriteImporterGroupAsync(importerGroup As ImporterGroup, writeImporterGroupParams As WriteImporterGroupParams) As Task(Of IntegerResult)
        Dim result As IntegerResult
        If _HubProxy Is Nothing Then
            result = New IntegerResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Else

            Try
                ' The server-side name again carries the "WithParams" suffix, and the group is
                ' sent before its params.
                result = Await _HubProxy.Invoke(Of IntegerResult)("WriteImporterGroupWithParams", importerGroup, writeImporterGroupParams)
            Catch ex As Exception
                Dim errMsg = ___BRDebug.ReportError("writing the Import Group settings to the remote connection", ex)
                ' Unlike the other methods, this failure is built with a value of 0 and the
                ' message is set afterwards through FailMessage. A failed write therefore still
                ' carries 0, so the value alone does not show whether the write succeeded.
                result = New IntegerResult(0, ex) With {.FailMessage = errMsg}
            End Try
        End If

        Return result
    End Function

#End Region

#End Region

End Class
End Namespace
