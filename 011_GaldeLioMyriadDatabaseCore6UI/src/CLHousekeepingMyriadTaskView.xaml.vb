' A WPF view for a housekeeping task that has no parameters. The host sets the database, directory
' and current user, and the view raises PropertyChanged when one of them changes. The constructor
' gives it empty task parameters. Validation and initialisation do nothing.
Imports System.ComponentModel

Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.Directory6
Imports System.Windows.Controls

Public Class CLHousekeepingMyriadTaskView
    Implements IMyriadTaskView
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' taskInfo is not used. Setting TaskParams here means the getter returns an
    ''' EmptyMyriadTaskParams before any host assignment.
    ''' </summary>
    Public Sub New(ByVal taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.TaskParams = New EmptyMyriadTaskParams

    End Sub


    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase

    Dim _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' Notification fires only when the stored value was Nothing or differs by Equals.
            ' Assigning an equal value changes nothing and raises no event.
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")

            End If
        End Set
    End Property

    Dim _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse _DirectoryDatabase.Equals(value) = False Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")

            End If
        End Set
    End Property

    ''' <summary>
    ''' The field is typed to the empty parameters class, although the interface property exposes
    ''' the base type.
    ''' </summary>
    Dim _taskParams As EmptyMyriadTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _taskParams Is Nothing OrElse _taskParams.Equals(value) = False Then
                ' Only EmptyMyriadTaskParams or Nothing can be assigned. Any other subclass makes
                ' CType throw InvalidCastException.
                _taskParams = CType(value, EmptyMyriadTaskParams)
                NotifyPropertyChanged("TaskParams")

            End If
        End Set
    End Property

    ''' <summary>
    ''' There are no parameters, so nothing needs checking.
    ''' </summary>
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams

    End Sub

    Public Async Function InitialiseViewAsync(ByVal isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' There is nothing to load, so a completed task is returned whatever isNew is.
        Await Task.CompletedTask
    End Function

End Class
