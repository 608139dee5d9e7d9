Imports System.Globalization
Imports System.IO
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

Public Class MediaCsvTests

    ' Configured as the media import reads the CSV beside an audio file.
    <Fact>
    Public Sub SimpleMediaCsvMatchesHeaderSpellingsInAnyCase()
        Dim csvText = "Item Title,ARTIST,artist 2,Album,Year,ItemType,Ext Ref" & vbCrLf &
                      "Blue Monday,New Order,,Power Corruption,1983,Song,NO-1" & vbCrLf
        Dim config As New CsvConfiguration(CultureInfo.InvariantCulture) With {
            .MissingFieldFound = Nothing,
            .Delimiter = ",",
            .PrepareHeaderForMatch = Function(header) header.Header.ToLower()
        }
        Using csv As New CsvReader(New StringReader(csvText), config)
            Assert.True(csv.Read())
            csv.ReadHeader()
            Assert.True(csv.Read())
            Dim record = csv.GetRecord(Of SimpleMediaCSV)()

            Assert.Equal("Blue Monday", record.SongTitle)
            Assert.Equal("New Order", record.ArtistName)
            Assert.Equal("", record.Artist2)
            Assert.Equal("Power Corruption", record.AlbumTitle)
            Assert.Equal(1983, record.TrackReleaseYear)
            Assert.Equal("Song", record.ItemType)
            Assert.Equal("NO-1", record.ExtRef)
            Assert.Null(record.Composers)
        End Using
    End Sub

    <Fact>
    Public Sub SimpleMediaCsvReadsARowWhoseAlbumIdIsAnIsbn()
        Dim csvText = "Album ID,Title" & vbCrLf & "9780306406157,Night Drive" & vbCrLf
        Dim config As New CsvConfiguration(CultureInfo.InvariantCulture) With {
            .MissingFieldFound = Nothing,
            .PrepareHeaderForMatch = Function(header) header.Header.ToLower()
        }
        Using csv As New CsvReader(New StringReader(csvText), config)
            Assert.True(csv.Read())
            csv.ReadHeader()
            Assert.True(csv.Read())
            Dim record = csv.GetRecord(Of SimpleMediaCSV)()

            Assert.Equal(9780306406157L, record.AlbumID)
            Assert.Equal("Night Drive", record.SongTitle)
        End Using
    End Sub

    <Fact>
    Public Sub ILikeMusicCsvReadsTheSuppliersColumns()
        Dim csvText = "Album ID|Track No|Song Title|Artist Name|Composer(s)|Publisher(s)|Label|ISRC|PRS TuneCode|ISWC Number|Album Title|Duration|Product Artist|Track No|Work Title|Track Release Year|Product Release Year" & vbCrLf &
                      "501|3|Night Drive|The Band|A. Writer|Pub Co|Label Co|GBAAA0000001|123456AB|T-000000001-0|Roads|00:03:30|The Band|3|Night Drive|2019|2020" & vbCrLf
        Dim config As New CsvConfiguration(CultureInfo.InvariantCulture) With {.Delimiter = "|"}
        Using csv As New CsvReader(New StringReader(csvText), config)
            Dim records = csv.GetRecords(Of ILikeMusicCSV)().ToList()

            Assert.Single(records)
            With records(0)
                Assert.Equal(501, .AlbumID)
                Assert.Equal(3, .TrackNo)
                Assert.Equal("Night Drive", .SongTitle)
                Assert.Equal("A. Writer", .Composers)
                Assert.Equal("Pub Co", .Publishers)
                Assert.Equal("123456AB", .PRSTunecode)
                Assert.Equal(New TimeSpan(0, 3, 30), .Duration.TimeOfDay)
                Assert.Equal(2019, .TrackReleaseYear)
                Assert.Equal("2020", .ProductReleaseYear)
            End With
        End Using
    End Sub

End Class
