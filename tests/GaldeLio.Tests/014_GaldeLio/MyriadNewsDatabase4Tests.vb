Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.LegacyMyriad4
Imports Xunit

Public Class MyriadNewsDatabase4Tests

    <Fact>
    Public Async Function StorySearchOnADatabaseThatIsNotOpenReturnsAFailedResult() As Task
        ' No connection string: opening the connection fails before any query runs.
        Dim database As New MyriadNewsDatabase4(Nothing)
        Dim results = Await database.SearchStoriesAsync(New SearchStoriesParams With {.MaxResults = 10})
        Assert.Null(results.Result)
        Assert.NotEmpty(results.FailMessage)
    End Function

End Class
