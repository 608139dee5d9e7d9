' Runs housekeeping for one category and then, recursively, for each of its subcategories. It
' first deletes stories whose kill date has passed or that are older than the category's
' KillHours. It then moves stories whose end date has passed or that are older than ArchiveHours
' to category 900. Each stage opens its own connection and raises a HouseKeepingCategory progress
' event after every tenth story.
Imports System.ComponentModel
Imports System.Data.SqlClient

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
	Implements INotifyPropertyChanged
	Implements INewsDatabase

	Private Async Function DoHouseKeepingCategoryAsync(category As Category, silentMode As Boolean) As Task
		If category IsNot Nothing Then
			' A KillHours of zero or less skips the purge entirely; ArchiveHours works the same
			' way for archiving below.
			If category.KillHours > 0 Then
				' Kill Expired Stories
				Dim sqlCmdText As String = "SELECT Reference from [Stories] "
				sqlCmdText &= " WHERE [Category]=@Category"
				sqlCmdText &= " AND ("
				sqlCmdText &= " ((KillDateUtc IS NOT NULL) AND (KillDateUtc < @UtcNow)) OR (CreateDateUtc < @CategoryKillDateUtc)"
				sqlCmdText &= " )"

				Try
					Using sqlConn As SqlConnection = Await GetNewDbConnectionAsync()
						Using sqlCmd As SqlCommand = New SqlCommand(sqlCmdText, sqlConn)
							sqlCmd.Parameters.AddWithValue("@Category", category.Reference)
							' The cutoff is now minus KillHours. With KillHours 48, any story
							' created more than 48 hours ago qualifies even when it has no
							' KillDateUtc.
							sqlCmd.Parameters.AddWithValue("@CategoryKillDateUtc", Date.SpecifyKind(DateAdd(DateInterval.Hour, category.KillHours * -1, Date.UtcNow), DateTimeKind.Utc))
							sqlCmd.Parameters.AddWithValue("@UtcNow", Date.UtcNow)

							Using sqlDtr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(sqlCmd, 5, 250)
								Dim itemCount As Integer = 0

								While Await sqlDtr.ReadAsync
									Await DeleteStoryAsync(DatabaseMethods.SafeItem(Of Integer)(sqlDtr, "Reference", 0))

									itemCount += 1

									' Progress is reported only on multiples of ten, so 25
									' deletions raise events at 10 and 20 and nothing for the last
									' five.
									If itemCount Mod 10 = 0 Then
										' Any exception during the purge is caught and dropped, so
										' archiving and the subcategory pass still run.
										RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(Enums.NewsItemTypeEnum.Category, category.Reference, $"Purged {itemCount} expired Stories", Nothing))
									End If
								End While
							End Using
						End Using
					End Using
				Catch ex As Exception

				End Try
			End If

			If category.ArchiveHours > 0 Then
				' Archive Old Stories
				Dim itemCount As Integer = 0

				RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(Enums.NewsItemTypeEnum.Category, category.Reference, $"Archiving Stories in {category.Description}", Nothing))

				Dim sqlCmdText As String = "SELECT Reference FROM [Stories] "
				sqlCmdText &= " WHERE [Category]=@Category"
				sqlCmdText &= " AND ("
				sqlCmdText &= " ((EndDateUtc IS NOT NULL) AND (EndDateUtc < @UtcNow)) OR (CreateDateUtc < @CategoryArchiveDateUtc)"
				sqlCmdText &= " )"

				' Archiving has no Try block, so a failure here reaches the caller and the
				' subcategories are not processed.
				Using sqlConn As SqlConnection = Await GetNewDbConnectionAsync()
					Using sqlCmd As SqlCommand = New SqlCommand(sqlCmdText, sqlConn)
						sqlCmd.Parameters.AddWithValue("@Category", category.Reference)
						sqlCmd.Parameters.AddWithValue("@CategoryArchiveDateUtc", Date.SpecifyKind(DateAdd(DateInterval.Hour, category.ArchiveHours * -1, Date.UtcNow), DateTimeKind.Utc))
						sqlCmd.Parameters.AddWithValue("@UtcNow", Date.UtcNow)

						Using sqlDtr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(sqlCmd, 5, 250)
							Do While Await sqlDtr.ReadAsync
								' SafeItem falls back to 0 when Reference cannot be read.
								Await Me.MoveItemToCategoryAsync(Enums.NewsItemTypeEnum.Category, DatabaseMethods.SafeItem(Of Integer)(sqlDtr, "Reference", 0), 900, silentMode)

								itemCount += 1

								If itemCount Mod 10 = 0 Then
									RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(Enums.NewsItemTypeEnum.Category, category.Reference, $"Archived {itemCount} Stories", Nothing))
								End If
							Loop
						End Using
					End Using
				End Using
			End If

			' Subcategories are handled depth-first, after the parent's own stories are purged and
			' archived.
			For Each subCategory As Category In category.Categories
				Await Me.DoHouseKeepingCategoryAsync(subCategory, silentMode)
			Next
		End If
	End Function

End Class
End Namespace
