' Provides the editor view for a delete-media task's parameters. The constructor loads a
' DeleteMediaItemMyriadTaskParams from the task's JSON, and the view's bindings and the browse
' command then edit that object directly. ValidateTaskParams checks the edited values against
' MyriadDatabase.MaxMediaId, so MyriadDatabase must be assigned before validation runs.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.DeleteMediaItemMyriadTask
Imports Newtonsoft.Json
Imports Prism.Commands

Public Class DeleteMediaItemMyriadTaskView
    Implements IMyriadTaskView, INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        ' If taskInfo is missing, the JSON is unreadable, or it deserializes to Nothing, default
        ' parameters are used instead, so _taskParams is never Nothing once construction ends.
        Try
            Me.TaskParams = If(JsonConvert.DeserializeObject(Of DeleteMediaItemMyriadTaskParams)(taskInfo?.ParamsString), New DeleteMediaItemMyriadTaskParams())
        Catch ex As Exception
            Me.TaskParams = New DeleteMediaItemMyriadTaskParams()
        End Try
    End Sub

#Region "Interface"

    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase

    Private _CurrentUser As MyriadUser

    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' Notifies only when the value actually changes; while the field is still Nothing, any
            ' assignment is stored and raises the event.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _DirectoryDatabase As DirectoryDatabase

    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the concrete parameter type so the view can reach the delete fields, while the
    ''' interface property exposes it as the base type.
    ''' </summary>
    Private _taskParams As DeleteMediaItemMyriadTaskParams

    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _taskParams Is Nothing OrElse Not _taskParams.Equals(value) Then
                ' A parameters object of any other derived type makes DirectCast throw
                ' InvalidCastException.
                _taskParams = DirectCast(value, DeleteMediaItemMyriadTaskParams)
                NotifyPropertyChanged("TaskParams")
            End If
        End Set
    End Property

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        ' Only the fields used by the selected delete type are checked; for any other DeleteType
        ' value nothing is validated.
        Select Case _taskParams.DeleteType
            Case DeleteMediaItemMyriadTask.DeleteTypeEnum.SingleMedia
                ' The valid range is 1 to MaxMediaId inclusive; with MaxMediaId 1000, the values 0
                ' and 1001 are rejected while 1 and 1000 pass.
                If _taskParams.MediaId <= 0 OrElse _taskParams.MediaId > MyriadDatabase.MaxMediaId Then
                    Throw New ArgumentOutOfRangeException(String.Format(My.Resources.DatabaseResources.MediaIdMustBeBetween1AndValueText, MyriadDatabase.MaxMediaId))
                End If
            Case DeleteMediaItemMyriadTask.DeleteTypeEnum.Range
                If _taskParams.RangeStartMediaId <= 0 OrElse _taskParams.RangeStartMediaId > MyriadDatabase.MaxMediaId Then
                    Throw New ArgumentOutOfRangeException(String.Format(My.Resources.DatabaseResources.RangeStartMediaIdMustBeBetween1AndValueText, MyriadDatabase.MaxMediaId))
                End If
                If _taskParams.RangeEndMediaId <= 0 OrElse _taskParams.RangeEndMediaId > MyriadDatabase.MaxMediaId Then
                    Throw New ArgumentOutOfRangeException(String.Format(My.Resources.DatabaseResources.RangeEndMediaIdMustBeBetween1AndValueText, MyriadDatabase.MaxMediaId))
                End If
                ' In Range mode a non-blank ListFile is also required, in addition to both range
                ' bounds.
                If String.IsNullOrWhiteSpace(_taskParams.ListFile) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.DatabaseResources.PathToListFileToReadFromCannotBeEmptyText)
                End If
        End Select
    End Sub

#End Region

    Private _BrowseForListFileCommand As DelegateCommand

    Public ReadOnly Property BrowseForListFileCommand As DelegateCommand
        Get
            ' The command is created on first read and then reused, so bindings always get the
            ' same instance.
            If _BrowseForListFileCommand Is Nothing Then
                _BrowseForListFileCommand = New DelegateCommand(AddressOf BrowseForListFile)
            End If
            Return _BrowseForListFileCommand
        End Get
    End Property

    Private Sub BrowseForListFile()
        Dim existingPath As String = _taskParams.ListFile
        Dim dlg = New Microsoft.Win32.OpenFileDialog
        dlg.FileName = ""


        dlg.CheckPathExists = True
        ' The chosen file need not exist yet, but its folder must.
        dlg.CheckFileExists = False

        ' The dialog opens in the folder of the current list file; if that path cannot be parsed,
        ' the exception is swallowed and the dialog's default folder is used.
        If _taskParams.ListFile IsNot Nothing Then
            Try
                dlg.InitialDirectory = IO.Path.GetDirectoryName(_taskParams.ListFile)
            Catch ex As Exception

            End Try
        End If

        Dim result As Boolean? = dlg.ShowDialog(HelperWpf.FindParent(Of Window)(Me))
        ' ShowDialog returns a nullable result; GetValueOrDefault treats Nothing as False, so
        ' ListFile changes only when the user confirms.
        If result.GetValueOrDefault Then
            _taskParams.ListFile = dlg.FileName
        End If

    End Sub

    ''' <summary>
    ''' Needs no setup and returns an already completed task.
    ''' </summary>
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
    End Function

End Class
