Imports GaldeLio.Directory6
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

Namespace MyriadTasks

  ''' <summary>
  ''' Mixes the items of one or more scheduled log hours down into a single audio file.
  ''' </summary>
  Public Class LogHourMixdownMyriadTask
    Inherits MyriadTaskBase

    Public Enum DestinationTypeEnum
      File
    End Enum

    Public Class LogHourMixdownTaskParams
      Inherits MyriadTaskParamsWithLogHourDate

      Private _StationId As Integer
      Public Property StationId As Integer
        Get
          Return _StationId
        End Get
        Set(value As Integer)
          If Not _StationId.Equals(value) Then
            _StationId = value
            NotifyPropertyChanged(NameOf(StationId))
          End If
        End Set
      End Property

      ''' <summary>
      ''' The number of log hours mixed, from LogHourStartUtc on.
      ''' </summary>
      Public Property NumberOfHours As Integer = 1

      Public Property AudioFormat As AudioFormat

      Public Property DestinationType As DestinationTypeEnum = DestinationTypeEnum.File

      ''' <summary>
      ''' The audio file written when DestinationType is File.
      ''' </summary>
      Public Property Filepath As String

    End Class

    Private _Params As LogHourMixdownTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, LogHourMixdownTaskParams)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Log Hour Mixdown"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.LogHourMixdownTaskTitleText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Try
        _Params = EnsureParamsValid(Of LogHourMixdownTaskParams)(params)
        If MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
        If String.IsNullOrWhiteSpace(_Params.Filepath) Then Return New BooleanResult(False, New ArgumentNullException(NameOf(LogHourMixdownTaskParams.Filepath)))
        _Params.ResolveLogHourDate()
        If _Params.NumberOfHours < 1 Then _Params.NumberOfHours = 1
        SubTitle = ToShortDateTimeString(_Params.LogHourStartUtc.ToLocalTime)

        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        SetStatus(TaskStatusEnum.Running)

        Dim log As MyriadLog = MyriadDatabase.GetSharedPlayoutLog(_Params.StationId, True)
        Dim firstHourUtc As Date = _Params.LogHourStartUtc
        Dim lastHourUtc As Date = firstHourUtc.AddHours(_Params.NumberOfHours - 1)
        Dim readResult As ObjectResult(Of ILog.ReadItemsResult) = Await log.ReadItemsAsync(MyriadLog.GetSequenceWithHourStartIndex(firstHourUtc), MyriadLog.GetSequenceWithLastIndex(lastHourUtc), LogItemAdditionalInfoEnum.All, "")
        If readResult?.FailOrExceptionMessage > "" Then
          TaskResult = New BooleanResult(readResult)
          SetStatusWithException(TaskStatusEnum.Faulted, readResult.Exception)
          Return New BooleanResult(readResult)
        End If

        ' The session is written straight to the file the params name.
        Dim export As New MultiTrackExport(Title, _Params.Filepath)
        Dim mixdown As New LogMixdown With {.AudioFormat = _Params.AudioFormat, .Exporter = export}
        export.CreateSession(readResult?.Result?.LogItems, log, firstHourUtc, Progress, mixdown, Nothing)

        TaskResult = BooleanResult.TrueResult
        SetStatus(TaskStatusEnum.Finished)
        Return BooleanResult.TrueResult
      Catch ex As Exception
        TaskResult = New BooleanResult(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
