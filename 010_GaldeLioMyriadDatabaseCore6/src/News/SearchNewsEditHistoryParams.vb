' Carries the filter values for an edit history log query as plain properties with no logic of
' their own.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News.Enums

Namespace News

    ''' <summary>
    ''' Parameters used to query the edit history log
    ''' </summary>
    Public Class SearchNewsEditHistoryParams

        ''' <summary>
        ''' Nullable, unlike EditHistoryItem.ItemType, so a query can leave the item type unset.
        ''' </summary>
        Public Property ItemType As NewsItemTypeEnum?

        Public Property StartDateUtc As Date?

        Public Property EndDateUtc As Date?

        Public Property LoginName As String

        Public Property LocationName As String

        Public Property Notes As String

        Public Property MaxResults As Integer

    End Class

End Namespace
