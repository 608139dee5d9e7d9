' Deletes a station's rows from the ScheduledRejectedItems table, either in repeated size-capped
' batches older than a retention cutoff or in one statement over an inclusive sequence range with
' an optional item type filter, and also makes sure a database master key exists outside Azure.
' LogItemSequence turns dates into sequence bases, so the SQL compares integers on
' LogSequenceBase. Each method opens its own connection and reports failures through ReportError.
' It returns a BooleanResult rather than throwing, with an inner catch for the command and an
' outer catch for the connection.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData

Partial Public Class MyriadDatabase
	Inherits MyriadDatabaseBase

	Friend Async Function PurgeRejectedItemsAsync(
	 stationId As Integer,
	 removeAfterDays As Integer,
	 progress As ProgressItem
	 ) As Task(Of BooleanResult)

		EnterMethod2(DebugMode.Database, "")

		' A zero or negative retention gets a False result before any connection is opened.
		If removeAfterDays <= 0 Then
			ExitMethod2(DebugMode.Database, "Tested items days<=0")
			Return New BooleanResult(False)
		End If

		Dim tDate = Date.Now.Date '// its MIDNIGHT in local time zone
		' With removeAfterDays = 7, rows whose LogSequenceBase is below the sequence base of the
		' date seven days before today are eligible.
		Dim lastSequenceBase = LogItemSequence _
		 .GetSequenceBaseFromUtcDateTime(tDate.Subtract(TimeSpan.FromDays(removeAfterDays)))

		Try 'opening Connection

			Using connection = Await GetNewDbConnectionAsync(False)

				'determine how many records to run
				Dim count As Integer = 0
				' The count is only used to scale progress, so it is skipped when there is no
				' progress item; if the query throws, the empty catch leaves count at 0.
				If progress IsNot Nothing Then

					Using utilitiesCommand = New SqlClient.SqlCommand _
					 ("SELECT COUNT (Reference) FROM [ScheduledRejectedItems] " _
					 & " WHERE StationId=@StationId AND LogSequenceBase<@UpToSequenceBase",
					 connection)
						utilitiesCommand.Parameters.AddWithValue("@StationId", stationId)
						utilitiesCommand.Parameters.AddWithValue("@UpToSequenceBase", lastSequenceBase)

						Try
							count = CInt(Await utilitiesCommand.ExecuteScalarAsync())
						Catch ex As Exception
						End Try

					End Using

				End If

				' Number of rows removed by each DELETE pass, smaller when the database is in
				' Azure.
				Dim limit = If(IsDatabaseInAzure,
				 5000,
				 15000)

				Dim utilitiesCommandString = $"DELETE TOP ({limit}) FROM [ScheduledRejectedItems] " _
				& " WHERE StationId=@StationId AND LogSequenceBase<@UpToSequenceBase  "

				Using utilitiesCommand = New SqlClient.SqlCommand(
				 utilitiesCommandString, connection)

					utilitiesCommand.Parameters.Add("@StationId", System.Data.SqlDbType.Int).Value = stationId
					utilitiesCommand.Parameters.Add("@UpToSequenceBase", System.Data.SqlDbType.Int).Value = lastSequenceBase

					Try

						Dim totalDeleted As Integer = 0
						Dim itemsDeleted As Integer = 0
						' The capped DELETE is repeated until a pass removes nothing, so a large
						' backlog is cleared in several statements instead of one.
						Do

							itemsDeleted = Await utilitiesCommand.ExecuteNonQueryRetryAsync(5, 10)

							Append($"Deleted {itemsDeleted} tested items", DebugMode.Database, DebugIndent.None)
							totalDeleted += itemsDeleted

							If progress IsNot Nothing Then
								' Dividing by count + 1 avoids division by zero when count is 0
								' and keeps the value below 100. With count 20000 and a limit of
								' 15000, the first pass gives about 75 and the second pass,
								' deleting 5000, gives about 99.99.
								progress.Progress = 100 * (totalDeleted / (count + 1))
							End If

						Loop While itemsDeleted > 0

						' Success is set when nothing was counted or something was deleted; a
						' counted backlog with no deletions leaves Success unchanged.
						If progress IsNot Nothing AndAlso
						 (count = 0 Or totalDeleted > 0) Then
							progress.Success = ProgressItem.SuccessEnum.Success
						End If

						ExitMethod2(DebugMode.DatabaseDetail, "")
						Return New BooleanResult(True)

					Catch ex As SqlClient.SqlException
						' Only SQL errors from the delete loop are handled here; other exceptions
						' reach the outer catch and are reported as connection failures.
						Dim result As New BooleanResult(False, ex) With {
						 .FailMessage = ReportError(
						 "removing old tested items, details from the database",
						 ex,
						 True, False)
						}
						ExitMethod2(DebugMode.DatabaseDetail, "failed")
						Return result
					End Try
				End Using
			End Using
		Catch ex As Exception
			Dim result As New BooleanResult(False, ex) With {
			 .FailMessage = ReportError(
			 "opening a connection to the database to remove old tested items from the database",
			 ex,
			 True, False)
			}
			ExitMethod2(DebugMode.DatabaseDetail, "Failed")
			Return result
		End Try

	End Function

	Public Async Function RemoveRejectedItemsAsync(
	  stationId As Integer,
	 startDateUtc As DateTime,
	 endDateUtc As DateTime,
	 itemType As MyriadItemTypes?
	 ) As Task(Of BooleanResult)

		EnterMethod2(DebugMode.Database, "")

		' Both bounds are used inclusively, so rows at exactly the start or end sequence base are
		' also deleted.
		Dim startSequence = LogItemSequence.GetSequenceBaseFromUtcDateTime(startDateUtc)
		Dim endSequence = LogItemSequence.GetSequenceBaseFromUtcDateTime(endDateUtc)

		Try 'opening Connection

			Using connection = Await GetNewDbConnectionAsync(False)

				Dim stringCommand As String =
				 "DELETE FROM [ScheduledRejectedItems] " _
				 & " WHERE StationId=@StationId AND LogSequenceBase>=@startSequence AND LogSequenceBase<=@endSequence  "

				' The clause and its parameter are added under the same HasValue test, so the SQL
				' text and the parameter list stay matched.
				If itemType.HasValue Then
					stringCommand &= " AND ItemType=@ItemType"
				End If

				Using utilitiesCommand As New SqlClient.SqlCommand(
					stringCommand, connection)

					utilitiesCommand.Parameters.Add("@StationId", System.Data.SqlDbType.Int).Value = stationId
					utilitiesCommand.Parameters.Add("@startSequence", System.Data.SqlDbType.Int).Value = startSequence
					utilitiesCommand.Parameters.Add("@endSequence", System.Data.SqlDbType.Int).Value = endSequence

					If itemType.HasValue Then
						utilitiesCommand.Parameters.Add("@ItemType", SqlDbType.Int).Value = itemType.Value
					End If

					Try

						' Unlike the purge, this runs one uncapped DELETE and reports success
						' whatever the row count, including zero.
						Dim affectedRows = Await utilitiesCommand.ExecuteNonQueryRetryAsync(5, 10)

						Append($"Deleted {affectedRows} rejected items", DebugMode.Database, DebugIndent.None)

						ExitMethod2(DebugMode.DatabaseDetail, $"ItemsRemoved: {affectedRows}")
						Return BooleanResult.TrueResult()
					Catch ex As SqlClient.SqlException
						Dim failMessage As String = ReportError(
						  "removing rejected item details from the database",
						  ex,
						  True, False)

						ExitMethod2(DebugMode.DatabaseDetail, "failed")

						Return New BooleanResult(failMessage, ex)

					End Try
				End Using
			End Using
		Catch ex As Exception
			Dim failMessage As String = ReportError(
			 "opening a connection to the database to remove rejected items from the database",
			  ex,
			  True, False)

			ExitMethod2(DebugMode.DatabaseDetail, "Failed")
			Return New BooleanResult(failMessage, ex)

		End Try

	End Function

	'see https://docs.microsoft.com/en-us/sql/relational-databases/security/encryption/create-a-master-key?view=sql-server-ver15
	Public Async Function CheckAndSetMasterKeyAsync() As Task(Of BooleanResult)

		EnterMethod2(DebugMode.Database, "")

		' In Azure the method returns success without querying or creating a key.
		If IsDatabaseInAzure Then
			ExitMethod2(DebugMode.Database, "Not needed in Azure")
			Return BooleanResult.TrueResult()
		End If

		Try

			Dim checkMasterCommand As String

			checkMasterCommand = "SELECT count(*) FROM sys.symmetric_keys " _
			 & "where name like '%DatabaseMasterKey%'"

			Using connection = Await GetNewDbConnectionAsync(False)

				Using utilitiesCommand As SqlClient.SqlCommand =
				  New SqlClient.SqlCommand(checkMasterCommand, connection)

					Try

						' Any row in sys.symmetric_keys whose name contains DatabaseMasterKey
						' counts as an existing key, so the CREATE runs only when the count is 0.
						If CInt(Await utilitiesCommand.ExecuteScalarAsync()) = 0 Then
							Dim createMasterCommand As String

							'See https://aka.ms/sqlmaskdociq
							createMasterCommand = "CREATE MASTER KEY ENCRYPTION BY PASSWORD='<MASTER_KEY_PASSWORD>'"
							Using masterKeyCommand = New SqlClient.SqlCommand(
								createMasterCommand, connection)
								' The CREATE runs on the same open connection that ran the check.
								Await masterKeyCommand.ExecuteNonQueryAsync()
							End Using

							Append("Created Master Key", DebugMode.Database, DebugIndent.None)
							Return BooleanResult.TrueResult()
						Else
							Append("Master Key already exists", DebugMode.Database, DebugIndent.None)
							Return BooleanResult.TrueResult()
						End If

					Catch ex As Exception
						' Failures in either the check or the create are reported with the same
						' message.
						Return New BooleanResult(ex) With {
						.FailMessage = ReportError("checking for the Master Key", ex, True, False)
						}
					End Try
				End Using
			End Using
		Catch ex As Exception
			Return New BooleanResult(ex) With {
			.FailMessage = ReportError("checking for the Master Key", ex, True)
			}
		Finally
			' The exit trace is written on every return from inside the Try, including both
			' success paths and both failure paths.
			ExitMethod2(DebugMode.Database, "")
		End Try

	End Function
End Class
