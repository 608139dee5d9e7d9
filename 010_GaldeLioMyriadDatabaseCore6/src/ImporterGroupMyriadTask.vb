Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

''' <summary>
''' Imports media using an importer group
''' </summary>
''' <remarks></remarks>
Public Class ImporterGroupMyriadTask
	Inherits MyriadTaskBase

#Region "Properties"

	'The params object we`d like to use
	Private _Params As ImporterGroupTaskParams

	'The actual task we wrap
	Private _ImporterGroup As ImporterGroups.ImporterGroup

	Public Overrides Property Params As MyriadTaskParamsBase
		Set(value As MyriadTaskParamsBase)
			' Change notification fires only for a different value. DirectCast throws if the value
			' is not an ImporterGroupTaskParams.
			If _Params Is Nothing OrElse Not _Params.Equals(value) Then
				_Params = DirectCast(value, ImporterGroupTaskParams)
				NotifyPropertyChanged("Params")
			End If
		End Set
		Get
			Return _Params
		End Get
	End Property

#End Region

#Region "Constructor & Destructor"

	<Obsolete("Should you be using the overload that takes a database object?")>
	Public Sub New()
		Title = "Import Media (Advanced)"
		CanBeCancelled = False
	End Sub

	Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
		MyBase.New(creator, database, directory)
		'Give ourselves a title
		Title = My.Resources.TaskResources.ImportMediaAdvancedText
		CanBeCancelled = False
	End Sub

#End Region

#Region "Methods"
	''' <summary>
	''' Give our derived classes a chance to populate the metrics for us
	''' </summary>
	''' <param name="props"></param>
	''' <param name="metrics"></param>
	''' <remarks></remarks>
	Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
		' Metrics are best-effort: if _Params is still Nothing or a value is missing, the
		' exception is swallowed so reporting cannot fail the task.
		Try
			With _Params.Params
				props("SourceType") = .SourceType.ToString
				props("SourceFileSelectionType") = .SourceFileSelectionType.ToString
				props("DestinationMediaItemType") = .DestinationMediaItemType.ToString
			End With
		Catch ex As Exception

		End Try
	End Sub

#End Region

#Region "IDisposable"

	Protected Overrides Sub Dispose(disposing As Boolean)
		' The group only exists once preparation got far enough to create it, hence the null
		' check; clearing it keeps a second Dispose from disposing it again.
		_ImporterGroup?.Dispose()
		_ImporterGroup = Nothing
		MyBase.Dispose(disposing)
	End Sub

#End Region

#Region "Structures"

	Public Class ImporterGroupTaskParams
		Inherits MyriadTaskParamsBase

		Public Params As ImporterGroups.GroupSettings

		Public Sub New()
		End Sub
	End Class

#End Region

#Region "Work Methods"

	Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)

		___BRDebug.EnterMethod2(DebugMode.Tasks, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\ImporterGroupMyriadTask.vb", 110)
		Await Task.CompletedTask

		Try
			'Set our parameters
			_Params = EnsureParamsValid(Of ImporterGroupTaskParams)(params)

			' Forces a periodic check whatever check type the incoming group settings carried, so
			' the settings in use always say Periodic.
			_Params.Params.CheckType = ImporterGroups.GroupSettings.CheckTypeEnum.Periodic

			'Give ourselves a title & description
			If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
				' Reached only when there is no task reference or the title is blank, so a
				' referenced task with a title keeps its own.
				Title = String.Format(My.Resources.TaskResources.ImportMedia0Into1Text, _Params.Params.SourceLocationDescription, _Params.Params.DestinationMediaSummary)
			End If

			'Make sure we have progress object to use
			Progress = New MyriadMediaEngineCore6.ProgressClassTracker

			'Create a new ImporterGroup based on the params
			_ImporterGroup = New ImporterGroups.ImporterGroup(MyriadDatabase) With {.Progress = Progress, .UsingExternalProgress = True, .Settings = _Params.Params}

			'Prepare/validate the group
			If Not Await _ImporterGroup.InitialiseGroupAsync(Nothing, True) Then
				' A failed initialise faults the task without an exception, unlike the catch
				' below.
				SetStatus(TaskStatusEnum.Faulted)
				Return BooleanResult.FalseResult
			End If

			'Set our status
			SetStatus(TaskStatusEnum.Prepared)

			Return BooleanResult.TrueResult

		Catch ex As Exception
			SetStatus(TaskStatusEnum.Faulted)
			Return New BooleanResult(ex)
		Finally
			___BRDebug.ExitMethod2(DebugMode.Tasks, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\ImporterGroupMyriadTask.vb", 148)
		End Try

	End Function

	''' <summary>
	''' Actually do the work we want
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

		___BRDebug.EnterMethod2(DebugMode.Tasks, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\ImporterGroupMyriadTask.vb", 81)

		' The import outcome is reported through TaskResult; _out is replaced only when an
		' exception is caught.
		Dim _out As New BooleanResult

		'Set the status
		SetStatus(TaskStatusEnum.Running)

		Try
			Try
				'Make a note of things for the user
				Progress.AddAction($"{Title} {SubTitle}")

				'Pass off the work to the the importer group to do the work
				Dim success As Boolean = Await _ImporterGroup.CheckForNewFilesToImportAsync()

				'Set our result
				TaskResult = New BooleanResult(success)

				'Finished up
				SetStatus(TaskStatusEnum.Finished)

			Catch ex As Exception
				' On failure TaskResult is an IntegerResult rather than a BooleanResult, so
				' readers of TaskResult must handle both types.
				TaskResult = New IntegerResult(0, ex)
				SetStatusWithException(TaskStatusEnum.Faulted, ex)
				_out = New BooleanResult(False, ex)
			End Try
		Finally
			___BRDebug.ExitMethod2(DebugMode.Tasks, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\ImporterGroupMyriadTask.vb", 101)
		End Try

		Return _out

	End Function
#End Region

End Class
