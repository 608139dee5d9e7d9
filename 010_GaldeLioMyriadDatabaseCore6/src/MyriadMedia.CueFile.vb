' Writing what played in an exported session as a cue sheet beside its audio, in the dialects that
' CueFileReader reads back.
Imports System.IO
Imports System.Text
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Writes the items to the cue file, replacing it. CDStandardTrack, CueSheet and REAPER give
    ''' TRACK entries with INDEX 01 times (minutes:seconds:frames, 75 frames a second);
    ''' GaldeLioItemType gives ITEM entries with START and END; CSV gives one line per item. None,
    ''' NoCueSheet and Unknown write nothing.
    ''' </summary>
    Public Shared Sub WriteNowPlayingToCueFile(fileName As String, format As CueSheetFormatEnum, fileType As String, title As String, performer As String, items As List(Of MediaNowPlayingItem))
        Dim builder As New StringBuilder
        Dim artists = Function(item As MediaNowPlayingItem) If(item.Artists Is Nothing, "", String.Join(" | ", item.Artists))
        Dim cdTime = Function(position As TimeSpan) $"{Math.Floor(position.TotalMinutes):00}:{position.Seconds:00}:{Math.Floor(position.Milliseconds * 75 / 1000):00}"
        Select Case format
            Case CueSheetFormatEnum.CDStandardTrack, CueSheetFormatEnum.CueSheet, CueSheetFormatEnum.REAPER
                builder.AppendLine($"PERFORMER ""{performer}""")
                builder.AppendLine($"TITLE ""{title}""")
                builder.AppendLine($"FILE ""{Path.GetFileName(Path.ChangeExtension(fileName, fileType))}"" {fileType.ToUpperInvariant}")
                For index = 0 To items.Count - 1
                    builder.AppendLine($"  TRACK {index + 1:00} AUDIO")
                    builder.AppendLine($"    TITLE ""{items(index).ItemTitle}""")
                    builder.AppendLine($"    PERFORMER ""{artists(items(index))}""")
                    builder.AppendLine($"    INDEX 01 {cdTime(items(index).Start)}")
                Next
            Case CueSheetFormatEnum.GaldeLioItemType
                For index = 0 To items.Count - 1
                    builder.AppendLine($"ITEM {index + 1} {items(index).ItemType.EnumName}")
                    builder.AppendLine($"  TITLE ""{items(index).ItemTitle}""")
                    builder.AppendLine($"  ARTISTS {artists(items(index))}")
                    builder.AppendLine($"  START {items(index).Start}")
                    builder.AppendLine($"  END {items(index).End}")
                Next
            Case CueSheetFormatEnum.CSV
                For Each item In items
                    builder.AppendLine(String.Join(",", {item.Start.ToString, item.End.ToString, item.ItemType.EnumName, $"""{item.ItemTitle?.Replace("""", """""")}""", $"""{artists(item).Replace("""", """""")}"""}))
                Next
            Case Else
                Return
        End Select
        File.WriteAllText(fileName, builder.ToString)
    End Sub

End Class
