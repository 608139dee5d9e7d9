' Reads a bulletin's edit history and checks whether a news category, news priority or bulletin
' category is still used by any stored row. Each method opens its own connection and runs a single
' command through the retry helpers. Each method catches any exception and returns it inside the
' result object rather than throwing, so callers must check the result for failure.
Option Explicit On

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadMediaEngineCore6.LegacyMyriad4
Imports GaldeLio.Multimedia6
Imports HtmlAgilityPack

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
	Implements INewsDatabase, INewsSr6, INotifyPropertyChanged

#Region "Non-Database Methods"

#Region "Edit History"

	Public Async Function ReadBulletinEditHistoryAsync(reference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem))) Implements INewsDatabase.ReadBulletinEditHistoryAsync
		Dim results As New List(Of EditHistoryItem)
		Try
			Using cn = Await GetNewDbConnectionAsync()
				' The item type is fixed text in the SQL while the bulletin reference is passed as
				' a parameter, and rows come back oldest first by ActionDate.
				Using cmd As New SqlCommand(String.Format("SELECT [ActionDate],[LoginName],[ComputerName],[Notes] FROM [EditHistory] WHERE [ItemReference] = @BullRef AND [ItemType] = {0} ORDER BY [ActionDate]", 43), cn)
					cmd.Parameters.AddWithValue("@BullRef", reference)
					Using dr = Await ExecuteReaderRetryAsync(cmd, 5, 250)
						While Await dr.ReadAsync
							' Each column goes through SafeItem with Nothing as the fallback
							' value, so a missing value leaves that property at Nothing.
							Dim itm As New EditHistoryItem With {
								.TimestampUtc = SafeItem(dr, "ActionDate", Nothing),
								.LoginName = SafeItem(dr, "LoginName", Nothing),
								.LocationName = SafeItem(dr, "ComputerName", Nothing),
								.Notes = SafeItem(dr, "Notes", Nothing)
							}
							results.Add(itm)
						End While
					End Using
				End Using
			End Using
			' A bulletin with no history still succeeds, with an empty list.
			Return New ObjectResult(Of List(Of EditHistoryItem))(results)
		Catch ex As Exception
			' Entries already read are discarded, and only the exception is returned.
			Return New ObjectResult(Of List(Of EditHistoryItem))(ex)
		End Try
	End Function

#End Region

#End Region

#Region "Items In Use"

	Public Async Function IsNewsCategoryInUseAsync(category As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsNewsCategoryInUseAsync
		Try
			Using cn = Await GetNewDbConnectionAsync()
				' TOP 1 stops at the first matching story, so a non-Nothing scalar means at least
				' one story uses the category.
				Using cmd As New SqlCommand("SELECT TOP 1 ([Reference]) FROM [Stories] WHERE [Category] = @Cat", cn)
					cmd.Parameters.AddWithValue("@Cat", category)
					Dim result = Await ExecuteScalarRetryAsync(cmd, 5, 250)
					Return New BooleanResult(result IsNot Nothing)
				End Using
			End Using
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Public Async Function IsNewsPriorityInUseAsync(priority As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsNewsPriorityInUseAsync
		Try
			Using cn = Await GetNewDbConnectionAsync()
				' The parameter keeps the name @Cat but binds the priority value.
				Using cmd As New SqlCommand("SELECT TOP 1 ([Reference]) FROM [Stories] WHERE [Priority] = @Cat", cn)
					cmd.Parameters.AddWithValue("@Cat", priority)
					Dim result = Await ExecuteScalarRetryAsync(cmd, 5, 250)
					Return New BooleanResult(result IsNot Nothing)
				End Using
			End Using
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Public Async Function IsBulletinCategoryInUseAsync(category As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsBulletinCategoryInUseAsync
		Try
			Using cn = Await GetNewDbConnectionAsync()
				' Same test as for stories, but against the Bulletins table.
				Using cmd As New SqlCommand("SELECT TOP 1 ([Reference]) FROM [Bulletins] WHERE [Category] = @Cat", cn)
					cmd.Parameters.AddWithValue("@Cat", category)
					Dim result = Await ExecuteScalarRetryAsync(cmd, 5, 250)
					Return New BooleanResult(result IsNot Nothing)
				End Using
			End Using
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

#End Region

End Class
End Namespace
