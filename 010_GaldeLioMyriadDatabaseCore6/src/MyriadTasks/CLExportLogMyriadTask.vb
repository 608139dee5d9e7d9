Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  ''' <summary>
  ''' Exports a station's scheduled log hours to log files through the command line utility.
  ''' </summary>
  Public Class CLExportLogMyriadTask
    Inherits MyriadTaskBase

    Private _Params As CLExportLogTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, CLExportLogTaskParams)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    Public Class CLExportLogTaskParams
      Inherits MyriadTaskParamsWithDatesBase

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
      ''' Where and in which format the log files are written.
      ''' </summary>
      Private _LogFilesLocation As LogFilesLocation
      Public Property LogFilesLocation As LogFilesLocation
        Get
          Return _LogFilesLocation
        End Get
        Set(value As LogFilesLocation)
          If _LogFilesLocation Is Nothing OrElse Not _LogFilesLocation.Equals(value) Then
            _LogFilesLocation = value
            NotifyPropertyChanged(NameOf(LogFilesLocation))
          End If
        End Set
      End Property

    End Class


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Export Log"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.ExportScheduledLogTaskNameText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=ExportLog"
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
        _Params = EnsureParamsValid(Of CLExportLogTaskParams)(params)
        If _Params.LogFilesLocation Is Nothing OrElse Not _Params.LogFilesLocation.HasFilePath Then
          Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.YouMustEnterLocationToExportLogFilesToText}
        End If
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
