Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections

Namespace MyriadTasks

  ''' <summary>
  ''' Replicates with a remote database through the command line utility.
  ''' </summary>
  Public Class CLReplicateMyriadTask
    Inherits MyriadTaskBase

    Private _Params As ReplicationParameters

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, ReplicationParameters)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    ''' <summary>
    ''' The parts of ReplicationActions that the task factory reads by name.
    ''' </summary>
    <Flags>
    Public Enum ReplicationAction As Long
      MediaItems = ReplicationActionsFlags.AllMedia Or ReplicationActionsFlags.ChangedMedia
    End Enum

    Public Class ReplicationParameters
      Inherits MyriadTaskParamsBase

      Public Property ReplicationActions As ReplicationActionsFlags

      ''' <summary>
      ''' Nothing stands for no station chosen.
      ''' </summary>
      Public Property StationId As Integer?

      ''' <summary>
      ''' The number of the remote database connection to replicate with.
      ''' </summary>
      Public Property ConnectionNumber As Integer

      Public Property StartDateString As String
      Public Property EndDateString As String
      Public Property StartMediaId As Integer
      Public Property EndMediaId As Integer

      ''' <summary>
      ''' The group under which the time of the last replication of changed media is kept.
      ''' </summary>
      Public Property ChangedSinceGroup As String

      ''' <summary>
      ''' True when both date expressions parse to a date.
      ''' </summary>
      Public Function HasValidDateRange() As Boolean
        If String.IsNullOrWhiteSpace(StartDateString) OrElse String.IsNullOrWhiteSpace(EndDateString) Then Return False
        Return ModGeneral.ParseDate(StartDateString) > Date.MinValue AndAlso ModGeneral.ParseDate(EndDateString) > Date.MinValue
      End Function

    End Class


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Replication"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.ReplicationTaskNameText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=Replicate"
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Connection", ToInvariantString(_Params.ConnectionNumber), "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Actions", CLng(_Params.ReplicationActions).ToString(Globalization.CultureInfo.InvariantCulture), "=", False, " ")
        If _Params.StationId.HasValue Then commandLine = AddStringSection2(commandLine, "/StationId", ToInvariantString(_Params.StationId.Value), "=", False, " ")
        If _Params.StartDateString > "" Then commandLine = AddStringSection2(commandLine, "/StartDate", _Params.StartDateString, "=", False, " ")
        If _Params.EndDateString > "" Then commandLine = AddStringSection2(commandLine, "/EndDate", _Params.EndDateString, "=", False, " ")
        If _Params.EndMediaId > 0 Then
          commandLine = AddStringSection2(commandLine, "/StartMediaId", ToInvariantString(_Params.StartMediaId), "=", False, " ")
          commandLine = AddStringSection2(commandLine, "/EndMediaId", ToInvariantString(_Params.EndMediaId), "=", False, " ")
        End If
        If _Params.ChangedSinceGroup > "" Then commandLine = AddStringSection2(commandLine, "/ChangedSinceGroup", _Params.ChangedSinceGroup, "=", False, " ")
        Console.WriteLine($"{ModGeneral.ToFixedFormat(Date.Now, DateFormatEnum.dfYYYYMMDDHHMMSS)} Running CommandLine with Params: {commandLine}")

        Return Await RunCommandLineToolAsync(commandLine)
      Catch ex As Exception
        TaskResult = New BooleanResult(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(ex)
      End Try
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Try
        _Params = EnsureParamsValid(Of ReplicationParameters)(params)
        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
