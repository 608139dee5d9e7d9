' Code-behind for a task view that edits media-watch parameters. The constructor rebuilds the
' parameter object from the task's stored JSON and falls back to defaults. ValidateTaskParams
' checks the parsed media IDs against the database's MaxMediaId and requires a warning value of at
' least 1. Because validation reads MyriadDatabase, the host must assign it first.
' InitialiseViewAsync has no work to do here. The parameter object is reachable through both the
' base-typed TaskParams and the concrete WatchMediaTaskParams, which share one field.
Imports GaldeLio.Directory6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.WatchMediaMyriadTask

Imports GaldeLio.MyriadCore6
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports System.Threading.Tasks

Partial Public Class WatchMediaMyriadTaskView
    Implements IMyriadTaskView, INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Holds the Myriad Database
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return Me.m_MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            Me.m_MyriadDatabase = value
        End Set
    End Property
    Private m_MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Holds the current user
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return Me.m_CurrentUser
        End Get
        Set(value As MyriadUser)
            ' Notifies when the field is still empty, or when Equals reports a different user.
            If Me.m_CurrentUser Is Nothing OrElse Not Me.m_CurrentUser.Equals(value) Then
                Me.m_CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property
    Private m_CurrentUser As MyriadUser

    ''' <summary>
    ''' Holds the current directory IDs
    ''' </summary>
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return Me.m_DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If Me.m_DirectoryDatabase Is Nothing OrElse Not Me.m_DirectoryDatabase.Equals(value) Then
                Me.m_DirectoryDatabase = value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
    End Property
    Private m_DirectoryDatabase As DirectoryDatabase

    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return Me._TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If Me._TaskParams Is Nothing OrElse Not Me._TaskParams.Equals(value) Then
                Me._TaskParams = value
                NotifyPropertyChanged(NameOf(TaskParams))
                ' WatchMediaTaskParams reads the same field, so its listeners must be told of the
                ' change too.
                NotifyPropertyChanged(NameOf(WatchMediaTaskParams))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field has the concrete type, so any value assigned through the base-typed TaskParams
    ''' must be a WatchMediaTaskParams.
    ''' </summary>
    Private _TaskParams As WatchMediaTaskParams

    Public ReadOnly Property WatchMediaTaskParams As WatchMediaTaskParams
        Get
            Return Me._TaskParams
        End Get
    End Property

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        ' Validation stops at the first failure and throws an ArgumentException with a message
        ' from the task resources.
        With Me._TaskParams
            'validity check - media ids
            Dim MediaIds = .ParseMediaIds(True)
            ' Both Nothing and an empty result are rejected, so at least one ID is required.
            If MediaIds Is Nothing OrElse Not MediaIds.Any() Then
                Throw New ArgumentException(TaskResources.MediaWatchNoMediaIDsSpecifiedErrorText)
            End If
            For Each MIT In MediaIds
                ' The bounds are inclusive: with a MaxMediaId of 5000, IDs 0 and 5000 pass and
                ' 5001 fails.
                If MIT.Item1 < 0 OrElse MIT.Item1 > Me.MyriadDatabase.MaxMediaId Then
                    Throw New ArgumentException(String.Format(TaskResources.MediaWatchMediaStartValidityErrorText, MIT.Item1, Me.MyriadDatabase.MaxMediaId))
                End If
                If MIT.Item2 > 0 Then
                    If MIT.Item2 < 0 OrElse MIT.Item2 > Me.MyriadDatabase.MaxMediaId Then
                        Throw New ArgumentException(String.Format(TaskResources.MediaWatchMediaEndValidityErrorText, MIT.Item2, Me.MyriadDatabase.MaxMediaId))
                    End If
                    ' A span of at most 100 is allowed: 10 to 110 gives 100 and passes, while 10
                    ' to 111 gives 101 and throws.
                    If (MIT.Item2 - MIT.Item1) > 100 Then
                        Throw New ArgumentException(TaskResources.MediaWatchMediaRangeMaxCountErrorText)
                    End If
                End If
            Next
            'validity check - warning value check
            If .WarningValue < 1 Then
                ' Zero and negative warning values are refused.
                Throw New ArgumentException(TaskResources.MediaWatchWarningTimeValueValidityErrorText)
            End If
        End With

    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' A missing taskInfo, a Nothing result or any exception all leave a default
            ' WatchMediaTaskParams, so the field is never empty when ValidateTaskParams runs.
            Me.TaskParams = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of WatchMediaTaskParams)(taskInfo?.ParamsString), New WatchMediaTaskParams())
        Catch ex As Exception
            Me.TaskParams = New WatchMediaTaskParams()
        End Try

    End Sub

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' There is nothing to load, so the returned task is already complete.
        Await Task.CompletedTask
    End Function

End Class
