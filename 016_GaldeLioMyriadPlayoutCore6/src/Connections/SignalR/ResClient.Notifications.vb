' Forwards notification-subscription, notification-sending and directory-settings requests to a
' remote server through the SignalR hub proxy held in _HubProxy. Each method follows the same
' pattern: if the proxy is Nothing it returns a failed result carrying the not-connected text,
' otherwise it invokes the hub method by name and awaits the typed reply. Exceptions are caught
' and folded into the returned result object, so callers inspect the result rather than handling
' exceptions.
Imports System.Drawing.Text
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Implementation.Buttons
Imports GaldeLio.MyriadDatabaseCore6.Implementation.WebOptions
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Implementation.Connections
Imports GaldeLio.MyriadPlayoutCore6.Implementation.SmoothStream
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Multimedia6
Imports Microsoft.AspNet.SignalR.Client
Imports Namotion.Reflection
Imports Newtonsoft.Json

Namespace Connections.SignalR

  Partial Public Class ResClient
    Inherits RemoteClientConnectionBase


#Region "Notifications"
    Public Async Function ReadNotificationSubscriptionsAsync(notificationClass As NotificationClassEnum?, notificationReference As String) As Task(Of ObjectResult(Of List(Of Subscription)))
      ' A missing proxy means no connection exists, so no invoke is attempted and the failure is
      ' reported through FailMessage.
      If Me._HubProxy Is Nothing Then Return New ObjectResult(Of List(Of Subscription)) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
      Try
        ' SignalR matches the hub method by this string name and passes the arguments by position,
        ' so the name and argument order must match the server side. The nullable class is sent as
        ' given, including Nothing.
        Return Await Me._HubProxy.Invoke(Of ObjectResult(Of List(Of Subscription)))("ReadNotificationSubscriptions", notificationClass, notificationReference)
      Catch ex As Exception
        ' The message returned by ___BRDebug.ReportError becomes the FailMessage, and the
        ' exception is kept alongside it in the result.
        Dim FailMessage As String = ___BRDebug.ReportError("reading the Notification Subscriptions over the remote connection", ex, True, False)
        Return New ObjectResult(Of List(Of Subscription))(FailMessage, ex)
      End Try
    End Function

    Public Async Function WriteNotificationSubscriptionsAsync(notificationClass As NotificationClassEnum, items As List(Of Subscription)) As Task(Of BooleanResult)
      If Me._HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
      Try
        Return Await Me._HubProxy.Invoke(Of BooleanResult)("WriteNotificationSubscriptions", notificationClass, items)
      Catch ex As Exception
        ' Unlike the read path, the exception is wrapped directly with no ___BRDebug.ReportError
        ' call, so no separate fail message is built here.
        Return New BooleanResult(ex)
      End Try
    End Function


#Region "Send Notification"
    Public Async Function SendNotificationToChannelAsync(channel As ChannelBase, params As NotificationParams, destinations As List(Of String)) As Task(Of ObjectResult(Of ChannelBase.SendSimpleNotificationResult))
      If Me._HubProxy Is Nothing Then Return New ObjectResult(Of ChannelBase.SendSimpleNotificationResult) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
      Try
        ' The channel, parameters and destination list are serialised and sent exactly as
        ' supplied, and the server's reply is returned unchanged.
        Return Await Me._HubProxy.Invoke(Of ObjectResult(Of ChannelBase.SendSimpleNotificationResult))("SendNotificationToChannel", channel, params, destinations)
      Catch ex As Exception
        Return New ObjectResult(Of ChannelBase.SendSimpleNotificationResult)(ex)
      End Try
    End Function

    Public Async Function SendNotificationAsync(notificationType As NotificationTypeEnum, notificationReference As String, params As NotificationParams) As Task(Of ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult)))
      If Me._HubProxy Is Nothing Then Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult)) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
      Try
        Return Await Me._HubProxy.Invoke(Of ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult)))("SendNotification", notificationType, notificationReference, params)
      Catch ex As Exception
        ' Failures produce an empty result that carries only the exception.
        Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(ex)
      End Try
    End Function
#End Region

#End Region


#Region "Directory"

    Public Async Function ReadDirectorySettingsAsync() As Task(Of ObjectResult(Of DirectorySettings))
      If Me._HubProxy Is Nothing Then Return New ObjectResult(Of DirectorySettings) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
      Try
        ' Takes no arguments; the server supplies the whole settings object.
        Return Await Me._HubProxy.Invoke(Of ObjectResult(Of DirectorySettings))("ReadDirectorySettings")
      Catch ex As Exception
        ' Reported the same way as a failed subscription read, with the message kept as
        ' FailMessage.
        Dim FailMessage As String = ___BRDebug.ReportError("reading the Directory settings", ex, True, False)
        Return New ObjectResult(Of DirectorySettings)(FailMessage, ex)
      End Try
    End Function

#End Region

  End Class

End Namespace
