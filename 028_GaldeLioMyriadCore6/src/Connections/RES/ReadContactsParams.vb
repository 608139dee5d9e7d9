' Holds options for reading contacts: search text, a category reference, and user-only and
' deleted-entry filters.
Namespace Connections.RES
    Partial Interface IConnectionBase

        Class ReadContactsParams

            Public Property SearchText As String
            Public Property SelectedCategoryReference As Integer
            Public Property OnlyShowUsers As Boolean
            Public Property IncludeDeleted As Boolean

        End Class

    End Interface

End Namespace
