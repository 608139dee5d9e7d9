' Forwards security group, security group permission, media item and notification channel reads
' and writes to the server through the SignalR hub proxy, and hands back result objects instead of
' throwing. Every method follows the same path: if `_HubProxy` is Nothing it returns a failed
' result carrying the not-connected text and makes no call. Otherwise it awaits `Invoke` on a
' named hub method. Any exception from that call is caught and turned into a failed result of the
' same type.
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Networking
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES
Imports GaldeLio.MyriadPublicData.Core.Playlists
Imports Microsoft.AspNet.SignalR.Client


Namespace Connections.SignalR

Partial Public Class ResClient

    Inherits RemoteClientConnectionBase

#Region "Server specific"

    Friend Async Function WriteSecurityGroupsAsync(groups As List(Of SecurityGroup), params As IDirectorySr.WritePropertiesParams) As Task(Of BooleanResult)

        ' A missing proxy fails at once, so callers can tell "not connected" apart from a
        ' server-side failure.
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            ' The string must match the hub method name on the server; the arguments are passed in
            ' this order.
            Return Await _HubProxy.Invoke(Of BooleanResult)("WriteSecurityGroups", groups, params)
        Catch ex As Exception
            ' `ReportError` builds the message placed in `FailMessage`, so the caller sees the
            ' same text that was reported.
            Dim message = ReportError($"writing the Contact Security Groups to the remote connection", ex, True, False)
            Return New BooleanResult(False, ex) With {.FailMessage = message}
        End Try
    End Function

    Public Async Function ReadSecurityGroupPermissionsAsync(groupReference As Integer) As Task(Of ObjectResult(Of PermissionsList))

        If _HubProxy Is Nothing Then Return New ObjectResult(Of PermissionsList) With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            ' Whatever result object the hub returns is passed back unchanged, including failures
            ' reported by the server.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of PermissionsList))("ReadSecurityGroupPermissions", groupReference)

        Catch ex As Exception
            Dim message = ReportError($"reading the Security Group Permissions over the remote connection", ex, True, False)
            Return New ObjectResult(Of PermissionsList)(message, ex)
        End Try
    End Function

    Public Async Function ReadEntireMediaItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem))

        If _HubProxy Is Nothing Then Return New ObjectResult(Of MediaItem) With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
        ' Ids of zero or below are rejected locally before any network call; for example, `mediaId
        ' = 0` returns the invalid-id message without touching the hub.
        If mediaId <= 0 Then Return New ObjectResult(Of MediaItem) With {.FailMessage = My.Resources.PlayoutStringResources.InvalidMediaIdSpecifiedText}

        Try
            ' The server method is `ReadMediaItem`, not a separate "entire" method. Passing
            ' `MediaItemAdditionalInfoEnum.All` is what asks it for the full item.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of MediaItem))("ReadMediaItem", mediaId, MediaItemAdditionalInfoEnum.All, False)

        Catch ex As Exception
            ' The id is formatted with `ToInvariantString`, so the error text does not depend on
            ' the current culture.
            Dim message = ReportError($"reading entire Media Item {mediaId.ToInvariantString}", ex, True, False)
            Return New ObjectResult(Of MediaItem)(message, ex)
        End Try
    End Function

    Public Async Function WriteSecurityGroupPermissionsAsync(securityGroupReference As Integer, permissionsList As PermissionsList) As Task(Of BooleanResult)

        If _HubProxy Is Nothing Then Return New BooleanResult() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("WriteSecurityGroupPermissions", securityGroupReference, permissionsList)

        Catch ex As Exception
            Dim message = ReportError($"writing the Security Group Permissions to the remote connection", ex, True, False)
            Return New BooleanResult(message, ex)
        End Try
    End Function

    Public Async Function ReadNotificationChannelsAsync(isEnabled As Boolean?) As Task(Of ObjectResult(Of List(Of ChannelBase)))

        If _HubProxy Is Nothing Then Return New ObjectResult(Of List(Of ChannelBase)) With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            ' `isEnabled` is nullable and is forwarded as it is; the server alone decides how
            ' Nothing filters the channels.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ChannelBase)))("ReadNotificationChannels", isEnabled)
        Catch ex As Exception
            Dim message = ReportError($"reading the Notification Channels over the remote connection", ex, True, False)
            Return New ObjectResult(Of List(Of ChannelBase))(message, ex)
        End Try
    End Function

    Public Async Function WriteNotificationChannelsAsync(items As List(Of ChannelBase), replaceAllExisting As Boolean) As Task(Of BooleanResult)

        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("WriteNotificationChannels", items, replaceAllExisting)
        Catch ex As Exception
            ' Unlike the other methods, this catch does not call `ReportError`; the exception is
            ' only wrapped in the returned result.
            Return New BooleanResult(ex)
        End Try
    End Function

#End Region
End Class
End Namespace
