Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A clock line's category, as the clock editor's category column reads and writes it: the
    ''' scheduled Category attribute, and Information(2), where the scheduler reads it.
    ''' </summary>
    Public Class ClockLineCategoryTests

        <Fact>
        Public Sub CategoryChosenForASongLineIsScheduledAndReadBack()
            Dim line As New LogItemViewModel(New LogItem With {.ItemType = MyriadItemTypes.Song}, Nothing) With {.AttributesStationId = 3}

            line.CategoryNumber = 5

            Assert.Equal(5, line.CategoryNumber)
            Assert.Equal(5, line.LogItem.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category))
            Assert.Equal(5.0F, line.LogItem.Information(2))
        End Sub

        <Fact>
        Public Sub LineAddedFromAStationCategoryShowsItsCategory()
            ' Adding a line from a station attribute sets only Information(2).
            Dim item As New LogItem With {.ItemType = MyriadItemTypes.Link}
            item.Information(2) = 4

            Assert.Equal(4, New LogItemViewModel(item, Nothing).CategoryNumber)
        End Sub

        <Fact>
        Public Sub SongTypeUnderItsOtherNameIsTheSong()
            ' The first commit's code names the song type Media; its scheduled category reaches
            ' Information(2), and its name stays Song.
            Dim item As New LogItem With {.ItemType = MyriadItemTypes.Media}
            item.SetFirstScheduledAttribute(3, AttributeTypeInfo.AttributesTypeEnum.Category, 6)

            Assert.Equal(MyriadItemTypes.Song, item.ItemType)
            Assert.Equal(6.0F, item.Information(2))
            Assert.Equal("Song", ComponentModel.TypeDescriptor.GetConverter(GetType(MyriadItemTypes)).ConvertToString(MyriadItemTypes.Media))
        End Sub

    End Class

End Namespace
