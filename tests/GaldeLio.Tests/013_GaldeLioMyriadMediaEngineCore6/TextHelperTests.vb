Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

Public Class TextHelperTests

    <Fact>
    Public Sub RemoveTextInChevronsDropsTagsAndFoldsSpaces()
        Assert.Equal("Hi there", RemoveTextInChevrons("<b> Hi </b>  there"))
        Assert.Equal("Now playing: Song", RemoveTextInChevrons("Now playing: <i>Song</i>"))
        Assert.Equal("   ", RemoveTextInChevrons("   "))
        Assert.Null(RemoveTextInChevrons(Nothing))
    End Sub

End Class
