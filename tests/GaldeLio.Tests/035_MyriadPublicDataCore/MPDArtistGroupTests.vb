Imports GaldeLio.MyriadPublicData.Core.Artists
Imports Xunit

Public Class MPDArtistGroupTests

    <Fact>
    Public Sub GetArtistsString_JoinsSortedNamesForDisplay()
        Dim group As New MPDArtistGroup With {.ArtistNames = New List(Of String) From {"Queen", "Abba"}}
        Assert.Equal("Abba, Queen", group.GetArtistsString())

        group.ArtistNames = Nothing
        Assert.Equal("", group.GetArtistsString())
    End Sub

End Class
