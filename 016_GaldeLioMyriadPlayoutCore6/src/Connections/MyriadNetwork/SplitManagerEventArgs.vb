Imports GaldeLio.MyriadCore6.Splits

Namespace Connections.MyriadNetwork

    ''' <summary>
    ''' The lengths of the split groups a split manager was asked about.
    ''' </summary>
    Public Class SplitGroupInfoEventArgs
        Inherits EventArgs

        Public Property GroupInfos As List(Of SplitGroup)

    End Class

    ''' <summary>
    ''' The lengths of the split breaks a split manager was asked about.
    ''' </summary>
    Public Class SplitBreakInfoEventArgs
        Inherits EventArgs

        Public Property BreakInfos As List(Of SplitBreak)

    End Class

    ''' <summary>
    ''' What happened to a split group (opened, playing, played, dumped...).
    ''' </summary>
    Public Class SplitGroupNotificationEventArgs
        Inherits EventArgs

        Public Property NotificationType As ISplitManager.NotificationTypeEnum
        Public Property GroupId As Integer
        Public Property Reference As Integer

        Public Sub New()
        End Sub

        Public Sub New(notificationType As ISplitManager.NotificationTypeEnum, groupId As Integer, reference As Integer)
            Me.NotificationType = notificationType
            Me.GroupId = groupId
            Me.Reference = reference
        End Sub

    End Class

    ''' <summary>
    ''' What happened to the split break that starts at BreakDateUtc.
    ''' </summary>
    Public Class SplitBreakNotificationEventArgs
        Inherits EventArgs

        Public Property NotificationType As ISplitManager.NotificationTypeEnum
        Public Property BreakDateUtc As Date

        Public Sub New()
        End Sub

        Public Sub New(notificationType As ISplitManager.NotificationTypeEnum, breakDateUtc As Date)
            Me.NotificationType = notificationType
            Me.BreakDateUtc = breakDateUtc
        End Sub

    End Class

End Namespace
