Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES

Namespace Connections.SignalR

	''' <summary>
	''' Part of ResClient that deals with the <see cref="IDirectorySr">IDirectoryService</see> to manage Contacts and Categories etc.
	''' </summary>
	Partial Public Class ResClient
		Inherits RemoteClientConnectionBase


#Region "Contacts"

		''' <summary>
		''' Asynchronously delete a contact from the database using the provided Contact reference.
		''' </summary>
		''' <param name="contactReference">The reference of the contact to delete.</param>
		''' <returns>The success as a boolean result.</returns>
		Public Async Function DeleteContactAsync(contactReference As Integer) As Task(Of BooleanResult)

			' With no hub proxy, the caller gets a failed result carrying the not-connected text
			' instead of an exception.
			If Me._HubProxy Is Nothing Then
				Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			ElseIf contactReference <= 0 Then
				Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidContactReferenceSpecifiedText}
			End If
			Try
				' The hub method name is matched on the server by string at run time, so renaming
				' either side compiles but fails only when called.
				Return Await Me._HubProxy.Invoke(Of BooleanResult)("DeleteContact", contactReference)
			Catch ex As Exception
				' The description ReportError returns becomes the fail message shown to the
				' caller.
				Dim errorDescription As String = ReportError("deleting the Contact over the remote connection", ex, True, False)
				Return New BooleanResult(errorDescription, ex)
			End Try
		End Function

#End Region

#Region "Contact Categories"

		''' <summary>
		''' Reads the Contact categories asynchronously from the database.
		''' </summary>
		''' <returns>The result containing the list of Contact categories.</returns>
		Public Async Function ReadContactCategoriesAsync() As Task(Of ObjectResult(Of List(Of Directory6.Category)))

			If Me._HubProxy Is Nothing Then
				Return New ObjectResult(Of List(Of Directory6.Category))() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			End If
			Try
				Return Await Me._HubProxy.Invoke(Of ObjectResult(Of List(Of Directory6.Category)))("ReadContactCategories")
			Catch ex As Exception
				Dim errorDescription As String = ReportError("reading the Contact categories from the remote connection", ex, True, False)
				Return New ObjectResult(Of List(Of Directory6.Category))(errorDescription, ex)
			End Try
		End Function

		''' <summary>
		''' Reads the last modified date of the Contact Categories asynchronously from the database.
		''' </summary>
		''' <returns>The date time result.</returns>
		Public Async Function ReadContactCategoriesLastModifiedDateAsync() As Task(Of DateTimeResult)

			If Me._HubProxy Is Nothing Then
				Return New DateTimeResult() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			End If
			Try
				Return Await Me._HubProxy.Invoke(Of DateTimeResult)("ReadContactCategoriesLastModifiedDate")
			Catch ex As Exception
				Dim errorDescription As String = ReportError("reading the Contact categories last modified date from the remote connection", ex, True, False)
				Return New DateTimeResult(ex) With {.FailMessage = errorDescription}
			End Try
		End Function

		''' <summary>
		''' Writes the specified Contact Categories to the database.
		''' </summary>
		''' <param name="categories">The list of categories to write.</param>
		''' <param name="params">Parameters which determine how the write takes place.</param>
		''' <returns>The write result.</returns>
		Public Async Function WriteContactCategoriesAsync(categories As List(Of Directory6.Category), params As IDirectorySr.WritePropertiesParams) As Task(Of BooleanResult)

			If Me._HubProxy Is Nothing Then
				Return New BooleanResult() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			End If
			Try
				' The categories and params are passed to the server unchanged; how the write is
				' applied is decided there.
				Return Await Me._HubProxy.Invoke(Of BooleanResult)("WriteContactCategories", categories, params)
			Catch ex As Exception
				Dim errorDescription As String = ReportError("writing the Contact categories to the remote connection", ex, True, False)
				' The result is marked unsuccessful and also keeps the exception for callers that
				' need the detail.
				Return New BooleanResult(False, ex) With {.FailMessage = errorDescription}
			End Try
		End Function

#End Region

#Region "Contact Security Groups"

		''' <summary>
		''' Reads the Contact Security Groups asynchronously.
		''' </summary>
		''' <returns>The result containing the list of Contact Security Groups.</returns>
		Public Async Function ReadSecurityGroupsAsync() As Task(Of ObjectResult(Of List(Of Directory6.SecurityGroup)))

			If Me._HubProxy Is Nothing Then
				Return New ObjectResult(Of List(Of Directory6.SecurityGroup))() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			End If
			Try
				' This hub method name does not follow the "ReadSecurityGroups…" pattern used for
				' the date call below; each string must match the server's name exactly.
				Return Await Me._HubProxy.Invoke(Of ObjectResult(Of List(Of Directory6.SecurityGroup)))("ReadContactSecurityGroups")
			Catch ex As Exception
				Dim errorDescription As String = ReportError("reading the Contact Security Groups over the remote connection", ex, True, False)
				Return New ObjectResult(Of List(Of Directory6.SecurityGroup))(errorDescription, ex)
			End Try
		End Function

		''' <summary>
		''' Reads the Contact Security Groups last modified date asynchronously.
		''' </summary>
		''' <returns>The date time result.</returns>
		Public Async Function ReadSecurityGroupsLastModifiedDateAsync() As Task(Of DateTimeResult)

			If Me._HubProxy Is Nothing Then
				Return New DateTimeResult() With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
			End If
			Try
				Return Await Me._HubProxy.Invoke(Of DateTimeResult)("ReadSecurityGroupsLastModifiedDate")
			Catch ex As Exception
				Dim errorDescription As String = ReportError("reading the Contact Security Groups last modified date from the remote connection", ex, True, False)
				Return New DateTimeResult(ex) With {.FailMessage = errorDescription}
			End Try
		End Function

#End Region

	End Class

End Namespace
