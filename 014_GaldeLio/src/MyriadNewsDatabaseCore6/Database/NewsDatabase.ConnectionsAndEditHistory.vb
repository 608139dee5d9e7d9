' Edit-history logging, bulletin deletion and last-filed-date settings for the news database, all
' built on connections from GetNewDbConnectionAsync. Each history row is written by the private
' AddToEditHistoryAsync overload on a connection the caller already holds, so DeleteBulletinAsync
' can log on the same connection inside its transaction scope. The public methods catch failures
' and return them in a BooleanResult instead of throwing.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports System.Data.SqlClient
Imports System.Text
Imports System.Transactions

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
	Implements System.ComponentModel.INotifyPropertyChanged, INewsDatabase

#Region "Public Methods"

	''' <summary>
	''' Each call opens a fresh connection that the caller must dispose. Open failures are tracked
	''' in metrics and rethrown to the caller.
	''' </summary>
	Public Async Function GetNewDbConnectionAsync() As Task(Of SqlConnection) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.GetNewDbConnectionAsync
		Try
			Dim conn As New SqlConnection(_DatabaseConnectionString)

			Await conn.OpenAsync()

			Return conn
		Catch exception As Exception
			MetricsWatcher.TrackException(exception, "gettingNewDbConnection", Nothing, Nothing)
			Throw
		End Try
	End Function

	''' <summary>
	''' Add New Edit History Row
	''' </summary>
	''' <remarks></remarks>
	Public Async Function AddToEditHistoryAsync(itemType As NewsItemTypeEnum, reference As Integer, historyDateUtc As Date, notes As String) As Task(Of BooleanResult) Implements INewsDatabase.AddToEditHistoryAsync
		' Opens its own connection for a single history row. Any failure, including opening the
		' connection, is returned as a false result.
		Try
			Using conn As SqlConnection = Await GetNewDbConnectionAsync()
				Return Await AddToEditHistoryAsync(conn, itemType, reference, historyDateUtc, notes)
			End Using
		Catch ex As Exception
			Return New BooleanResult(False, ex)
		End Try
	End Function

#End Region ' Public Methods

#Region "Private Methods"

	''' <summary>
	''' Destinations are stored as categories, so deletion passes the Destination category type to
	''' the shared category delete.
	''' </summary>
	Private Async Function DeleteDestinationsAsync(conn As SqlConnection, existingCatIDs As List(Of Integer)) As Task(Of BooleanResult)

		'DeleteDestinations
		Return Await DeleteCategoriesAsync(conn, CategoryTypeEnum.Destination, existingCatIDs)

	End Function

	Public Async Function DeleteBulletinAsync(reference As Integer) As Task(Of BooleanResult) Implements INewsDatabase.DeleteBulletinAsync
		Try
			' The connection is opened inside the scope so both deletes and the history insert
			' enlist in one transaction. If anything throws before Complete, disposing the scope
			' rolls every change back.
			Using scope As TransactionScope = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
				Using conn As SqlConnection = Await GetNewDbConnectionAsync()
					Dim sql As New StringBuilder("")
					' Item rows are deleted before their parent bulletin row, in a single batch
					' sharing the @Ref parameter.
					sql.AppendLine("DELETE FROM [BulletinItems] WHERE [BulletinReference] = @Ref;")
					sql.AppendLine("DELETE FROM [Bulletins] WHERE [Reference] = @Ref;")

					Using cmd As New SqlCommand(sql.ToString(), conn)
						cmd.Parameters.AddWithValue("@Ref", reference)

						Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
					End Using

					Await AddToEditHistoryAsync(conn, NewsItemTypeEnum.Bulletin, reference, Date.UtcNow, "Bulletin Deleted")
				End Using

				' Complete runs only after the deletes and the history insert finish without
				' throwing.
				scope.Complete()
			End Using

			Return New BooleanResult(True)
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Private Async Function AddToEditHistoryAsync(conn As SqlConnection, itemType As NewsItemTypeEnum, reference As Integer, historyDateUtc As Date, notes As String) As Task(Of BooleanResult)
		Try
			Using cmd As New SqlCommand("INSERT INTO [EditHistory] ([ItemType],[ItemReference],[ActionDateUtc],[LoginName],[ComputerName],[Notes]) VALUES (@ItemType,@ItemReference,@ActionDate,@LoginName,@ComputerName,@Notes)", conn)
				With cmd.Parameters
					.AddWithValue("@ItemType", itemType)
					.AddWithValue("@ItemReference", reference)
					.AddWithValue("@ActionDate", historyDateUtc)
					' A null CurrentUser gives a null LoginName, which is stored as DBNull.
					.AddWithValue("@LoginName", If(CType(CurrentUser, Contact)?.LoginName, CObj(DBNull.Value)))
					' The machine name is stored in upper case, so a name like "desk-01" is saved
					' as "DESK-01".
					.AddWithValue("@ComputerName", My.Computer.Name.ToUpper)
					.AddWithValue("@Notes", notes)
				End With

				Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
			End Using

			Return New BooleanResult(True)
		Catch ex As Exception
			Return New BooleanResult(False, ex)
		End Try
	End Function

	Public Async Function SetLastItemFiledAsync(ItemType As NewsItemTypeEnum, ItemDate As Date) As Task(Of BooleanResult) Implements INewsDatabase.SetLastItemFiledAsync
		' This method has no other awaits, so this line gives it one.
		Await Task.CompletedTask

		Dim categoryName As String = ""

		' Only stories and bulletins map to a setting name. Any other type returns a failure
		' before a connection is opened.
		Select Case ItemType
			Case NewsItemTypeEnum.Story
				categoryName = "Stories.LastItemFiled"
			Case NewsItemTypeEnum.Bulletin
				categoryName = "Bulletins.LastItemFiled"
			Case Else
				Return New BooleanResult(False, "Invalid Item Type")
		End Select

		Try
			Using conn As SqlConnection = FileLocations.SqlConnectionSettings.GetDatabaseConnection(DatabaseName, True)
				' The date is written as text using the current culture's default format.
				NewsDbCoreShared.WriteStringSettingToDatabase(conn, categoryName, ItemDate.ToString, "", True)

				Return New BooleanResult(True)
			End Using
		Catch ex As Exception
			Return New BooleanResult(False, ex)
		End Try

	End Function
#End Region	'Private Methods

End Class
End Namespace
