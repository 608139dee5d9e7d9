Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports Microsoft.IdentityModel.Tokens
Imports Newtonsoft.Json

Partial Public Class DirectoryDatabase
	Implements INotifyPropertyChanged


	' *************************************************************************************************
	'
	' Description:
	'	Read contact count
	'
	' Parameters:
	'	silentMode = True if no login prompt has been required
	'	
	' Returns: Number of contacts
	' 
	' *************************************************************************************************
	Public Async Function ReadContactCountAsync(silentMode As Boolean) As Task(Of Integer)

		Dim recordCount As Integer = 0

		BRDebug.EnterMethod("ReadContactCountAsync")

		Try

			Using cn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

				Using cmd As New SqlCommand("SELECT COUNT(Reference) FROM [Contacts]", cn)

					recordCount = CInt(Await cmd.ExecuteScalarAsync())

				End Using

			End Using

		Catch ex As Exception
			' Errors are only logged, so a failed read returns 0, which looks the same as an empty
			' table.
			BRDebug.Append($"Failed to read contact count : {ex.Message}")
		Finally
			BRDebug.ExitMethod("ReadContactCountAsync")
		End Try

		Return recordCount

	End Function

	' *************************************************************************************************
	'
	' Description:
	'	Read contact categories
	'
	' Parameters:
	'	silentMode = True if no login prompt has been required
	'	
	' Returns: The child categories of the root category
	' 
	' *************************************************************************************************
	Public Async Function ReadContactCategoriesAsync(silentMode As Boolean) As Task(Of List(Of Category))

		BRDebug.EnterMethod("ReadContactCategoriesAsync")

		' Synthetic root with reference 0; it is never returned, only its children.
		Dim root As New Category With {
			.Reference = 0,
			.ParentReference = 0,
			.Description = ROOT_CATEGORY_DESC,
			.IsExpanded = True
		}

		Try

			Using cn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

				Using table As New DataTable

					' Rows arrive grouped by parent and ordered by description within each parent.
					Using cmd As New SqlCommand("Select * FROM [ContactCategories] ORDER BY [ParentReference],[Description]", cn)

						table.Load(Await cmd.ExecuteReaderAsync)

					End Using

					DirectoryMethods.FillDirectoryCategoriesFromDataTable(table, root, 0)

				End Using

			End Using

		Catch ex As Exception
			BRDebug.Append($"Failed To contact categories : {ex.Message}")
			' Unlike the counts, a failed category read reaches the caller.
			Throw
		Finally
			BRDebug.ExitMethod("ReadContactCategoriesAsync")
		End Try

		Return root.Categories.ToList

	End Function

	' *************************************************************************************************
	'
	' Description:
	'	Read the user count
	'
	' Parameters:
	'	silentMode = True if no login prompt has been required
	'	
	' Returns: Number of contacts that are user accounts
	'	
	' Notes
	'	Don't count blocked contacts 
	'	Don't count software accounts
	' 
	' *************************************************************************************************
	Public Async Function ReadUserCountAsync(silentMode As Boolean) As Task(Of Integer)

		Dim recordCount As Integer

		BRDebug.EnterMethod("ReadUserCountAsync")

		Try

			Using cn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

				' LEN ignores trailing spaces, so NULL, empty and all-space login names are not
				' counted. A contact is also skipped when the blocked bit is set, whatever its
				' other LoginFlags bits.
				Using cmd As New SqlCommand($"SELECT COUNT([Reference]) FROM [Contacts] WHERE LEN([LoginName]) > 0 AND [SoftwareAccount] = 0 AND ([LoginFlags] & {CType(Contact.LoginFlagsEnum.Disabled, Integer)} = 0)", cn)

					recordCount = CInt(Await cmd.ExecuteScalarAsync)

				End Using

			End Using

		Catch ex As Exception
			' As with the contact count, a failure returns 0 rather than throwing.
			BRDebug.Append($"Failed to read user count : {ex.Message}")
		Finally
			BRDebug.ExitMethod("ReadUserCountAsync")
		End Try

		Return recordCount

	End Function

	' *************************************************************************************************
	'
	' Description:
	'	Write a contact
	'
	' Parameters
	'	theContact = contact to write
	'	silentMode = True if no login prompt has been required
	'
	' Returns true if success, false otherwise
	' 
	' *************************************************************************************************
	Public Async Function WriteContactAsync(theContact As Contact, silentMode As Boolean) As Task(Of Boolean)

		Dim result = Await WriteContactAsync(theContact, New WriteParams With {.SilentMode = silentMode})

		' A stored exception takes precedence over a fail message.
		If result.Exception IsNot Nothing Then Throw result.Exception

		' A Nothing or empty message is not greater than "", so only a non-empty message throws.
		If result.FailMessage > "" Then
			Throw New DirectoryException(result.FailMessage)
		End If

		' False is returned only when neither an exception nor a fail message was set.
		Return result.IsSuccess()

	End Function

End Class
