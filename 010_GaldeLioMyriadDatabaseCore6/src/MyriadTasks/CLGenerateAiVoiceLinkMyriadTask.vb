Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  ''' <summary>
  ''' Generates the AI voice links of a station's scheduled log hours through the command line utility.
  ''' </summary>
  Public Class CLGenerateAiVoiceLinkMyriadTask
    Inherits MyriadTaskBase

    Private _Params As GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Generate AI Voice Links"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.GenerateAIVoiceLinksTaskNameText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=GenerateAiVoiceLinks"
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/StationId", ToInvariantString(_Params.StationId), "=", False, " ")
        ' The range covers whole hours: the first hour from :00:00, the last hour to :59:59.
        commandLine = AddStringSection2(commandLine, "/StartDate", _Params.FirstHourUtc.ToString("yyyy-MM-dd") & "T" & _Params.FirstHourUtc.ToString("HH") & ":00:00Z", "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/EndDate", _Params.LastHourUtc.ToString("yyyy-MM-dd") & "T" & _Params.LastHourUtc.ToString("HH") & ":59:59Z", "=", False, " ")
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
        _Params = EnsureParamsValid(Of GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)(params)
        _Params.ResolveDateRange()
        If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
          SubTitle = $"{ToShortDateTimeString(_Params.FirstHourUtc.ToLocalTime)} to {ToShortDateTimeString(_Params.LastHourUtc.ToLocalTime)}"
        End If
        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
