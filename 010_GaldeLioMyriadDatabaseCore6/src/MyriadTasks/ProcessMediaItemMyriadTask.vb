Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  ''' <summary>
  ''' Processes one media item through the command line utility.
  ''' </summary>
  Public Class ProcessMediaItemMyriadTask
    Inherits MyriadTaskBase

    Private _Params As ProcessMediaItemTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, ProcessMediaItemTaskParams)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    Public Class ProcessMediaItemTaskParams
      Inherits MyriadTaskParamsBase

      Private _MediaId As Integer
      Public Property MediaId As Integer
        Get
          Return _MediaId
        End Get
        Set(value As Integer)
          If Not _MediaId.Equals(value) Then
            _MediaId = value
            NotifyPropertyChanged(NameOf(MediaId))
          End If
        End Set
      End Property

    End Class


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Process Media Item"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.ProcessMediaItemText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=ProcessMediaItem"
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/MediaId", ToInvariantString(_Params.MediaId), "=", False, " ")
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
        _Params = EnsureParamsValid(Of ProcessMediaItemTaskParams)(params)
        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
