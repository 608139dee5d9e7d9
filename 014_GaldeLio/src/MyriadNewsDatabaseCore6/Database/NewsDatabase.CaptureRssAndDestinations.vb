' Records the last captured audio item and its UTC time, writes last-retrieval state for
' Twitter/RSS feeds, and checks whether a destination has any story assignments. Each method opens
' its own SQL connection for DatabaseName. Database errors are logged and swallowed rather than
' rethrown. The destination check returns True after an error, and the other two methods simply
' return.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture

Namespace MyriadNewsDatabaseCore6.Database

	Partial Public Class NewsDatabase
		Implements INotifyPropertyChanged, INewsDatabase

#Region " Capture "

		Public Async Function SetLastCapturedAudioAsync(mediaId As Integer, dateUtc As Date) As Task
#If DEBUG Then
			BRDebug.EnterMethod()
#End If

			Try
				' Both writes share one ReadCommitted transaction scope. If anything throws,
				' Complete is skipped and disposing the scope rolls it back.
				Using ts As Transactions.TransactionScope = DatabaseMethods.CreateTransactionScope(Transactions.IsolationLevel.ReadCommitted)
					Using connection As SqlConnection = Await FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
						' The time setting is written only when the numeric write reports success.
						If NewsDbCoreShared.WriteNumericSettingToDatabase(connection, "Stories.LastCapturedAudio", mediaId, 0.0, True) Then
							' Date.ToString formats with the current culture, so the stored text
							' follows that culture.
							NewsDbCoreShared.WriteStringSettingToDatabase(connection, "Stories.LastCapturedAudioUtc", dateUtc.ToString, "", True)
						End If
					End Using

					ts.Complete()
				End Using
			Catch ex As Exception
				' Callers cannot tell whether the settings were saved, because the exception is
				' only logged here.
				BRDebug.AppendException(ex)
			End Try

#If DEBUG Then
			BRDebug.ExitMethod()
#End If
		End Function

#End Region

#Region " RSS/Twitter "

		Public Async Function WriteTwitterRssLastUpdatesAsync(items As List(Of TwitterRssInfo)) As Task
#If DEBUG Then
			BRDebug.EnterMethod()
#End If

			Try
				Using connection As SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
					Using command As New SqlCommand("", connection)
						For item As Integer = 0 To items.Count - 1
							With items(item)
								' Each item appends its own UPDATE with index-suffixed parameters
								' so all rows go in one batch. Item 0 uses @LastRetrievalDate0,
								' @LastValue0 and @Reference0, and item 1 uses the names ending in
								' 1.
								command.CommandText = command.CommandText & String.Format("UPDATE [TwitterRssFeeds] SET [LastRetrievalUtc] = @LastRetrievalDate{0}, [LastValue] = @LastValue{1} WHERE [Reference] = @Reference{2};{3}", item, item, item, Environment.NewLine)
								command.Parameters.AddWithValue(String.Format("@Reference{0}", item), .Reference)
								command.Parameters.AddWithValue(String.Format("@LastRetrievalDate{0}", item), .LastRetrievalDateUtc)
								command.Parameters.AddWithValue(String.Format("@LastValue{0}", item), .LastValue)
							End With
						Next

						' The whole batch runs as one command, passing 5 and 250 to the retry
						' helper.
						Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
					End Using
				End Using
			Catch ex As Exception
				' Only the message is logged, as a warning.
				BRDebug.Append2(DebugMode.Warning, $"Error updating Twitter/RSS feeds last checked: {ex.Message}")
			Finally
#If DEBUG Then
				BRDebug.ExitMethod()
#End If
			End Try
		End Function

#End Region

#Region " Destinations "

		Public Async Function DestinationContainsItemsAsync(category As Category) As Task(Of Boolean) Implements INewsDatabase.DestinationContainsItemsAsync
			' A missing category or a non-positive reference returns False without querying the
			' database.
			If category Is Nothing OrElse category.Reference <= 0 Then
				Return False
			End If
#If DEBUG Then
			BRDebug.EnterMethod()
#End If
			Dim returnValue As Boolean

			Try
				Using connection As SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
					Using command As New SqlCommand("SELECT TOP 1 [DestinationReference] FROM [StoryDestinations] WHERE [DestinationReference] = @CategoryID", connection)
						command.Parameters.AddWithValue("@CategoryID", category.Reference)
						' ExecuteScalar yields Nothing when no row matches, so a non-Nothing
						' result means at least one story uses this destination.
						Dim result = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
						returnValue = result IsNot Nothing
					End Using
				End Using
			Catch ex As Exception
				BRDebug.AppendException(ex)
				returnValue = True
			Finally
#If DEBUG Then
				BRDebug.ExitMethod()
#End If
			End Try

			' After a logged exception this is True, so the destination is treated as in use.
			Return returnValue
		End Function

#End Region

	End Class

End Namespace
