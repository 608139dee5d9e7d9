' Code-behind for a task view that edits a scheduling time window. The constructor rebuilds the
' parameter object from the task's stored JSON. InitialiseViewAsync fills the list of enabled
' stations from the assigned database. ValidateTaskParams copies the start and end expressions
' into that object and rejects a start later than the end. The host must set MyriadDatabase before
' calling InitialiseViewAsync, because the station list is read from it. Every setter except
' MyriadDatabase raises PropertyChanged, and only when its field is empty or Equals reports a
' different value.
Imports System.Threading.Tasks
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.ScheduleAdvertsMyriadTask

Partial Public Class ScheduleAdvertsMyriadTaskView
    Implements IMyriadTaskView, INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    '''<summary>
    '''Holds all station infos
    '''</summary>
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return m_AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            ' List Equals compares references, so a new list with the same items still notifies,
            ' while reassigning the same instance does not.
            If m_AllStationInfos Is Nothing OrElse Not m_AllStationInfos.Equals(value) Then
                m_AllStationInfos = value
                NotifyPropertyChanged(NameOf(AllStationInfos))
            End If
        End Set
    End Property
    Private m_AllStationInfos As List(Of StationInfo)

    ''' <summary>
    ''' Holds the Myriad Database
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return m_MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            m_MyriadDatabase = value
        End Set
    End Property
    Private m_MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Holds the current user
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return m_CurrentUser
        End Get
        Set(value As MyriadUser)
            If m_CurrentUser Is Nothing OrElse Not m_CurrentUser.Equals(value) Then
                m_CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property
    Private m_CurrentUser As MyriadUser

    ''' <summary>
    ''' Holds the current directory IDs
    ''' </summary>
    Public Property DirectoryDatabase As Directory6.DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return m_DirectoryDatabase
        End Get
        Set(value As Directory6.DirectoryDatabase)
            If m_DirectoryDatabase Is Nothing OrElse Not m_DirectoryDatabase.Equals(value) Then
                m_DirectoryDatabase = value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
    End Property
    Private m_DirectoryDatabase As Directory6.DirectoryDatabase

    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return Me._taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If Me._taskParams Is Nothing OrElse Not Me._taskParams.Equals(value) Then
                Me._taskParams = value
                NotifyPropertyChanged(NameOf(TaskParams))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field has the concrete type, so any value assigned through the base-typed TaskParams
    ''' must be a ScheduleAdvertsTaskParams.
    ''' </summary>
    Private _taskParams As ScheduleAdvertsTaskParams

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        With Me._taskParams
            ' The expressions are written into the parameters before the check, so they stay
            ' updated even when the check then throws.
            .FirstHourUtcString = DOCStartUtc.Expression
            .LastHourUtcString = DOCEndUtc.Expression
            'validity check
            Dim StartLoc = ParseDate(DOCStartUtc.Expression)
            Dim EndLoc = ParseDate(DOCEndUtc.Expression)
            ' A start equal to the end passes, and only a start strictly later than the end is
            ' rejected.
            If (StartLoc.CompareTo(EndLoc) > 0) Then
                Throw New ArgumentException(My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
            End If


            ' Set the reason - keep constant, fine for a task
            Me._taskParams.Reason = MyriadCore6.ScheduleReasonEnum.CallingGive

        End With

    End Sub

    ''' <summary>
    ''' MyriadDatabase must already be assigned. Only stations whose IsEnabled is true are kept, and
    ''' they arrive as a new list, so PropertyChanged for AllStationInfos is raised on every call.
    ''' </summary>
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync

        ' The awaited task is already complete, so the rest runs synchronously on the caller's
        ' thread.
        Await Task.CompletedTask

        'set station collection
        AllStationInfos = Me.MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList()


    End Function

    Public Sub New(taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' If covers JSON that deserializes to Nothing, and the Catch covers any failure,
            ' including a missing taskInfo or unreadable text. TaskParams is therefore never empty
            ' after construction, which ValidateTaskParams relies on.
            TaskParams = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of ScheduleAdvertsMyriadTask.ScheduleAdvertsTaskParams)(taskInfo?.ParamsString), New ScheduleAdvertsTaskParams())
        Catch ex As Exception
            TaskParams = New ScheduleAdvertsTaskParams()
        End Try


    End Sub
End Class
