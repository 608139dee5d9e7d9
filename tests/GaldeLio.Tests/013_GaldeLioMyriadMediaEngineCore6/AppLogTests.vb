Imports System.IO
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

<Collection("Common6 debug log")>
Public Class AppLogTests
    Implements IDisposable

    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "GaldeLioAppLogTests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        InitDebugForTests()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dim logFile = Directory.GetParent(_Folder).FullName
            For Each f In Directory.GetFiles(logFile, Path.GetFileName(_Folder) & "*")
                File.Delete(f)
            Next
            Directory.Delete(_Folder, True)
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub EntriesWrittenAreReadBackInOrder()
        Dim log As New AppLog(True)
        Assert.True(log.SetupLogging(_Folder, "Studio", AppLog.FileFlags.UseFilePerDay, True))
        Dim added As New List(Of AppLogItemStruct)
        AddHandler log.ItemAdded, Sub(sender, item) added.Add(item)

        log.Add(AppLogItemStruct.SourceTypeEnum.MediaPlayer, "Player 1", "Cued item 42")
        log.Add(AppLogItemStruct.SourceTypeEnum.MediaEngine, "Engine started")
        log.AddRange(New List(Of AppLogItemStruct) From {New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.Ocp, "", "Sent now playing")})

        Assert.Equal(2, added.Count)
        Assert.Equal(3, log.RecentItems.Count)

        Dim items = AppLog.ReadLogItems(log.GetLogFileName(), True)
        ' The first line is the "log file created" entry that setup writes.
        Assert.Equal(4, items.Count)
        Assert.Equal(AppLogItemStruct.SourceTypeEnum.Internal, items(0).SourceType)
        Assert.Equal(AppLogItemStruct.SourceTypeEnum.MediaPlayer, items(1).SourceType)
        Assert.Equal("Player 1", items(1).SourceInfo)
        Assert.Equal("Cued item 42", items(1).Details)
        Assert.Equal("Engine started", items(2).Details)
        Assert.Equal(AppLogItemStruct.SourceTypeEnum.Ocp, items(3).SourceType)
    End Sub

    <Fact>
    Public Sub ReadLogItemsForADateFindsFilesWithATitleSuffix()
        Directory.CreateDirectory(_Folder)
        File.WriteAllText(Path.Combine(_Folder, "2024-03-05-Studio.log"), "14:05:09|MediaPlayer|Player 1|Cued item 42" & Environment.NewLine)

        Dim items = AppLog.ReadLogItems(_Folder, #2024-03-05#, AppLog.FileFlags.UseFilePerDay, True)
        Assert.Single(items)
        Assert.Equal(#2024-03-05 14:05:09#, items(0).ItemDateTime)
        Assert.Equal("Cued item 42", items(0).Details)
    End Sub

    <Fact>
    Public Sub WithoutSetupNothingIsWrittenAndBatchesAreDropped()
        Dim log As New AppLog(True)
        Assert.False(log.SetupLogging(""))

        log.Add(AppLogItemStruct.SourceTypeEnum.General, "kept in memory")
        log.AddRange(New List(Of AppLogItemStruct) From {New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.General, "", "dropped")})
        log.Add(New AppLogItemStruct())

        Assert.Single(log.RecentItems)
        Assert.Equal("kept in memory", log.RecentItems(0).Details)
    End Sub

End Class
