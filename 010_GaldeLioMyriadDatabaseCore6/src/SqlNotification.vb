Imports System.Data.SqlClient
Imports GaldeLio.Common6

''' <summary>
''' Tells its owner when the rows a query selects change in the database, through SQL Server query
''' notifications (SqlDependency). Each notification fires once: the owner calls
''' StartNotificationAsync again to keep listening.
''' </summary>
Public Class SqlNotification

    ''' <summary>
    ''' What the notification watches.
    ''' </summary>
    Public Enum ChangeSource
        Unknown = 0
        PlayoutLog = 1
        MyriadTasks = 2
    End Enum

    Public Class NotificationParameter
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' The query to watch; it must follow SQL Server's rules for query notifications (two-part
    ''' table names, named columns).
    ''' </summary>
    Public Class NotificationParams
        Public ReadOnly Property Sql As String
        Public ReadOnly Property Parameters As List(Of NotificationParameter)

        ''' <summary>
        ''' The query under the name the play engine uses, which may rewrite it before the watch starts.
        ''' </summary>
        Public Property CommandString As String
            Get
                Return _Sql
            End Get
            Set(value As String)
                _Sql = value
            End Set
        End Property

        Public Sub New(sql As String, parameters As List(Of NotificationParameter))
            Me.Sql = sql
            Me.Parameters = If(parameters, New List(Of NotificationParameter))
        End Sub
    End Class

    Public Event NotificationTriggered(sender As SqlNotification, e As SqlNotificationEventArgs)

    Private ReadOnly _Name As String
    Private ReadOnly _ConnectionString As String
    Private ReadOnly _TimeoutSeconds As Integer
    Private ReadOnly _SilentMode As Boolean
    Private _Params As NotificationParams
    Private _Dependency As SqlDependency
    Private _Stopped As Boolean

    Public ReadOnly Property Source As ChangeSource

    Public Sub New(name As String, connectionString As String, silentMode As Boolean)
        Me.New(name, connectionString, 0, silentMode)
    End Sub

    Public Sub New(name As String, connectionString As String, source As ChangeSource, silentMode As Boolean)
        Me.New(name, connectionString, 0, silentMode)
        Me.Source = source
    End Sub

    ''' <summary>
    ''' A timeout of 0 waits without limit.
    ''' </summary>
    Public Sub New(name As String, connectionString As String, timeoutSeconds As Integer, silentMode As Boolean)
        _Name = name
        _ConnectionString = connectionString
        _TimeoutSeconds = timeoutSeconds
        _SilentMode = silentMode
    End Sub

    ''' <summary>
    ''' Starts the query notification listener of the database and watches the query.
    ''' </summary>
    Public Async Function SetupNotificationAsync(params As NotificationParams) As Task(Of Boolean)
        _Params = params
        Try
            SqlDependency.Start(_ConnectionString)
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.StartingSqlNotificationsForDatabaseValueErrorText, _Name), ex, _SilentMode)
            Return False
        End Try
        Return Await StartNotificationAsync()
    End Function

    ''' <summary>
    ''' Runs the watched query with a new dependency, so the next change is reported.
    ''' </summary>
    Public Async Function StartNotificationAsync() As Task(Of Boolean)
        If _Params Is Nothing Then Return False
        _Stopped = False
        Try
            Using connection As New SqlConnection(_ConnectionString)
                Await connection.OpenAsync()
                Using command As New SqlCommand(_Params.Sql, connection)
                    For Each parameter In _Params.Parameters
                        command.Parameters.AddWithValue(parameter.Name, If(parameter.Value, DBNull.Value))
                    Next
                    Dim dependency = If(_TimeoutSeconds > 0, New SqlDependency(command, Nothing, _TimeoutSeconds), New SqlDependency(command))
                    AddHandler dependency.OnChange, AddressOf Dependency_OnChange
                    _Dependency = dependency
                    Using reader = Await command.ExecuteReaderAsync()
                        While Await reader.ReadAsync()
                        End While
                    End Using
                End Using
            End Using
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.StartingSqlNotificationsForDatabaseValueErrorText, _Name), ex, _SilentMode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the query to watch and starts the database's listener; the query itself is run now
    ''' only with startNotification, else by StartNotificationAsync or StartNotificationDelayed.
    ''' </summary>
    Public Function SetupNotification(params As NotificationParams, startNotification As Boolean) As Boolean
        _Params = params
        Try
            SqlDependency.Start(_ConnectionString)
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.StartingSqlNotificationsForDatabaseValueErrorText, _Name), ex, _SilentMode)
            Return False
        End Try
        If startNotification Then StartNotificationDelayed(0)
        Return True
    End Function

    ''' <summary>
    ''' Starts watching the query after the delay, without waiting for it.
    ''' </summary>
    Public Async Sub StartNotificationDelayed(delayMilliseconds As Integer)
        If delayMilliseconds > 0 Then Await Task.Delay(delayMilliseconds)
        Await StartNotificationAsync()
    End Sub

    Public Sub StopNotification()
        _Stopped = True
        If _Dependency IsNot Nothing Then RemoveHandler _Dependency.OnChange, AddressOf Dependency_OnChange
        _Dependency = Nothing
    End Sub

    Private Sub Dependency_OnChange(sender As Object, e As SqlNotificationEventArgs)
        RemoveHandler CType(sender, SqlDependency).OnChange, AddressOf Dependency_OnChange
        If _Stopped Then Return
        RaiseEvent NotificationTriggered(Me, e)
    End Sub
End Class
