' Holds the settings for a story search as plain properties; only SearchQuery and SortOrder start
' with values other than their type defaults.
Namespace News.Stories
    Public Class SearchStoriesParams

        ''' <summary>
        ''' Both dates are nullable and start as Nothing, so either bound can be left unset.
        ''' </summary>
        Public Property StartDateUtc As Date?

        Public Property EndDateUtc As Date?

        Public Property SearchQuery As String = ""

        Public Property SearchFlags As SearchFlagsEnum

        Public Property ResultsStartOffset As Integer

        Public Property MaxResults As Integer

        Public Property Category As Integer

        Public Property Priority As Integer

        Public Property SortOrder As SortOrderEnum = SortOrderEnum.CreatedAscending


    End Class

End Namespace
