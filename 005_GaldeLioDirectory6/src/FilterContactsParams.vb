#Region " Imports "
#End Region ' Imports

''' <summary>
''' Unset criteria stay Nothing, and both Boolean flags default to False.
''' </summary>
Public Class FilterContactsParams

	Public Property SelectedCategory As Category

	Public Property SearchText As String

	Public Property OnlyShowUsers As Boolean

	Public Property IncludeDeleted As Boolean

End Class
