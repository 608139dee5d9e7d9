Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Resetting a search's filters, as the library's "search similar" does before it sets its own.
    ''' </summary>
    Public Class SearchMediaParamsTests

        <Fact>
        Public Sub ResetFiltersTurnsTheFiltersOffAndKeepsTheTextAndOrdering()
            Dim params As New SearchMediaParams With {
                .BasicSearchText = "abba",
                .UseCategory = True,
                .UseSearchDurationRange = True,
                .UseStartDate = True,
                .UseCRISRC = True,
                .UseOrderByMostRested = True,
                .AlternativeAttributes = New List(Of List(Of ItemAttribute)) From {New List(Of ItemAttribute)}}

            params.ResetFiltersCommand.Execute()

            Assert.False(params.UseCategory)
            Assert.False(params.UseSearchDurationRange)
            Assert.False(params.UseStartDate)
            Assert.False(params.UseCRISRC)
            Assert.Null(params.AlternativeAttributes)
            Assert.True(params.UseOrderByMostRested)
            Assert.Equal("abba", params.BasicSearchText)
        End Sub

    End Class

End Namespace
