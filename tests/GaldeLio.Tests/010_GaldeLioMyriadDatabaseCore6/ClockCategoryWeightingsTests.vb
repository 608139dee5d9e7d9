Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A clock's category weightings, made with the media's item type, as the clock editor, the
    ''' rules and the metrics take them.
    ''' </summary>
    Public Class ClockCategoryWeightingsTests

        <Fact>
        Public Sub LinkWeightingsAreTheClocksLinkCategoryWeightings()
            Dim settings As New ClockSettings
            settings.CategoryWeightings.Add(New AttributeWeighting(MediaItemTypes.Song, 1, TimeSpan.FromMinutes(3), 5))
            settings.CategoryWeightings.Add(New AttributeWeighting(MediaItemTypes.Link, 2, TimeSpan.FromSeconds(10), 3))

            Assert.Equal({2}, settings.LinkCategoryWeightings.Select(Function(w) w.ItemCategory))
            Assert.Equal({1}, settings.SongCategoryWeightings.Select(Function(w) w.ItemCategory))
        End Sub

    End Class

End Namespace
