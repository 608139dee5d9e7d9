Imports System.IO
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Cue sheets read by CueFileReader in each of the dialects it knows.
    ''' </summary>
    Public Class CueFileReaderTests

        <Fact>
        Public Async Function CdCueFileGivesTracksWithStartsAndEndsFromTheirIndexes() As Task
            Dim fileName = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".cue")
            File.WriteAllLines(fileName, {"FILE ""mix.wav"" WAVE", "  TRACK 01 AUDIO", "    TITLE ""First""", "    PERFORMER ""Artist One""", "    INDEX 01 00:00:00",
                                          "  TRACK 02 AUDIO", "    TITLE ""Second""", "    INDEX 00 03:20:00", "    INDEX 01 03:25:30"})
            Try
                Dim result = Await CueFileReader.ReadItemsAsync(fileName)

                Assert.Equal({"First", "Second"}, result.Result.Select(Function(i) i.ItemTitle))
                Assert.Equal({"Artist One"}, result.Result(0).Artists)
                Assert.Equal({TimeSpan.Zero, TimeSpan.FromSeconds(205.4)}, result.Result.Select(Function(i) i.Start))
                Assert.Equal(TimeSpan.FromSeconds(200), result.Result(0).End)
            Finally
                File.Delete(fileName)
            End Try
        End Function

        <Fact>
        Public Async Function ReaperCueEndsEachTrackWhereTheNextStartsAndIgnoresLinesBeforeTheFirstTrack() As Task
            Dim result = Await CueFileReader.ReadFromStringAsync(String.Join(vbCrLf, "PERFORMER ""Show""", "TITLE ""Mix""",
                "TRACK 01 AUDIO", "TITLE ""A""", "INDEX 00 00:00:00", "INDEX 01 00:01:00", "TRACK 02 AUDIO", "TITLE ""B""", "INDEX 01 02:00:00"))

            Assert.Equal({"A", "B"}, result.Result.Select(Function(i) i.ItemTitle))
            Assert.Empty(result.Result(0).Artists)
            Assert.Equal(TimeSpan.FromSeconds(1), result.Result(0).Start)
            Assert.Equal(TimeSpan.FromSeconds(120), result.Result(0).End)
        End Function

        <Fact>
        Public Async Function ItemCueReadsTypesAndMillisecondTimesSortsByStartAndSkipsABadEnd() As Task
            Dim result = Await CueFileReader.ReadFromStringAsync(String.Join(vbLf, "ITEM 1 Song", "TITLE ""Later""", "START 00:01:00", "END bad",
                "ITEM 2 Link", "CUE 1000", "LENGTH 2500", "ARTISTS ""A"" | ""B"""))

            Assert.Equal({"", "Later"}, result.Result.Select(Function(i) If(i.ItemTitle, "")))
            Assert.Equal({CInt(MediaItemTypes.Link), CInt(MediaItemTypes.Song)}, result.Result.Select(Function(i) CInt(i.ItemType)))
            Assert.Equal({TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(60)}, result.Result.Select(Function(i) i.Start))
            Assert.Equal({TimeSpan.FromSeconds(3.5), TimeSpan.FromSeconds(60)}, result.Result.Select(Function(i) i.End))
            Assert.Equal({"A", "B"}, result.Result(0).Artists)
        End Function

    End Class

End Namespace
