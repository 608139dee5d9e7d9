' Code-behind for a view that edits the parameters of an update-log-with-listener-requests task.
' The constructor builds the typed parameters from the task's JSON string. The host assigns
' MyriadDatabase, CurrentUser and DirectoryDatabase. InitialiseViewAsync then needs MyriadDatabase
' to be set, because it reads the database's stations to fill AllStationInfos. ValidateTaskParams
' copies the log-hour expression from the form into the parameters. Most setters raise
' PropertyChanged so that bindings refresh.
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

Partial Public Class UpdateLogWithListenerRequestsTaskView
    Implements IMyriadTaskView, INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The If covers a Nothing result from deserialization, and the Catch covers malformed
            ' JSON. Either way TaskParams ends up non-Nothing, and because it is assigned through
            ' the property, notifications for both parameter properties are raised.
            TaskParams = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams)(taskInfo?.ParamsString), New UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams)
        Catch ex As Exception
            TaskParams = New UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams
        End Try

    End Sub

    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            ' Reference or overridden equality decides whether to notify. While the field is
            ' Nothing, any assignment is stored and notified, even another Nothing.
            If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(value) Then
                _AllStationInfos = value

                NotifyPropertyChanged("AllStationInfos")
            End If
        End Set
    End Property


    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Reference to the MyriadDatabase (initially Nothing)
    ''' </summary>
    Public Property MyriadDatabase() As MyriadDatabase _
        Implements IMyriadTaskView.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            ' Unlike the neighbouring setters, this one raises no PropertyChanged, so bindings to
            ' MyriadDatabase are not refreshed by assignment.
            _MyriadDatabase = value
        End Set
    End Property


    Private _CurrentUser As MyriadUser
    ''' <summary>
    ''' The current MyriadUser.
    ''' </summary>
    Public Property CurrentUser() As MyriadUser _
        Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As MyriadUser)
            If _CurrentUser Is Nothing OrElse
                    Not _CurrentUser.Equals(value) Then
                _CurrentUser = value

                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property


    Private _DirectoryDatabase As DirectoryDatabase
    ''' <summary>
    ''' The current DirectoryDatabase.
    ''' </summary>
    Public Property DirectoryDatabase() As DirectoryDatabase _
        Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(ByVal value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse
                    Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value

                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents lets _TaskParams_PropertyChanged receive the parameters' own PropertyChanged
    ''' events.
    ''' </summary>
    Private WithEvents _TaskParams As UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams


    Public Property TaskParams() As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(ByVal value As MyriadTaskParamsBase)
            ' CType throws InvalidCastException for a MyriadTaskParamsBase of another subtype.
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                _TaskParams = CType(value, UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams)

                NotifyPropertyChanged("TaskParams")
                ' Raised too because UpdateLogWithListenerRequestsParams returns this same field.
                NotifyPropertyChanged("UpdateLogWithListenerRequestsParams")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Typed access to the field behind TaskParams, for bindings that need the task-specific
    ''' members.
    ''' </summary>
    Public ReadOnly Property UpdateLogWithListenerRequestsParams() As UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams
        Get
            Return _TaskParams
        End Get
    End Property


    ''' <summary>
    ''' Relies on _TaskParams being non-Nothing, which the constructor ensures unless Nothing was
    ''' later assigned.
    ''' </summary>
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams

        'Update the TaskParams
        Me._TaskParams.LogHourStartUtcString = DOCLogHour.Expression

    End Sub

    Private Sub _TaskParams_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _TaskParams.PropertyChanged

    End Sub

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' Completes at once, so the whole method runs synchronously.
        Await Task.CompletedTask
        ' Each call builds a new list, so the setter's Equals check fails and PropertyChanged is
        ' raised every time.
        AllStationInfos = MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList
    End Function
End Class
