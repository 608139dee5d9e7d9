Imports System.IO
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.StationExports.GenericText
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Station exports: each exporter's file contents, written to a file folder.
    ''' </summary>
    Public Class StationExportTests
        Implements IDisposable

        Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath, "exports-" & Guid.NewGuid.ToString("N"))
        Private Shared ReadOnly _Start As Date = New Date(2026, 3, 2, 10, 0, 0, DateTimeKind.Local)

        Public Sub New()
            Directory.CreateDirectory(_Folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(_Folder, True)
        End Sub

        Private Shared Function Item(type As MyriadItemTypes, mediaId As Integer, title As String, Optional secondsIn As Integer = 0, Optional status As LogItemStatusEnum = LogItemStatusEnum.Good) As LogItem
            Dim startUtc = _Start.AddSeconds(secondsIn).ToUniversalTime
            Return New LogItem With {.ItemType = type, .MediaId = mediaId, .ItemTitle = title, .ItemStatus = status, .ChainType = LogItemChainTypeEnum.Auto,
                .ActualLength = TimeSpan.FromSeconds(200), .ReferenceLength = TimeSpan.FromSeconds(200),
                .EstimatedStartDateTimeUtc = startUtc, .ReferenceDateTimeUtc = startUtc,
                .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(_Start.ToUniversalTime)}
        End Function

        ''' <summary>
        ''' Exports into the test's folder as one file (no date in the name) and returns its text.
        ''' </summary>
        Private Async Function ExportAsync(export As StationExportBase, ParamArray items() As LogItem) As Task(Of String)
            With export.Settings.LogFilesLocation
                .FirstFilePath = _Folder
                .FilenameFormat = ""
                .Prefix = "log"
                .MediaFieldIsExternalReference = False
            End With
            Dim result = Await export.WriteLogItemsAsync(items.ToList)
            Assert.Equal("", result.FailOrExceptionMessage & "")
            Assert.Equal(1, result.Result)
            Return File.ReadAllText(Directory.GetFiles(_Folder).Single)
        End Function

        <Fact>
        Public Async Function RcsZettaWritesFixedWidthLinesWithHeldBreakAsHitAndHold() As Task
            Dim song = Item(MyriadItemTypes.Song, 1234, "Song A")
            song.IsDroppable = False
            Dim text = Await ExportAsync(New Rcs.RcsZettaAsciiConStationExport(Nothing, New Rcs.RcsZettaAsciiConStationExportSettings, Nothing),
                                         song, Item(MyriadItemTypes.Link, 55, "Jingle", 200, LogItemStatusEnum.Bad),
                                         Item(MyriadItemTypes.Spot, 0, "Break", 210, LogItemStatusEnum.Bad),
                                         Item(MyriadItemTypes.Note, 0, "Note", 220))

            Assert.Equal({"10:00:00!SONG#1234     X 03:20 " & "Song A".PadRight(40),
                          "10:03:20 ULNK#55       X 03:20 " & "Jingle".PadRight(40),
                          "10:03:30 HIT                   " & "03:30 commercial break".PadRight(40),
                          "10:03:30 HOLD          X 03:20 " & "03:30 commercial break".PadRight(40)}, Lines(text))
        End Function

        <Fact>
        Public Async Function WideOrbitQuotesTextColumnsAndSkipsMissingMedia() As Task
            Dim text = Await ExportAsync(New WideOrbit.WideOrbitAfrStationExport(Nothing, New WideOrbit.WideOrbitAfrStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.Song, 1234, "Song, A"), Item(MyriadItemTypes.Song, 99, "Missing", 200, LogItemStatusEnum.Bad),
                                         Item(MyriadItemTypes.CommercialBreak, 0, "Break", 210, LogItemStatusEnum.Bad))

            Assert.Equal("10:00:00,,,1234,""Song, A"","""",03:20,,,,""""" & vbCrLf &
                         "10:03:30,.,,TM,""03:30 Commercial Break"","""",,,,,""""" & vbCrLf, text)
        End Function

        <Fact>
        Public Async Function WideOrbitSplitsSyncCodeAndCategoryFromTheExternalReference() As Task
            Dim song = Item(MyriadItemTypes.Song, 1, "A")
            song.MediaExternalReference = "@MUS-12-3"
            Dim link = Item(MyriadItemTypes.Link, 2, "B")
            link.MediaExternalReference = "LIN77"
            Dim export As New WideOrbit.WideOrbitAfrStationExport(Nothing, New WideOrbit.WideOrbitAfrStationExportSettings, Nothing)
            export.Settings.LogFilesLocation.FirstFilePath = _Folder
            Assert.Equal(1, (Await export.WriteLogItemsAsync({song, link}.ToList)).Result)

            Dim text = File.ReadAllText(Directory.GetFiles(_Folder).Single)
            Assert.Equal({"10:00:00,@,MUS,12-3,""A"","""",03:20,,,,""""", "10:00:00,,JIN,DA77,""B"","""",03:20,,,,"""""}, Lines(text))
        End Function

        <Fact>
        Public Async Function MAirListCountsMinutesFromTheHourAndWritesTimesAsDataLines() As Task
            Dim text = Await ExportAsync(New mAirList.mAirListPlaylistStationExport(Nothing, New mAirList.mAirListPlaylistStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.Song, 1234, "Song, A", 4505), Item(MyriadItemTypes.HardTime, 0, "x", 3600),
                                         Item(MyriadItemTypes.Comment, 0, "dropped"))

            Assert.Equal("10:75:05,N,I,1234,""Song, A"",""""," & vbCrLf & "11:00:00,H,D,,""Hard Time"",""""," & vbCrLf, text)
        End Function

        <Fact>
        Public Async Function PlayItLiveSkipsSongsAndWritesHeldBreakAsMergeStartAndEnd() As Task
            Dim text = Await ExportAsync(New PlayItLive.PlayItLiveStationExport(Nothing, New PlayItLive.PlayItLiveStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.Song, 1234, "Song A"), Item(MyriadItemTypes.AdBreak, 0, "Break", 200, LogItemStatusEnum.Bad))

            Assert.Equal({"-- PlayIt Playout Log Format 2.0 --", "-- Delimiter=TAB --",
                          "10:03:20" & vbTab & vbTab & "Merge Start: StartTime=3m20s; Duration=3m20s" & vbTab & "0" & vbTab,
                          "10:03:20" & vbTab & vbTab & "Merge End" & vbTab & vbTab}, Lines(text))
        End Function

        <Fact>
        Public Async Function PlayoutOneTrafficWritesOnlyTrackableItemsWithShortCartIds() As Task
            Dim text = Await ExportAsync(New PlayoutONE.PlayoutONETrafficStationExport(Nothing, New PlayoutONE.PlayoutONETrafficStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.ScheduledTrackableItem, 1234567890, "Ad, one"), Item(MyriadItemTypes.ScheduledTrackableItem, 12345678, "Ad two"),
                                         Item(MyriadItemTypes.Song, 5, "Song"))

            Assert.Equal({String.Join(vbTab, "10:00:00", "1234567890", "-1", "", "", "200", "Ad  one", "", "", ""),
                          String.Join(vbTab, "10:00:00", "12345678", "-1", "", "", "200", "Ad two", "", "", "")}, Lines(text))
        End Function

        <Fact>
        Public Async Function PlayoutOneTrafficKeepsATabInTheTitleInsideItsColumn() As Task
            Dim text = Await ExportAsync(New PlayoutONE.PlayoutONETrafficStationExport(Nothing, New PlayoutONE.PlayoutONETrafficStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.ScheduledTrackableItem, 12, "Ad" & vbTab & "one"))

            Assert.Equal({String.Join(vbTab, "10:00:00", "12", "-1", "", "", "200", "Ad one", "", "", "")}, Lines(text))
        End Function

        <Fact>
        Public Async Function EncoDadWritesGoodMediaItemsCommaSeparated() As Task
            Dim text = Await ExportAsync(New EncoDAD.EncoDADStationExport(Nothing, New EncoDAD.EncoDADStationExportSettings, Nothing),
                                         Item(MyriadItemTypes.Song, 1234, "Song, A"), Item(MyriadItemTypes.Command, 0, "Cmd"),
                                         Item(MyriadItemTypes.Link, 7, "Missing", 200, LogItemStatusEnum.Bad))

            Assert.Equal({"10:00:00,1234,""Song, A"",,200"}, Lines(text))
        End Function

        <Theory>
        <InlineData(GetType(GenericTextStationExportSettings), "10:00:00 1234             Song A                                                                             200   0 X    ")>
        <InlineData(GetType(GenericTextIxdeLinStationExportSettings), "10:00:00 1234      Song A                   0200                         00   ")>
        <InlineData(GetType(GenericTextMediaFieldOnlyStationExportSettings), "1234")>
        <InlineData(GetType(GenericTextPipeStationExportSettings), "10:00:00|1234|Song A||200|03:20|0|X")>
        Public Async Function GenericTextWritesTheChosenLayout(settingsType As Type, expected As String) As Task
            Dim settings = DirectCast(Activator.CreateInstance(settingsType), GenericTextStationExportSettings)
            Dim text = Await ExportAsync(New GenericTextStationExport(Nothing, settings, Nothing),
                                         Item(MyriadItemTypes.Song, 1234, "Song A"), Item(MyriadItemTypes.Link, 7, "Missing", 200, LogItemStatusEnum.Bad))

            Assert.Equal({expected}, Lines(text))
        End Function

        <Fact>
        Public Async Function DeliveryWritesOneNamedFilePerLocalDay() As Task
            Dim settings As New EncoDAD.EncoDADStationExportSettings
            settings.LogFilesLocation.FirstFilePath = _Folder
            settings.LogFilesLocation.FilenameFormat = "yyMMdd"
            settings.LogFilesLocation.MediaFieldIsExternalReference = False
            Dim nextDay = Item(MyriadItemTypes.Song, 2, "Tomorrow", 86400)
            nextDay.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(_Start.AddDays(1).ToUniversalTime)

            Dim result = Await New EncoDAD.EncoDADStationExport(Nothing, settings, Nothing).WriteLogItemsAsync({Item(MyriadItemTypes.Song, 1, "Today"), nextDay}.ToList)

            Assert.Equal(2, result.Result)
            Assert.Equal({"260302.log", "260303.log"}, Directory.GetFiles(_Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            Assert.Contains("Tomorrow", File.ReadAllText(Path.Combine(_Folder, "260303.log")))
        End Function

        <Fact>
        Public Async Function DeliveryFailsWithoutALocationOrAWritableFolder() As Task
            Dim settings As New EncoDAD.EncoDADStationExportSettings With {.LogFilesLocation = Nothing}
            Dim noLocation = Await New EncoDAD.EncoDADStationExport(Nothing, settings, Nothing).WriteLogItemsAsync({Item(MyriadItemTypes.Song, 1, "A")}.ToList)
            Assert.Equal(GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources.LogfileslocationNotSetInExportSettingsText, noLocation.FailOrExceptionMessage)

            settings.LogFilesLocation = New LogFilesLocation With {.FirstFilePath = Path.Combine(_Folder, "missing")}
            Dim missingFolder = Await New EncoDAD.EncoDADStationExport(Nothing, settings, Nothing).WriteLogItemsAsync({Item(MyriadItemTypes.Song, 1, "A")}.ToList)
            Assert.IsAssignableFrom(Of IOException)(missingFolder.Exception)
        End Function

        Private Shared Function Lines(text As String) As String()
            Return text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Function

    End Class

End Namespace
