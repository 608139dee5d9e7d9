' Defines the contract for a Myriad connection that manages split groups and split breaks, plus
' nested types describing the controller it reports to. Requests for group and break lengths
' return only a Boolean, so the lengths themselves can reach callers only through the paired
' information and notification events. Groups are addressed through SplitGroupActionEventArgs, and
' breaks through a UTC date plus an integer reference. Status changes surface through
' StatusChanged and the SplitManagerStatus property.
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Splits

Namespace Connections.MyriadNetwork
Public Interface ISplitManager
    Inherits IMyriadConnection

    ReadOnly Property ExternalReference As String
    ReadOnly Property SplitManagerStatus As SplitStatus

    Property SplitController As ControllerInformation
    ''' <summary>
    ''' Pairs a remote connection id with that controller's registration details; the parameterless
    ''' constructor leaves both properties Nothing until they are set.
    ''' </summary>
    Class ControllerInformation
        Property RemoteConnectionId As String
        Property Info As SplitsRegisterInformation

        Sub New()
        End Sub

        Sub New(connectionId As String, info As SplitsRegisterInformation)
            RemoteConnectionId = connectionId
            Me.Info = info
        End Sub
    End Class

    Class SplitsRegisterInformation
        Property StationId As Integer
        Property ServerInformation As String
        Property CurrentStatus As SplitStatus

        ''' <summary>
        ''' Joins the station id and server text with one space, so StationId 3 with
        ''' ServerInformation "Main" gives "3 Main"; an unset ServerInformation leaves a trailing
        ''' space.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0} {1}", StationId, ServerInformation)
        End Function
    End Class

    ' notification
    Event StatusChanged(sender As ISplitManager, status As SplitStatus)

    ' Groups
    Function RequestSplitGroupLengthsAsync(groups As List(Of Integer)) As Task(Of Boolean)
    Event SplitGroupsInformation(sender As ISplitManager, e As SplitGroupInfoEventArgs)
    Event SplitGroupNotification(sender As ISplitManager, e As SplitGroupNotificationEventArgs)
    Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
    Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
    Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
    Function DumpAllSplitGroupsAsync() As Task(Of Boolean)

    ' Breaks
    Function RequestSplitBreakLengthsAsync(breakDates As List(Of Date)) As Task(Of Boolean)
    Event SplitBreaksInformation(sender As ISplitManager, e As SplitBreakInfoEventArgs)
    Event SplitBreakNotification(sender As ISplitManager, e As SplitBreakNotificationEventArgs)
    ''' <summary>
    ''' A VB event can be raised only inside its implementing class, so this method lets outside
    ''' code cause SplitBreakNotification to fire.
    ''' </summary>
    Sub TriggerSplitBreakNotificationEvent(e As SplitBreakNotificationEventArgs)
    Event SplitBreakLogEdited(sender As ISplitManager, e As EventArgs)
    Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
    Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
    Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
    Function DumpAllSplitBreaksAsync() As Task(Of Boolean)

    ''' <summary>
    ''' Values run from Opened = 0 to LogChanged = 7; each alias below shares a value with an
    ''' earlier member, so SplitBreakPlay equals Played (2) and compares equal to it, and ToString
    ''' on a shared value may return either name.
    ''' </summary>
    Enum NotificationTypeEnum
        Opened
        Playing
        Played
        Dumped
        Failed
        PlayEnding
        Completed
        LogChanged
        ' Names the split views give these notifications.
        SplitBreakDataUpdate = LogChanged
        SplitBreakPlay = Played
        SplitBreakInforamtion = Completed
        SplitPlayerStartStop = Playing
    End Enum

    Sub RemoveAllRemoteSplitMasters()

    Sub ReportAvailableSplitGroupsAsync(forceImmediateSend As Boolean)

    Function AddSplit(player As SplitPlayerBase) As Boolean
End Interface
End Namespace
