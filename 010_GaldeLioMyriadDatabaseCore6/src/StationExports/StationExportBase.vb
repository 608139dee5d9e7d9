' Writes log items out as text exports: the items are split into time groups, each group is turned
' into text by the derived class, and that text goes to local files, an FTP server or Dropbox.
' WriteLogItemsAsync drives the flow: SplitLogItemsIntoTimeGroups uses GetSplitBy and ExportAsUtc
' to build the groups, and WriteGroupedItemsAsync renders each group and sends it to the target
' chosen by Settings.LogFilesLocation. FTP and Dropbox uploads first write a staging copy under
' the database's Logs folder. Every step reports through result objects, and the first failure
' stops the remaining work.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports

	Public MustInherit Class StationExportBase
		''' <summary>
		''' Supplies the Logs folder where FTP and Dropbox uploads are staged.
		''' </summary>
		Protected ReadOnly _MyriadDatabase As MyriadDatabase
		''' <summary>
		''' Nothing when the single-argument constructor was used; it is passed unchanged to every
		''' upload call.
		''' </summary>
		Protected ReadOnly _ProgressItem As ProgressItem

		''' <summary>
		''' The location type, target filenames and connection details used for writing all come
		''' from here.
		''' </summary>
		Public MustOverride ReadOnly Property Settings As IStationExportSettings

		<Newtonsoft.Json.JsonConverter(GetType(EnumNameJsonConverter))>
		Public MustOverride ReadOnly Property ExportType As StationExportTypeEnum

		''' <summary>
		''' Selects UTC or local time both for grouping items and for building target filenames.
		''' </summary>
		Public MustOverride Function ExportAsUtc() As Boolean


		''' <summary>
		''' Returns Nothing for a failure without a message, or a result carrying a message, and the
		''' caller turns either into a failed write.
		''' </summary>
		Protected MustOverride Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult


		Protected Enum SplitByEnum
			AllInOne
			Hours
			Days
		End Enum
		''' <summary>
		''' Chooses how SplitLogItemsIntoTimeGroups buckets the items before each bucket is written
		''' as its own export.
		''' </summary>
		Protected MustOverride Function GetSplitBy() As SplitByEnum

		Public Overridable Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
			Return Nothing
		End Function

		''' <summary>
		''' Inside every group, items are sorted by SequenceBase and then by SequenceIndex. A null
		''' or empty input list gives an empty list, so nothing is written.
		''' </summary>
		Protected Function SplitLogItemsIntoTimeGroups(logItems As List(Of LogItem), splitBy As SplitByEnum, exportAsUtc As Boolean) As List(Of (exportDate As Date, logItems As List(Of LogItem)))
			If logItems Is Nothing OrElse logItems.Count = 0 Then
				Return New List(Of (exportDate As Date, logItems As List(Of LogItem)))
			End If

			Select Case splitBy
				Case SplitByEnum.AllInOne
					' The group date is taken from the first item in list order, not from the
					' earliest item after sorting.
					Dim exportDate = logItems.First.SequenceBaseDateTimeUtc
					Return New List(Of (exportDate As Date, logItems As List(Of LogItem))) From {(exportDate, logItems.OrderBy(Function(i) i.SequenceBase).ThenBy(Function(i) i.SequenceIndex).ToList)}
				Case SplitByEnum.Hours
					' Items are truncated to their UTC hour. In local mode the truncated value is
					' then converted with ToLocalTime, which treats the unspecified-kind date as
					' UTC. So items at 10:05 and 10:55 UTC share one group, keyed 12:00 local at
					' UTC+2.
					Return (From i In logItems Group By hourGroup = If(exportAsUtc = False, New Date(i.SequenceBaseDateTimeUtc.Year, i.SequenceBaseDateTimeUtc.Month, i.SequenceBaseDateTimeUtc.Day, i.SequenceBaseDateTimeUtc.Hour, 0, 0).ToLocalTime, New Date(i.SequenceBaseDateTimeUtc.Year, i.SequenceBaseDateTimeUtc.Month, i.SequenceBaseDateTimeUtc.Day, i.SequenceBaseDateTimeUtc.Hour, 0, 0)) Into Group Select (exportDate:=hourGroup, logItems:=Group.OrderBy(Function(i) i.SequenceBase).ThenBy(Function(i) i.SequenceIndex).ToList)).ToList
				Case SplitByEnum.Days
					' In local mode each timestamp is converted to local time before rounding
					' down, so the day boundaries are local midnights rather than UTC midnights.
					Return (From i In logItems Group By dayGroup = If(exportAsUtc = False, ModGeneral.RoundDownToDay(i.SequenceBaseDateTimeUtc.ToLocalTime), ModGeneral.RoundDownToDay(i.SequenceBaseDateTimeUtc)) Into Group Select (exportDate:=dayGroup, logItems:=Group.OrderBy(Function(i) i.SequenceBase).ThenBy(Function(i) i.SequenceIndex).ToList)).ToList
			End Select
			Return Nothing
		End Function

		''' <summary>
		''' Because this constructor is private, derived classes must chain to one of the protected
		''' constructors below.
		''' </summary>
		Private Sub New() 'to prevent abstract base from being instantiated without initialization

		End Sub

		Protected Sub New(database As MyriadDatabase)
			_MyriadDatabase = database
		End Sub

		Protected Sub New(database As MyriadDatabase, progress As ProgressItem)
			_MyriadDatabase = database
			_ProgressItem = progress
		End Sub


		Protected Overridable Async Function WriteGroupedItemsAsync(logItems As List(Of LogItem), exportDateUtc As Date) As Task(Of ObjectResult(Of List(Of String)))
			' Checked before any content is generated, so a missing location costs no rendering
			' work.
			If Settings.LogFilesLocation Is Nothing Then
				Return New ObjectResult(Of List(Of String))(My.Resources.DatabaseResources.LogfileslocationNotSetInExportSettingsText, Nothing)
			End If

			Dim r1 = GenerateTextContentsForGroupedItems(logItems)
			If r1 Is Nothing Then
				Return New ObjectResult(Of List(Of String))(My.Resources.DatabaseResources.FailedToGenerateContentsForLogItemsText, Nothing)
			End If
			' A result with a message is wrapped and passed back, so the derived class's failure
			' text reaches the caller unchanged.
			If r1.FailOrExceptionMessage > "" Then Return New ObjectResult(Of List(Of String))(r1)

			'For the next steps, if potentially applicable, it is important that each group of log items represent a period of time; ideally an entire hour but at a minimum an entire day in local currentUtcDate. The situation to avoid is one in which, because a group covers less (or more) than an entire day, the export "day" get skipped(or covered twice).
			Dim appropriateDate = If(ExportAsUtc = True, exportDateUtc, exportDateUtc.ToLocalTime)

			' On success each branch returns the list of target filenames written. Any other
			' location type fails with a formatted message naming that type.
			Select Case Settings.LogFilesLocation.LocationType
				Case LogFilesLocation.LocationTypeEnum.Files
					Dim result = New List(Of String)
					' The same contents go to every filename. The first exception stops the loop
					' and returns only the exception, without listing the files already written.
					For Each filename In Settings.LogFilesLocation.GetFilenames(appropriateDate)
						Try
							System.IO.File.WriteAllText(filename, r1.Result)
							result.Add(filename)
						Catch ex As Exception
							Return New ObjectResult(Of List(Of String))(ex)
						End Try
					Next
					Return New ObjectResult(Of List(Of String))(result)


				Case LogFilesLocation.LocationTypeEnum.FTP
					Return Await WriteContentsToFtpServerAsync(r1.Result, Settings.LogFilesLocation, appropriateDate)


				Case LogFilesLocation.LocationTypeEnum.Dropbox
					Return Await WriteContentsToDropboxAsync(r1.Result, Settings.LogFilesLocation, appropriateDate)


				Case Else
					Return New ObjectResult(Of List(Of String))(String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, Settings.LogFilesLocation.LocationType), Nothing)
			End Select

		End Function

		''' <summary>
		''' For each target name, the contents are first saved to a local staging file and then
		''' uploaded. The first failure returns at once, so the success list is only returned when
		''' every name was uploaded.
		''' </summary>
		Protected Async Function WriteContentsToFtpServerAsync(contents As String, location As LogFilesLocation, exportDate As Date) As Task(Of ObjectResult(Of List(Of String)))
			Dim returnList As New List(Of String)

			For Each filename In location.GetFilenames(exportDate)
				' Each filename must be an absolute URI; its path part decides both the remote
				' path and the staging path.
				Dim uri = New Uri(filename)


				'upload files to {MyMainDatabase\Logs\Main\FTP\


				Dim localFileLocation = $"{IO.Path.Combine(_MyriadDatabase.FileLocations.Logs, "Main", "FTP")}{uri.LocalPath.Replace("/", "\")}"
				Dim localFilesDirectory = IO.Path.GetDirectoryName(localFileLocation)
				If IO.Directory.Exists(localFilesDirectory) = False Then
					Try
						IO.Directory.CreateDirectory(localFilesDirectory)
					Catch ex As Exception
						Return New ObjectResult(Of List(Of String))(String.Format(My.Resources.DatabaseResources.FailedToCreateLocalUploadStagingDirectory0ColonText, localFilesDirectory, ex.Message), ex)
					End Try
				End If

				Try
					IO.File.WriteAllText(localFileLocation, contents)
				Catch ex As Exception
					Dim message = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.FailedToWriteContentsToLocalStagingFile0ColonText, localFileLocation, ex.Message), ex, True, False)
					Return New ObjectResult(Of List(Of String))(message, ex)
				End Try

				' A new helper is created for each file and disposed in the Finally block, whether
				' the upload succeeds, fails or throws.
				Dim site = New FtpHelper(location.FtpHost, location.FtpPassiveMode, location.FtpUsername, location.FtpPassword)

				Try
					' A null result and a non-success result each end the whole method. Only
					' successful uploads add the original filename to the list.
					Dim r = Await site.UploadFileAsync(localFileLocation, uri.LocalPath, _ProgressItem)

					If r Is Nothing Then
						Return New ObjectResult(Of List(Of String)) With {.FailMessage = My.Resources.DatabaseResources.FailedToUploadFileToFtpServerText}
					ElseIf IsSuccess(r) = True Then
						returnList.Add(filename)
					Else
						Return New ObjectResult(Of List(Of String))(r)
					End If
				Catch ex As Exception
					Dim message = ___BRDebug.ReportError($"Failed to upload file '{localFileLocation}' to FTP server '{location.FtpHost}': {ex.Message}", ex, True, False)
					Return New ObjectResult(Of List(Of String))(message, ex)
				Finally
					site.Dispose()
				End Try

			Next

			Return New ObjectResult(Of List(Of String))(returnList)
		End Function

		''' <summary>
		''' Follows the same stage-then-upload steps as the FTP path, but reads each filename as a
		''' relative URI and uses its original text unchanged.
		''' </summary>
		Protected Async Function WriteContentsToDropboxAsync(contents As String, location As LogFilesLocation, exportDate As Date) As Task(Of ObjectResult(Of List(Of String)))
			Dim returnList As New List(Of String)

			For Each filename In location.GetFilenames(exportDate)
				Dim uri = New Uri(filename, UriKind.Relative)


				'upload files to {MyMainDatabase\Logs\Main\Dropbox\


				Dim localFileLocation = $"{IO.Path.Combine(_MyriadDatabase.FileLocations.Logs, "Main", "Dropbox")}{uri.OriginalString.Replace("/", "\")}"
				Dim localFilesDirectory = IO.Path.GetDirectoryName(localFileLocation)
				If IO.Directory.Exists(localFilesDirectory) = False Then
					Try
						IO.Directory.CreateDirectory(localFilesDirectory)
					Catch ex As Exception
						Return New ObjectResult(Of List(Of String))(String.Format(My.Resources.DatabaseResources.FailedToCreateLocalUploadStagingDirectory0ColonText, localFilesDirectory, ex.Message), ex)
					End Try
				End If

				Try
					IO.File.WriteAllText(localFileLocation, contents)
				Catch ex As Exception
					Dim message = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.FailedToWriteContentsToLocalStagingFile0ColonText, localFileLocation, ex.Message), ex, True, False)
					Return New ObjectResult(Of List(Of String))(message, ex)
				End Try

				Try
					' The Using block disposes the helper on every path, including the early
					' Returns inside it.
					Using site = New LogFilesDropboxHelper(location)
						Dim r = Await site.UploadFileAsync(localFileLocation, uri.OriginalString, _ProgressItem)

						If r Is Nothing Then
							Return New ObjectResult(Of List(Of String)) With {.FailMessage = My.Resources.DatabaseResources.FailedToUploadFileToDropboxText}
						ElseIf IsSuccess(r) = True Then
							returnList.Add(filename)
						Else
							Return New ObjectResult(Of List(Of String))(r)
						End If
					End Using
				Catch ex As Exception
					Dim message = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.FailedToUploadFile0ToDropbox1ColonText, localFileLocation, location.AccountEmail, ex.Message), ex, True, False)
					Return New ObjectResult(Of List(Of String))(message, ex)
				End Try

			Next

			Return New ObjectResult(Of List(Of String))(returnList)
		End Function


		''' <summary>
		''' Returns the total number of filenames written across all groups, or the first group's
		''' failure wrapped as an IntegerResult.
		''' </summary>
		Public Overridable Async Function WriteLogItemsAsync(logItems As List(Of LogItem)) As Task(Of IntegerResult)
			Dim r = SplitLogItemsIntoTimeGroups(logItems, GetSplitBy(), ExportAsUtc)

			Dim done = 0


			For Each grp In r
				' Groups are written one after another, in the order the grouping query produced
				' them.
				Dim r1 = Await WriteGroupedItemsAsync(grp.logItems, grp.exportDate)

				' A Nothing result adds nothing to the count and does not stop the loop.
				If r1 IsNot Nothing Then
					If r1.FailOrExceptionMessage > "" Then Return New IntegerResult(r1)


					done += r1.Result.Count
				End If
			Next

			Await Task.CompletedTask

			Return New IntegerResult(done)
		End Function

	End Class

End Namespace
