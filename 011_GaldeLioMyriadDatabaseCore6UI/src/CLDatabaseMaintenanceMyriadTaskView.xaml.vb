' Provides the editing view for a database maintenance task. The constructor turns the task's
' stored JSON parameter string into a DatabaseMaintenanceParameters object, and falls back to
' default parameters when there is nothing to read or reading fails. The host fills
' MyriadDatabase, CurrentUser and DirectoryDatabase through the IMyriadTaskView interface, and
' reads the parameters back through TaskParams. TaskParams and Params share one field, and change
' notifications for both let bound controls follow whichever one they use.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports GaldeLio.Localisation
Imports System.Threading.Tasks
Imports System.Windows.Controls
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports Newtonsoft.Json


Public Class CLDatabaseMaintenanceMyriadTaskView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IMyriadTaskView


#Region "01100 Property NotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub
#End Region

#Region "01300 Constructors"
    Sub New(taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            ' When no task info is passed, taskInfo?.ParamsString gives Nothing. If deserializing
            ' returns Nothing, for example from the JSON text null, the If supplies fresh
            ' defaults, so TaskParams ends up set on every path through the constructor.
            TaskParams = If(JsonConvert.DeserializeObject(Of CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters)(taskInfo?.ParamsString), New CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters)

        Catch ex As Exception

            ' Any exception from deserialization, such as malformed JSON, is swallowed here, and
            ' the view starts from default parameters instead of failing to construct.
            TaskParams = New CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters

        End Try

    End Sub
#End Region

#Region "02001 Property MyriadDatabase As MyriadDatabase"
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Unlike CurrentUser and DirectoryDatabase, this setter raises no PropertyChanged, so bindings
    ''' on MyriadDatabase do not refresh when it is replaced.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            _MyriadDatabase = value
        End Set
    End Property
#End Region

#Region "02002 Property CurrentUser As MyriadUser"
    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As MyriadUser)
            ' The setter assigns whenever the stored value is Nothing, and otherwise only when
            ' Equals reports a different value, so setting an equal user again raises no
            ' notification.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
#End Region

#Region "02004 Property DirectoryDatabase As DirectoryDatabase"
    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(ByVal value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property
#End Region

#Region "01501 Property Params As DatabaseMaintenanceParameters"
    Private _TaskParams As CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                ' CType accepts a DatabaseMaintenanceParameters instance or Nothing; any other
                ' MyriadTaskParamsBase subtype throws InvalidCastException at this point.
                _TaskParams = CType(value, CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters)
                NotifyPropertyChanged("TaskParams")
                ' Params reads the same field, so it is announced as well; without this, controls
                ' bound to Params would keep showing the old object.
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives a typed view of the same parameters object, for bindings that need the
    ''' maintenance-specific members instead of the base type.
    ''' </summary>
    Public ReadOnly Property Params As CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters
        Get
            Return _TaskParams
        End Get
    End Property

#End Region

#Region "01502 Sub Validate()"
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams

    End Sub
#End Region

#Region "01504 Sub InitialiseView ()"
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync

        ' Awaiting an already completed task means the call finishes at once, and no view setup is
        ' done for this task type.
        Await Task.CompletedTask

    End Function
#End Region

End Class
