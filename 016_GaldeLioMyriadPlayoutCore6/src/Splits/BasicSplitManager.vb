' A split manager that makes no network connection. Connecting and releasing only set the
' requested and connected flags, and most split group and split break actions finish at once with
' a fixed result. Requests for group or break information are answered locally by raising
' SplitGroupsInformation or SplitBreaksInformation, built from the ids or dates the caller passes
' in, but only when Settings holds split settings. The constructor supplies Settings and
' ExternalReference. SplitController records which remote connection controls splits, and
' IsConnectionController checks a connection id against it.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Namespace Splits

  Public Class BasicSplitManager
    Inherits MyriadConnectionBase
    Implements ISplitManager

    ' not implementing all of the other properties that don't make sense

    Public Overrides ReadOnly Property ConnectionType As ConnectionTypeEnum = ConnectionTypeEnum.BasicConnection

    ''' <summary>
    ''' This is a fixed True, so callers can tell this manager apart from networked connections
    ''' without checking its type.
    ''' </summary>
    Public Overrides ReadOnly Property IsBasicConnection As Boolean = True


    Public Overrides ReadOnly Property ServerInformation As String = My.Resources.PlayoutStringResources.HardwareControlledText

    Public ReadOnly Property ExternalReference As String Implements ISplitManager.ExternalReference

    Public Event StatusChanged As ISplitManager.StatusChangedEventHandler Implements ISplitManager.StatusChanged

    ''' <summary>
    ''' The status object is created once with the manager, and the read-only property keeps that
    ''' same instance for the manager's whole lifetime.
    ''' </summary>
    Public ReadOnly Property SplitManagerStatus As SplitStatus = New SplitStatus Implements ISplitManager.SplitManagerStatus


#Region "Events"

    ' information
    Public Event SplitGroupsInformation As ISplitManager.SplitGroupsInformationEventHandler Implements ISplitManager.SplitGroupsInformation

    ' notifications
    Public Event SplitGroupNotification As ISplitManager.SplitGroupNotificationEventHandler Implements ISplitManager.SplitGroupNotification

    ' information
    Public Event SplitBreaksInformation As ISplitManager.SplitBreaksInformationEventHandler Implements ISplitManager.SplitBreaksInformation

    Public Event SplitBreakNotification As ISplitManager.SplitBreakNotificationEventHandler Implements ISplitManager.SplitBreakNotification

    ''' <summary>
    ''' An event can only be raised from inside its declaring class, so other code calls this method
    ''' to fire SplitBreakNotification through this manager.
    ''' </summary>
    Public Sub TriggerSplitBreakNotificationEvent(e As SplitBreakNotificationEventArgs) Implements ISplitManager.TriggerSplitBreakNotificationEvent

      RaiseEvent SplitBreakNotification(Me, e)

    End Sub

    ' change
    Public Event SplitBreakLogEdited As ISplitManager.SplitBreakLogEditedEventHandler Implements ISplitManager.SplitBreakLogEdited

#End Region

#Region "Connection Controller"

    Private _SplitController As ISplitManager.ControllerInformation

    Public Property SplitController As ISplitManager.ControllerInformation Implements ISplitManager.SplitController
      Get
        Return _SplitController
      End Get
      Set(value As ISplitManager.ControllerInformation)
        ' The value is stored only when there is no controller yet or the new value is not equal
        ' to the current one. When that happens, change notifications are raised for both
        ' SplitController and ServerInformation.
        If _SplitController Is Nothing OrElse Not _SplitController.Equals(value) Then
          _SplitController = value
          NotifyPropertyChanged("SplitController")
          NotifyPropertyChanged("ServerInformation")
        End If
      End Set
    End Property

    Public Function IsConnectionController(connectionId As String) As Boolean

      ' With no controller recorded, no connection id counts as the controller.
      If Me.SplitController Is Nothing Then Return False

      ' String.Equals compares ordinally and is case-sensitive, and a Nothing connectionId gives
      ' False.
      Return Me.SplitController.RemoteConnectionId.Equals(connectionId)

    End Function

