Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  ''' <summary>
  ''' Runs the database maintenance of the command line utility on this database.
  ''' </summary>
  Public Class CLDatabaseMaintenanceMyriadTask
    Inherits MyriadTaskBase

    Private _Params As DatabaseMaintenanceParameters

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, DatabaseMaintenanceParameters)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    ''' <summary>
    ''' The maintenance takes no settings of its own: the utility works on the database named on
    ''' its command line.
    ''' </summary>
    Public Class DatabaseMaintenanceParameters
      Inherits MyriadTaskParamsBase
    End Class


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Database Maintenance"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.TaskResources.DatabaseMaintenanceTaskNameText
      CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=RunDatabaseMaintenance"
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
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
        _Params = EnsureParamsValid(Of DatabaseMaintenanceParameters)(params)
        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
