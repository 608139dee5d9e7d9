#Region " Imports "
#End Region ' Imports

Public Class DirectoryException
	Inherits Exception

#Region " Constructors "

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

	''' <summary>
	''' Passing innerEx to the base constructor exposes it as InnerException, which keeps the
	''' original failure attached.
	''' </summary>
	Public Sub New(ByVal message As String, ByVal innerEx As Exception)
		MyBase.New(message, innerEx)
	End Sub

#End Region ' Constructors

End Class