#End Region

    ''' <summary>
    ''' No connection is attempted and silentMode is not used. The manager is marked as requested
    ''' and connected, and the call always reports success.
    ''' </summary>
    Public Overrides Function RequestConnection(silentMode As Boolean) As Boolean

      Me.IsConnectionRequested = True
      Me.IsConnected = True

      Return True

    End Function

    Public Sub RemoveAllRemoteSplitMasters() Implements ISplitManager.RemoveAllRemoteSplitMasters

    End Sub

    Public Sub ReportAvailableSplitGroupsAsync(forceImmediateSend As Boolean) Implements ISplitManager.ReportAvailableSplitGroupsAsync

    End Sub

    ''' <summary>
    ''' No player is ever accepted, because this always returns False.
    ''' </summary>
    Public Function AddSplit(player As SplitPlayerBase) As Boolean Implements ISplitManager.AddSplit


      Return False

    End Function


    Friend Sub New(stationId As Integer, settings As StationSettings.SplitSettingsClass)

      MyBase.New(stationId)

      ' The null-conditional access means that a Nothing settings object leaves ExternalReference
      ' as Nothing instead of throwing. Settings then fails the type check in the information
      ' requests, so those requests return False.
      Me.ExternalReference = settings?.ExternalReference

      Me.Settings = settings

    End Sub

    ''' <summary>
    ''' The reason is ignored. Awaiting an already completed task keeps the method asynchronous
    ''' without any real wait.
    ''' </summary>
    Public Overrides Async Function ReleaseConnectionAsync(reason As ReleaseReasonEnum) As Task

      Me.IsConnectionRequested = False

      Me.IsConnected = False

      Await Task.CompletedTask

    End Function


    Public Overrides Async Function SendCurrentShowInfoAsync() As Task(Of Boolean)

      Await Task.CompletedTask

      Return True

    End Function

    Public Overrides Async Function SendCurrentAndNextLogItemsAsync() As Task

      Await Task.CompletedTask

    End Function


    Public Overrides Async Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of Boolean)

      Await Task.CompletedTask

      Return True

    End Function


    Public Async Function RequestSplitGroupLengthsAsync(groups As List(Of Integer)) As Task(Of Boolean) Implements ISplitManager.RequestSplitGroupLengthsAsync

      ' This check also fails when Settings is Nothing, and that sends the call to the False
      ' branch.
      If TypeOf (Me.Settings) Is StationSettings.SplitSettingsClass Then

        Dim settings As StationSettings.SplitSettingsClass = Me._Settings

        Dim splitGroupInfoArgs As New SplitGroupInfoEventArgs

        ' Each requested id becomes its own SplitGroup. For example, groups {3, 7} raise a single
        ' event that carries two SplitGroup objects.
        splitGroupInfoArgs.GroupInfos = groups.Select(Function(d) New SplitGroup(d)).ToList

        ' The event is raised synchronously, so every handler runs before the returned task
        ' completes.
        RaiseEvent SplitGroupsInformation(Me, splitGroupInfoArgs)

        Return True

      Else

        Await Task.CompletedTask

        Return False

      End If

    End Function

    ''' <summary>
    ''' Playing a split group always reports failure, and so does cueing one below.
    ''' </summary>
    Public Async Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements ISplitManager.PlaySplitGroupAsync

      Await Task.CompletedTask

      Return False

    End Function

    Public Async Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements ISplitManager.CueSplitGroupAsync

      Await Task.CompletedTask

      Return False


    End Function


    ''' <summary>
    ''' Dumping a group reports success even though nothing is done, and the same holds for dumping
    ''' all groups.
    ''' </summary>
    Public Async Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements ISplitManager.DumpSplitGroupAsync

      Await Task.CompletedTask

      Return True

    End Function


    Public Async Function DumpAllSplitGroupsAsync() As Task(Of Boolean) Implements ISplitManager.DumpAllSplitGroupsAsync

      Await Task.CompletedTask

      Return True

    End Function

    Public Async Function RequestSplitBreakLengthsAsync(breakDates As List(Of DateTime)) As Task(Of Boolean) Implements ISplitManager.RequestSplitBreakLengthsAsync

      If TypeOf (Me.Settings) Is StationSettings.SplitSettingsClass Then

        Dim settings As StationSettings.SplitSettingsClass = Me._Settings


        Dim splitBreakInfoArgs As New SplitBreakInfoEventArgs

        ' Every date is paired with the same MaxSplitBreakDuration from the settings. For example,
        ' two dates raise one event carrying two SplitBreak objects, each with that same maximum
        ' length.
        splitBreakInfoArgs.BreakInfos = breakDates.Select(Function(d) New SplitBreak(d, settings.MaxSplitBreakDuration)).ToList

        RaiseEvent SplitBreaksInformation(Me, splitBreakInfoArgs)

        Return True

      Else

        Await Task.CompletedTask

        Return False

      End If

    End Function

    ''' <summary>
    ''' Playing, cueing and dumping breaks all return True immediately without acting on
    ''' breakDateUtc or reference.
    ''' </summary>
    Public Async Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.PlaySplitBreakAsync

      Await Task.CompletedTask

      Return True

    End Function

    Public Async Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.CueSplitBreakAsync

      Await Task.CompletedTask

      Return True

    End Function

    Public Async Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.DumpSplitBreakAsync

      Await Task.CompletedTask

      Return True

    End Function


    ''' <summary>
    ''' Dumping every break also reports success with nothing done, so callers always see this
    ''' manager as having completed the request.
    ''' </summary>
    Public Async Function DumpAllSplitBreaksAsync() As Task(Of Boolean) Implements ISplitManager.DumpAllSplitBreaksAsync

      Await Task.CompletedTask

      Return True

    End Function


  End Class

End Namespace
