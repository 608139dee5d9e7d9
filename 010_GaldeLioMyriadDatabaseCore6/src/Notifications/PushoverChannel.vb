' Sends a notification through Pushover to each destination string that starts with "pushover:",
' running one background task per destination and collecting successes and failures into one
' result. The API key comes from the settings object. A single PushoverClient is rebuilt under a
' lock only when that key differs from the one it was built with, and all send tasks for a call
' then share it. An optional ":n" suffix on a destination picks the message priority.
Imports PushoverDotNet
Namespace Notifications
Public Class PushoverChannel
    Inherits ChannelBase
    Private _ChannelType As ChannelTypeEnum = ChannelTypeEnum.Pushover

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property ChannelType As ChannelTypeEnum
        Get
            Return _ChannelType
        End Get
    End Property

    Private _Settings As New PushoverChannelSettings
    Public Property Settings As PushoverChannelSettings
        Get
            If _Settings Is Nothing Then _Settings = New PushoverChannelSettings()
            Return _Settings
        End Get
        Set(value As PushoverChannelSettings)
            ' The value is replaced, and change notifications for both Settings and SettingsBase
            ' are raised, only when the new value is not Equals to the current one.
            If _Settings Is Nothing OrElse _Settings.Equals(value) = False Then
                _Settings = value
                NotifyPropertyChanged("Settings")
                NotifyPropertyChanged("SettingsBase")
            End If
        End Set
    End Property

    Public Overrides Property SettingsBase As ChannelSettingsBase
        Get
            Return _Settings
        End Get
        Set(value As ChannelSettingsBase)
            ' The incoming base-type value is converted to PushoverChannelSettings.
            ' SetEdited(True) runs even when the value equals the current one and no change event
            ' fires.
            Settings = value
            SetEdited(True)
        End Set
    End Property
    ''' <summary>
    ''' This lock object guards Handler and HandlerKey, so concurrent sends agree on which client
    ''' matches the current key.
    ''' </summary>
    Private ReadOnly HandlerLockObject As New Object
    Private Handler As PushoverClient
    Private HandlerKey As String

    Public Overrides Async Function SendSimpleNotificationAsync(params As NotificationParams, destinations As List(Of String)) As Task(Of SendSimpleNotificationResult)
        ___BRDebug.EnterMethod2(DebugMode.Notifications, "")
        ' A disabled channel or missing params returns Nothing rather than an empty result, while
        ' missing destinations return an empty result, so callers must handle both.
        If IsEnabled = False Then
            ___BRDebug.ExitMethod2(DebugMode.Notifications, "disabled")
            Return Nothing
        End If
        If params Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Notifications, "No Params")
            Return Nothing
        End If
        Dim result As New SendSimpleNotificationResult(ChannelType)

        If destinations Is Nothing OrElse destinations.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Notifications, "no destinations")
            Return result
        End If

        ' One client, built from the application API key, is reused until the key changes.
        SyncLock HandlerLockObject
            Dim CurrentKey As String = Settings.ApplicationAPIKey
            If Handler Is Nothing OrElse HandlerKey <> CurrentKey Then
                Handler = New PushoverClient(CurrentKey)
                HandlerKey = CurrentKey
            End If
        End SyncLock

        Dim TaskList As New List(Of Task)
        ' Only destinations beginning with "pushover:", in any letter case, are sent; all others
        ' are silently ignored.
        For Each Destination As String In destinations.Where(
            Function(d)
                Return d.IndexOf("pushover:", StringComparison.InvariantCultureIgnoreCase) = 0
            End Function)
            TaskList.Add(
                Task.Run(
                    Sub()
                        Dim MyMessage As String = params.SimpleText
                        ' Nothing compares equal to "" here, so null text is skipped. "a<br/>b"
                        ' becomes "a", CRLF, "b", and then the CR is removed, leaving a bare line
                        ' feed.
                        If MyMessage > "" Then
                            MyMessage = Replace(MyMessage, "<br/>", vbCrLf)
                            MyMessage = Replace(MyMessage, vbCr, "")
                        End If

                        ' What remains after the prefix is the user key, optionally followed by
                        ' ":priority".
                        Dim t As String = Destination.Substring("pushover:".Length)
                        Dim m As New PushoverMessageBase
                        m.Title = params.Title
                        m.Message = MyMessage
                        m.Priority = MessagePriority.Normal
                        Try
                            ' For "pushover:abc:2", t becomes "abc" and Val("2") is 2, so the
                            ' message is Emergency with retry 120 and expiration 3600. A
                            ' non-numeric suffix gives Val 0, which stays Normal, and a colon at
                            ' position 0 is not split.
                            If t.IndexOf(":", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                                Dim parts = t.Split(":"c)
                                t = parts(0)
                                Select Case Val(parts(1))
                                    Case -2
                                        m.Priority = MessagePriority.Lowest
                                    Case -1
                                        m.Priority = MessagePriority.Low
                                    Case 1
                                        m.Priority = MessagePriority.High
                                    Case 2
                                        m.Priority = MessagePriority.Emergency
                                        m.Retry = 120
                                        m.Expiration = 3600
                                    Case Else
                                        'leave at normal

                                End Select

                            End If
                        Catch ex As Exception
                        End Try
                        m.User = t
                        Try
                            Handler.Push(m)
                            ' Successes record only the user key, without the priority suffix.
                            result.SuccessfullySent.Add(t)
                        Catch ex As Exception
                            ' When the exception has an empty message, its inner exception is
                            ' reported in its place.
                            If ex.Message = "" Then ex = ex.InnerException

                            result.FailedToSend.Add(___BRDebug.ReportError($"sending Pushover to '{Destination}'", ex, True, False))

                        End Try
                    End Sub
            ))
        Next
        ' The method returns only after every matching destination has been attempted.
        If TaskList.Count > 0 Then
            Await Task.WhenAll(TaskList)
        End If
        ___BRDebug.ExitMethod2(DebugMode.Notifications, "")
        Return result
    End Function

End Class
End Namespace
