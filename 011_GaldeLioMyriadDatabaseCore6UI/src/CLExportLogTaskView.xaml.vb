' A XAML view for editing the parameters of a log-export task. It restores those parameters from
' the task's JSON string, makes sure a log-files location exists, and raises change notifications
' so that bindings refresh. InitialiseViewAsync reads the enabled stations from MyriadDatabase, so
' that property must be set before it is called. ValidateTaskParams writes the date expressions
' from the DocStartUtc and DocEndUtc controls into the parameters, then throws if no export path
' is set.
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.CLExportLogMyriadTask
Imports Newtonsoft.Json

Public Class CLExportLogTaskView
    Implements INotifyPropertyChanged, IMyriadTaskView

    ' INotifyPropertyChanged Members
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)

        ' Notify any subscribers
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)

        ' This call is required by the designer.
        InitializeComponent()

        Try
            ' A null ParamsString or malformed JSON throws and falls into the Catch, and JSON that
            ' deserialises to Nothing is replaced by the If, so the view always starts with a
            ' parameters object.
            TaskParams = If(JsonConvert.DeserializeObject(Of CLExportLogTaskParams)(taskInfo?.ParamsString), New CLExportLogTaskParams)
        Catch ex As Exception
            TaskParams = New CLExportLogTaskParams
        End Try

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' The Is Nothing test keeps Equals from being called on Nothing, and an unchanged
            ' value raises no notification.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property
    Public Property DirectoryDatabase As Directory6.DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As Directory6.DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
    End Property
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            ' The incoming base-typed value is stored in a CLExportLogTaskParams field, so it
            ' converts implicitly on assignment.
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                _TaskParams = value
                If _TaskParams IsNot Nothing Then
                    ' A missing location gets a default with an ".xml" suffix, so
                    ' ValidateTaskParams can call ValidateSettings on it without a null check.
                    If _TaskParams.LogFilesLocation Is Nothing Then
                        _TaskParams.LogFilesLocation = New LogFilesLocation With {.Suffix = ".xml"}
                    End If
                End If
                NotifyPropertyChanged(NameOf(TaskParams))
                ' Notifying the typed alias as well makes bindings that go through
                ' CLExportLogTaskParams refresh with TaskParams.
                NotifyPropertyChanged(NameOf(CLExportLogTaskParams))
            End If
        End Set
    End Property
    'Strong typed local to help VB code
    Public ReadOnly Property CLExportLogTaskParams As CLExportLogTaskParams
        Get
            Return _TaskParams
        End Get
    End Property

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        With _TaskParams
            ' The expressions are copied before validating, so the parameters carry what the user
            ' last entered even when validation then throws.
            .FirstHourUtcString = DocStartUtc.Expression
            .LastHourUtcString = DocEndUtc.Expression

            .LogFilesLocation.ValidateSettings()
            ' The localised message is the exception text shown when no export path is set.
            If Not .LogFilesLocation.HasFilePath Then Throw New Exception(MyriadDatabaseCore6.My.Resources.DatabaseResources.YouMustEnterLocationToExportLogFilesToText)
        End With
    End Sub
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(value) Then
                _AllStationInfos = value
                NotifyPropertyChanged(NameOf(AllStationInfos))
            End If
        End Set
    End Property
    Private _CurrentUser As MyriadUser
    Private _DirectoryDatabase As Directory6.DirectoryDatabase
    Private _TaskParams As CLExportLogTaskParams
    Private _AllStationInfos As List(Of StationInfo)

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' Awaiting a completed task lets the method satisfy the async interface without any real
        ' asynchronous work.
        Await Task.CompletedTask
        ' Only stations with IsEnabled true are listed, and a fresh list is assigned on every
        ' call.
        AllStationInfos = MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList
    End Function
End Class
