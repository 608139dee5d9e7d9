' Runs a media list import as a non-cancellable task. DoPrepareWorkAsync checks the parameters and
' builds a MediaImporter for the station. DoTaskWorkAsync then copies the import settings onto
' that importer, resets every item, runs the import and saves an HTML report. The params object is
' the shared state, and the prepare step must run first because the work step uses the importer it
' creates. PopulateMetrics reads the same item list afterwards to count outcomes.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadTasks

Public Class MediaListImporterMyriadTask

	Inherits MyriadTaskBase

	''' <summary>
	''' Created only in DoPrepareWorkAsync and Nothing until then, so DoTaskWorkAsync depends on
	''' preparation having succeeded.
	''' </summary>
	Private _Importer As MediaImporter
	Private _Params As MediaListImporterMyriadTaskParams

	<Obsolete("Should you be using the overload that takes a database object?")>
	Public Sub New()
	End Sub

	Public Sub New(ByVal creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
		MyBase.New(creator, database, directory)
		Me.Title = My.Resources.TaskResources.MediaListFileImportText
		Me.CanBeCancelled = False
	End Sub

	Public Overrides Property Params() As MyriadTaskParamsBase
		Get
			Return Me._Params
		End Get
		Set(value As MyriadTaskParamsBase)
			' Replaces the value and raises the change notification only when it differs.
			' DirectCast throws if a params object of another type is assigned.
			If Me._Params Is Nothing OrElse Not Me._Params.Equals(value) Then
				Me._Params = DirectCast(value, MediaListImporterMyriadTaskParams)
				NotifyPropertyChanged("Params")
			End If
		End Set
	End Property

	''' <summary>
	''' Record the source file type, the number of items imported and failed, and the item type when one is set.
	''' </summary>
	''' <param name="props">A hash table/dictionary of string properties. Add appropriate properties to this</param>
	''' <param name="metrics">A hash table/dictionary of numeric metrics. Add appropriate properties to this</param>
	Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
		If Me._Params IsNot Nothing Then
			' Any exception while gathering metrics is swallowed, so metrics can't fault the task.
			Try
				props("SourceFileType") = If(Me._Params.FileExtension, "").ToLower
				' For example, with 10 items of which 7 end with status OK, OKItemCount is 7 and
				' FailedItemCount is 3. When every item is OK, no FailedItemCount entry is added.
				Dim successCount = Me._Params.Items.Where(Function(it) it.Status = MediaImportItem.StatusEnum.OK).Count
				metrics("OKItemCount") = successCount
				If successCount < Me._Params.Items.Count Then metrics("FailedItemCount") = Me._Params.Items.Count - successCount
				With Me._Params.Settings
					If .SetItemType Then props("ItemType") = .ItemType.EnumDescription
				End With
			Catch ex As Exception
			End Try
		End If
	End Sub

	Public Class MediaListImporterMyriadTaskParams
		Inherits MyriadTaskParamsBase
		Public Property StationInfo As StationInfo
		Public Property Settings As RemoteMediaImporterSettings
		Public Property FileExtension As String
		Public Property ProgressTracker As ProgressClassTracker
		Public Property MaxItems As Integer
		Public Property Items As List(Of MediaImportItem)
	End Class

	Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
		Try
			Me.SetStatus(TaskStatusEnum.Running)
			Await Me._Importer.InitialiseAsync
			With Me._Importer
				.SetCategory = Me._Params.Settings.SetCategory
				.Category = Me._Params.Settings.Category
				.MediaAllocationType = Me._Params.Settings.MediaAllocationType
				.MediaIdOffset = Me._Params.Settings.MediaIdOffset
				.SanitiseTitleArtistChevrons = Me._Params.Settings.SanitiseTitleArtistChevrons
				.SetSchedulingInhibited = Me._Params.Settings.SetSchedulingInhibited
				.SchedulingInhibited = Me._Params.Settings.SchedulingInhibited
				.SetItemType = Me._Params.Settings.SetItemType
				.ItemType = Me._Params.Settings.ItemType
				.StartMediaId = Me._Params.Settings.StartMediaId
				.UseMediaIdOffset = Me._Params.Settings.UseMediaIdOffset
				.OverwriteMode = Me._Params.Settings.OverwriteMode
				.UpdateExistingMediaMode = Me._Params.Settings.UpdateExistingMediaItemsMode
				.IsRemoteMode = True
			End With

			' Each item starts from its source settings with an Idle status, so results from
			' earlier use don't carry into this run.
			Me._Params.Items.ForEach(Sub(it) ' Copy settings and make all statuses idle
										 it.SourceSettings.CopyTo(it.DestSettings)
										 it.Status = MediaImportItem.StatusEnum.Idle
									 End Sub)

			Me._Importer.SetItems(Me._Params.Items)
			Me.Progress = Me._Params.ProgressTracker
			' Overall progress is reported through the tracker supplied in the params rather than
			' any progress the items already hold.
			Me._Importer.UseExistingItemProgress = False
			Me._Importer.TotalImportProgress = Me.Progress
			Dim itemsToImport = Me._Importer.ImportItems.ToList
			Dim importRes = Await Me._Importer.RunImportAsync(itemsToImport, True)
			' A positive Result counts as success. Zero or below marks the task Faulted and writes
			' no report.
			If importRes.Result > 0 Then
				' The report goes under Logs\ImportWizard, named by station id plus a timestamp to
				' the second, so two imports for one station within the same second share a path.
				Dim reportPath = IO.Path.Combine(Me.MyriadDatabase.FileLocations.Logs, "ImportWizard",
										 $"Station{Me._Importer.StationInfo.StationId}-{Now.ToString("yyyy-MM-dd-HH-mm-ss")}.html")

				Try
					Dim dirPath = IO.Path.GetDirectoryName(reportPath)
					If Not IO.Directory.Exists(dirPath) Then
						IO.Directory.CreateDirectory(dirPath)
					End If
					' A failure to create the folder or save the report is only recorded, and the
					' task still finishes with the import result.
					Me._Importer.SaveReport(reportPath, True)
				Catch ex As Exception
					' Still allow task to send back result
					AppendException(ex)
				End Try

				Me.TaskResult = importRes
				Me.SetStatus(TaskStatusEnum.Finished)
			Else
				Me.TaskResult = importRes
				Me.SetStatus(TaskStatusEnum.Faulted)
			End If
		Catch ex As Exception
			' Any failure in the work step stores an IntegerResult carrying the exception and
			' faults the task.
			Me.TaskResult = New IntegerResult(ex)
			Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
			Return New BooleanResult(ex)
		End Try

		Return BooleanResult.TrueResult
	End Function

	Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
		Try
			' The checks run in order: database, station info, then items. Each one returns a
			' failing result with a message before the importer is built.
			Me._Params = Me.EnsureParamsValid(Of MediaListImporterMyriadTaskParams)(params)
			If Me.MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
			If Me._Params.StationInfo Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoStationInfoText}
			If Not Me._Params.Items.HasItems Then Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.MediaImporterHasNoItemsToImportText}
			Me._Importer = New MediaImporter(Me.MyriadDatabase, Me.MyriadDatabase.FileLocations.ProfileName, Me._Params.StationInfo, Me.MyriadDatabase.CurrentUser, Me._Params.Settings.UpdateExistingMediaItemsMode)
			Me.SetStatus(TaskStatusEnum.Prepared)
			' Gives the Async method an Await without doing any asynchronous work.
			Await Task.CompletedTask
			Return BooleanResult.TrueResult
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function
End Class
End Namespace
