' Parses cue-sheet text into a list of MediaNowPlayingItem entries with start, end, title, artists
' and item type. The text can come from a file or from an in-memory string. Both public entry
' points wrap their source in a TextReader and pass it to ReadFromTextReaderAsync, which reads it
' line by line. Any exception raised while opening or parsing is caught by the entry point,
' reported through ReportError and returned as a failed ObjectResult instead of being thrown. The
' parser infers one sheet format from the first recognised line and keeps it for the rest of the
' text. Each later line either starts a new item or adds a field to the most recently started one.
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class CueFileReader

    ''' <summary>
    ''' Opens the file as text and disposes it after parsing. Failures while opening or reading,
    ''' including those raised during parsing, come back as an ObjectResult carrying the formatted
    ''' message and the exception.
    ''' </summary>
    Public Shared Async Function ReadItemsAsync(filename As String) As System.Threading.Tasks.Task(Of ObjectResult(Of List(Of MediaNowPlayingItem)))
        Try
            Using reader = File.OpenText(filename)
                Return Await ReadFromTextReaderAsync(reader)
            End Using 'reader.
        Catch ex As Exception
            Dim message As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingCueItemsFromFileValueText, filename), ex, False)

            Return New ObjectResult(Of List(Of MediaNowPlayingItem))(message, ex)
        End Try
    End Function 'ReadItemsAsync.

    Public Shared Async Function ReadFromStringAsync(fileContents As String) As System.Threading.Tasks.Task(Of ObjectResult(Of List(Of MediaNowPlayingItem)))

        Try
            Using reader = New StringReader(fileContents)
                Return Await ReadFromTextReaderAsync(reader)
            End Using 'reader.
        Catch ex As Exception
            ' The message embeds the whole input text, so a large string yields an equally large
            ' message.
            Dim message As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingCueItemsFromTextValueText, fileContents), ex, False)

            Return New ObjectResult(Of List(Of MediaNowPlayingItem))(message, ex)
        End Try
    End Function 'ReadFromStringAsync.

    ''' <summary>
    ''' Builds items in file order so that index lines can close the previous item at
    ''' result(result.Count - 2) before the final sort by Start. The format chosen on the first
    ''' matching line decides which keyword opens items.
    ''' </summary>
    Private Shared Async Function ReadFromTextReaderAsync(reader As TextReader) As System.Threading.Tasks.Task(Of ObjectResult(Of List(Of MediaNowPlayingItem)))

        Dim result As New List(Of MediaNowPlayingItem)
        Dim item As MediaNowPlayingItem = Nothing
        Dim cueFormat As CueSheetFormatEnum

        While True
            Dim str = Await reader.ReadLineAsync()

            ' Nothing marks the end of input.
            If str Is Nothing Then Exit While
            Dim strTrim = str.Trim

            ' Detection runs only until one keyword matches. Earlier lines, such as FILE or REM,
            ' reach the field handling below and are skipped because no item exists yet.
            If (cueFormat = CueSheetFormatEnum.None) Then
                If strTrim.StartsWith("ITEM", StringComparison.InvariantCultureIgnoreCase) Then
                    cueFormat = CueSheetFormatEnum.GaldeLioItemType
                ElseIf strTrim.StartsWith("TRACK", StringComparison.InvariantCultureIgnoreCase) Then
                    cueFormat = CueSheetFormatEnum.CDStandardTrack
                ElseIf strTrim.StartsWith("INDEX", StringComparison.InvariantCultureIgnoreCase) Then
                    cueFormat = CueSheetFormatEnum.CDStandardIndex
                ElseIf strTrim.StartsWith("PERFORMER", StringComparison.InvariantCultureIgnoreCase) Then
                    ' Used by REAPER.
                    cueFormat = CueSheetFormatEnum.REAPER
                End If
            End If

            ' In this format every ITEM line opens an item. For "ITEM 1 Song" the third
            ' space-separated token "Song" is parsed case-insensitively as the ItemType. A line
            ' with fewer tokens does not touch ItemType.
            If (cueFormat = CueSheetFormatEnum.GaldeLioItemType) AndAlso strTrim.StartsWith("ITEM", StringComparison.InvariantCultureIgnoreCase) Then
                item = New MediaNowPlayingItem
                Dim toks() = strTrim.Split(" "c)
                If toks.Count >= 3 Then [Enum].TryParse(toks(2), True, item.ItemType)
                result.Add(item)
            Else

                ' Only the keyword belonging to the detected format opens a new item. In the index
                ' format, INDEX lines never reach the keyword handling below, so their times are
                ' not read.
                If (cueFormat = CueSheetFormatEnum.CDStandardTrack) AndAlso strTrim.StartsWith("TRACK", StringComparison.InvariantCultureIgnoreCase) Then
                    item = New MediaNowPlayingItem
                    result.Add(item)
                ElseIf (cueFormat = CueSheetFormatEnum.CDStandardIndex) AndAlso strTrim.StartsWith("INDEX", StringComparison.InvariantCultureIgnoreCase) Then
                    item = New MediaNowPlayingItem
                    result.Add(item)
                ElseIf (cueFormat = CueSheetFormatEnum.REAPER) AndAlso strTrim.StartsWith("TRACK", StringComparison.InvariantCultureIgnoreCase) Then
                    item = New MediaNowPlayingItem
                    result.Add(item)
                Else

                    ' Field lines seen before the first item are dropped.
                    If item Is Nothing Then Continue While
                    Dim line As String
                    Dim linestart As Long = 0
                    ' ParseLine is relied on to return the leading keyword and set linestart to
                    ' where the remainder begins. A line with no remainder is skipped.
                    line = ParseLine(strTrim, 0, " ", linestart, True, True)
                    If (linestart <= 0) Then Continue While
                    Dim value = strTrim.Substring(CInt(linestart)).Trim
                    Select Case line.ToUpper
                        Case "INDEX"
                            Select Case cueFormat
                                Case CueSheetFormatEnum.CDStandardTrack
                                    ' Example: "INDEX 01 03:20:15" gives index number 1 (held in
                                    ' frames) and a time of 3 min + 20 s + 15/75 s, which is
                                    ' 3:20.2, because the last field counts CD frames at 75 per
                                    ' second.
                                    Dim index = 0
                                    Dim indexString As String
                                    Dim frames As Double
                                    indexString = ParseLine(value, 0, " ", index, True, True)
                                    frames = Val(indexString)
                                    Dim timeSpan As TimeSpan = TimeSpan.Zero
                                    If (index > 0) Then
                                        Dim timeParts = value.Substring(index).Trim.Split(":"c)
                                        If timeParts.Count >= 1 Then timeSpan += TimeSpan.FromMinutes(Val(timeParts(0)))
                                        If timeParts.Count >= 2 Then timeSpan += TimeSpan.FromSeconds(Val(timeParts(1)))
                                        If timeParts.Count >= 3 Then timeSpan += TimeSpan.FromSeconds((1 * Val(timeParts(2))) / 75)
                                    End If
                                    Select Case frames
                                        ' Index 0 closes the previous item at this time. The
                                        ' current item is always last in result, so the previous
                                        ' one sits at Count - 2.
                                        Case 0
                                            If (result.Count > 1) Then
                                                ' Set the "End" from the current index position.
                                                result(result.Count - 2).End = Max(timeSpan, TimeSpan.Zero)
                                            End If
                                        Case 1
                                            item.Start = timeSpan
                                    End Select
                                Case CueSheetFormatEnum.REAPER
                                    Dim index = 0
                                    Dim indexString As String
                                    Dim frames As Double
                                    indexString = ParseLine(value, 0, " ", index, True, True)
                                    frames = Val(indexString)
                                    Dim timeSpan As TimeSpan = TimeSpan.Zero
                                    If (index > 0) Then
                                        Dim timeParts = value.Substring(index).Trim.Split(":"c)
                                        ' REAPER times are used only when all three mm:ss:ff parts
                                        ' are present; otherwise the time stays zero.
                                        If timeParts.Count = 3 Then
                                            timeSpan += TimeSpan.FromMinutes(Val(timeParts(0)))
                                            timeSpan += TimeSpan.FromSeconds(Val(timeParts(1)))
                                            timeSpan += TimeSpan.FromSeconds(Val(timeParts(2)) / 75)
                                        End If
                                    End If
                                    ' Index 1 both starts the current item and ends the previous
                                    ' one at the same moment, so consecutive tracks touch without
                                    ' gaps.
                                    Select Case frames
                                        Case 0
                                        Case 1
                                            ' CUE Index 1 marks start of song. Ignore Index 0 (Pre-Gap)
                                            item.Start = timeSpan
                                            If (result.Count > 1) Then
                                                ' Set the "End" from the current index position.
                                                result(result.Count - 2).End = item.Start
                                            End If
                                    End Select
                                Case Else
                                    ' Ignore everything about the Index.
                            End Select
                        Case "START"
                            ' START and END apply only to the ITEM format and are parsed with
                            ' TimeSpan.TryParse, for example "00:03:20". Unparsable values leave
                            ' the field unchanged.
                            If cueFormat <> CueSheetFormatEnum.GaldeLioItemType Then Continue While
                            Dim parsedStart As TimeSpan
                            If Not TimeSpan.TryParse(value, parsedStart) Then Continue While
                            item.Start = Max(parsedStart, TimeSpan.Zero)
                        Case "END"
                            If cueFormat <> CueSheetFormatEnum.GaldeLioItemType Then Continue While
                            Dim parsedEnd As TimeSpan
                            If Not TimeSpan.TryParse(value, parsedEnd) Then Continue While
                            item.End = Max(parsedEnd, TimeSpan.Zero)
                        Case "CUE"
                            ' CUE sets the start in milliseconds in any format; Val reads the
                            ' leading number, so "1500" becomes 1.5 s.
                            item.Start = TimeSpan.FromMilliseconds(Val(value))
                        Case "TITLE"
                            ' Surrounding double quotes are removed from titles.
                            item.ItemTitle = value.Trim(""""c)
                        Case "ARTIST", "PERFORMER"
                            ' The non-empty check keeps any existing artist list when the value is
                            ' blank.
                            If value > "" Then
                                item.Artists = New List(Of String)({value.Trim(""""c)})
                            End If
                        Case "ARTISTS"
                            If value > "" Then
                                ' A value such as "A" | B (with quotes around A) splits on the
                                ' pipe into A and B, each trimmed of spaces and quotes.
                                item.Artists = (From clean In value.Split("|"c) Select clean.Trim(" "c, """"c)).ToList
                            End If
                        Case "LENGTH"
                            ' LENGTH is measured from the Start already set, so it must follow the
                            ' START, CUE or INDEX line. For example, Start 10 s with LENGTH 4000
                            ' gives End 14 s.
                            item.End = item.Start + TimeSpan.FromMilliseconds(Val(value))
                        ' Like unlisted keywords, these fall through without effect.
                        Case "ALBUM"
                            ' Ignore.
                        Case "ISRC"
                            ' Ignore.
                    End Select
                End If
            End If
        End While

        ' Sorting happens only after every End was assigned by file position, so the reordering
        ' cannot attach an End to the wrong item. Items whose Start was never set sort by whatever
        ' value MediaNowPlayingItem gives it.
        Return New ObjectResult(Of List(Of MediaNowPlayingItem))((From i In result Order By i.Start).ToList)
    End Function 'ReadFromTextReaderAsync.

End Class 'CueFileReader.
