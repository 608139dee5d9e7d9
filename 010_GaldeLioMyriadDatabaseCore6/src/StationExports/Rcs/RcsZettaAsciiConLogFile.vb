' Turns a list of Myriad log items into a text log made of fixed-width lines, one line per
' exported item. The constructor filters the incoming list once and stores the UTC and
' media-reference options. GetFileContents then walks the kept items in order. For each item it
' fills a private RcsAsciiConEntryFields record according to the item's type and status, and
' appends the record's ToString to a string writer. Time strings, media ids and padding all come
' from StationExportHelper, so that helper decides what goes in each column, while the column
' widths are fixed here.
Imports GaldeLio.MyriadCore6

Namespace StationExports.Rcs
Class RcsZettaAsciiConLogFile
    ''' <summary>
    ''' Converts the Myriad log items into records that resembles the listed fields.
    ''' </summary>
    Private ReadOnly _LogItems As List(Of LogItem)
    ''' <summary>
    ''' Passed to every StationExportHelper.GetTimeString call; it does not affect the HH:mm:ss
    ''' shown in marker titles, which always use local time.
    ''' </summary>
    Private ReadOnly _ExportAsUtc As Boolean
    ''' <summary>
    ''' Passed to GetMediaIdString to choose what goes in the 8-character external id column.
    ''' </summary>
    Private ReadOnly _MediaAsExtRef As Boolean

    Public Sub New(logItems As List(Of LogItem), mediaAsExtRef As Boolean, exportAsUtc As Boolean)
        _ExportAsUtc = exportAsUtc
        _MediaAsExtRef = mediaAsExtRef

        _LogItems = New List(Of LogItem)
        For Each logItem In logItems
            Select Case logItem.ItemType
                ' Both Case branches have no body, so None, Pause, Note, EventsToInvert,
                ' AreaMarker, Image and UserText items are dropped. Every other type is kept in
                ' its original order, though GetFileContents can still skip it later.
                Case MyriadItemTypes.None, MyriadItemTypes.Pause, MyriadItemTypes.Note
                Case MyriadItemTypes.EventsToInvert, MyriadItemTypes.AreaMarker, MyriadItemTypes.Image, MyriadItemTypes.UserText
                    'Skip these
                Case Else

                    _LogItems.Add(logItem)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Creates a fixed-width record for each item, one per line.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFileContents() As String
        Using sw As New IO.StringWriter()

            For Each logItem In _LogItems
                Dim entry As New RcsAsciiConEntryFields

                ' Air time defaults to the estimated start; the marker and HOLD branches replace
                ' it with the reference time. BackTime starts blank, and non-droppable songs,
                ' spots and links change it to '!'.
                entry.AirTime = StationExportHelper.GetTimeString(logItem.EstimatedStartDateTimeUtc, _ExportAsUtc)
                entry.BackTime = " "
                ' Branch order matters: marker types are tested first, then command or script
                ' through EffectiveItemType, then macro through the helper's GetEffectiveItemType,
                ' and only then spots, songs, links and voice tracks. An item that matches none of
                ' them is skipped by Continue For.
                If logItem.ItemType = MyriadItemTypes.HardTime Then
                    entry.EventType = "HARD"
                    entry.AirTime = StationExportHelper.GetTimeString(logItem.ReferenceDateTimeUtc, _ExportAsUtc)
                    ' The title shows the reference time in local HH:mm:ss even when the air time
                    ' column is written in UTC.
                    entry.Title = String.Format(My.Resources.GeneralResources.ValueTimeMarkerText, logItem.ReferenceDateTimeUtc.ToLocalTime().ToString("HH:mm:ss"))
                ElseIf logItem.ItemType = MyriadItemTypes.SoftTime Then
                    entry.EventType = "SOFT"
                    entry.AirTime = StationExportHelper.GetTimeString(logItem.ReferenceDateTimeUtc, _ExportAsUtc)
                    entry.Title = String.Format(My.Resources.GeneralResources.ValueTimeMarkerText, logItem.ReferenceDateTimeUtc.ToLocalTime().ToString("HH:mm:ss"))
                ElseIf logItem.ItemType = MyriadItemTypes.Rest Then
                    entry.EventType = "REST"
                    entry.AirTime = StationExportHelper.GetTimeString(logItem.ReferenceDateTimeUtc, _ExportAsUtc)
                    entry.Title = String.Format(My.Resources.GeneralResources.ValueTimeMarkerText, logItem.ReferenceDateTimeUtc.ToLocalTime().ToString("HH:mm:ss"))
                ElseIf logItem.EffectiveItemType = MyriadItemTypes.Command OrElse logItem.EffectiveItemType = MyriadItemTypes.Script Then 'mal-174, mal-288
                    entry.EventType = "COMT"

                    entry.Title = StationExportHelper.GetCommandOrScriptString(logItem)

                    ' With no command or script text from the helper, the item title is written
                    ' instead.
                    If String.IsNullOrWhiteSpace(entry.Title) Then
                        entry.Title = logItem.ItemTitle
                    End If
                ElseIf StationExportHelper.GetEffectiveItemType(logItem) = MyriadItemTypes.Macro Then
                    entry.EventType = "MACR"

                    ' Macro text falls back in three steps: the command or script string, then the
                    ' media external reference, then the item title.
                    Dim txt = StationExportHelper.GetCommandOrScriptString(logItem)
                    If String.IsNullOrWhiteSpace(txt) Then
                        txt = StationExportHelper.GetMediaExternalReference(logItem)
                    End If
                    If String.IsNullOrWhiteSpace(txt) Then
                        txt = logItem.ItemTitle
                    End If
                    ' A leading '=' is moved out of the title into the one-character HardTime
                    ' column; e.g. '=NEWS' gives HardTime '=' and title 'NEWS'.
                    If txt.IndexOf("=", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        entry.HardTime = "="
                        txt = txt.Substring(1)
                    End If
                    entry.Title = txt
                ElseIf logItem.ItemType = MyriadItemTypes.Spot AndAlso logItem.ItemStatus = LogItemStatusEnum.Bad Then
                    entry.EventType = "HOLD"
                    entry.AirTime = StationExportHelper.GetTimeString(logItem.ReferenceDateTimeUtc, _ExportAsUtc)
                    entry.Title = String.Format(My.Resources.GeneralResources.ValueCommercialBreakText, logItem.ReferenceDateTimeUtc.ToString("mm\:ss"))
                    Dim hitEntry As New RcsAsciiConEntryFields
                    hitEntry.AirTime = entry.AirTime
                    hitEntry.EventType = "HIT"
                    hitEntry.Title = entry.Title
                    sw.WriteLine(hitEntry.ToString)
                ElseIf logItem.ItemType = MyriadItemTypes.Spot AndAlso logItem.ItemStatus = LogItemStatusEnum.Good Then
                    entry.EventType = "SPOT"

                    ' For spots the '#' flag depends only on IsTrimmable, unlike songs and links,
                    ' which also check the media item's stretch option.
                    If logItem.IsTrimmable Then
                        entry.StretchSqueeze = "#"
                    End If
                    If Not logItem.IsDroppable Then
                        entry.BackTime = "!"
                    End If
                    entry.ExternalId = StationExportHelper.GetMediaIdString(logItem, _MediaAsExtRef)
                    entry.Title = logItem.ItemTitle
                ElseIf logItem.ItemType = MyriadItemTypes.Song Then
                    If logItem.ItemStatus = LogItemStatusEnum.Bad Then
                        entry.EventType = "USNG"
                    Else
                        entry.EventType = "SONG"
                    End If
                    If logItem.IsTrimmable Then
                        ' '#' is set only when the song is trimmable and has either no media item
                        ' or one whose stretch option is Default; any other option leaves the
                        ' column unset.
                        If logItem.MediaItem Is Nothing OrElse logItem.MediaItem.TimeStretchOption = StationExportHelper.ItemStretchOptionTypes.Default Then
                            entry.StretchSqueeze = "#"
                        End If
                    End If
                    If Not logItem.IsDroppable Then
                        entry.BackTime = "!"
                    End If
                    entry.ExternalId = StationExportHelper.GetMediaIdString(logItem, _MediaAsExtRef)
                    entry.Title = logItem.ItemTitle
                ElseIf logItem.ItemType = MyriadItemTypes.EventsToLink OrElse logItem.ItemType = MyriadItemTypes.Link Then
                    If logItem.ItemStatus = LogItemStatusEnum.Bad Then
                        entry.EventType = "ULNK"
                    Else
                        entry.EventType = "LINK"
                    End If
                    If logItem.IsTrimmable Then
                        If logItem.MediaItem Is Nothing OrElse logItem.MediaItem.TimeStretchOption = StationExportHelper.ItemStretchOptionTypes.Default Then
                            entry.StretchSqueeze = "#"
                        End If
                    End If
                    If Not logItem.IsDroppable Then
                        entry.BackTime = "!"
                    End If
                    entry.ExternalId = StationExportHelper.GetMediaIdString(logItem, _MediaAsExtRef)
                    entry.Title = logItem.ItemTitle
                ElseIf logItem.ItemType = MyriadItemTypes.VoiceTrack Then
                    entry.EventType = "VTSL"
                    entry.Title = logItem.ItemTitle
                Else
                    Continue For
                End If

                ' Only a Stop chain gives '-'; Auto, Sweep and every other value give 'X'.
                Select Case logItem.ChainType
                    Case LogItemChainTypeEnum.Auto
                        entry.ChainType = "X"
                    Case LogItemChainTypeEnum.Sweep
                        entry.ChainType = "X"
                    Case LogItemChainTypeEnum.Stop
                        entry.ChainType = "-"
                    Case Else
                        entry.ChainType = "X"
                End Select

                entry.SplitMode = " "

                ' Writes the minutes and seconds of ActualLength; e.g. 3 min 25 s becomes '03:25',
                ' filling the 5-character Length column.
                entry.Length = logItem.ActualLength.ToString("mm\:ss")

                sw.WriteLine(entry.ToString)
            Next

            Return sw.ToString
        End Using
    End Function

    ''' <summary>
    ''' Holds one output line's columns as strings; properties that are never set stay Nothing and
    ''' are passed to the padding helper as they are.
    ''' </summary>
    Private Class RcsAsciiConEntryFields

        ''' <summary>
        ''' Columns are joined in a fixed order with widths 8, 1, 4, 1, 8, 1, 1, 1 and 5, then one
        ''' literal space, then a 40-character title. If the helper yields exactly each width, the
        ''' title therefore starts after 31 characters.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As String = ""
            result = result & StationExportHelper.FixedWidthTruncatePad(AirTime, 8)
            result = result & StationExportHelper.FixedWidthTruncatePad(BackTime, 1)
            result = result & StationExportHelper.FixedWidthTruncatePad(EventType, 4)
            result = result & StationExportHelper.FixedWidthTruncatePad(StretchSqueeze, 1)
            result = result & StationExportHelper.FixedWidthTruncatePad(ExternalId, 8)
            result = result & StationExportHelper.FixedWidthTruncatePad(HardTime, 1)
            result = result & StationExportHelper.FixedWidthTruncatePad(ChainType, 1)
            result = result & StationExportHelper.FixedWidthTruncatePad(SplitMode, 1)
            result = result & StationExportHelper.FixedWidthTruncatePad(Length, 5)
            result = result & " "
            result = result & StationExportHelper.FixedWidthTruncatePad(Title, 40)
            Return result
        End Function

        Public Property AirTime As String
        Public Property BackTime As String
        Public Property EventType As String
        Public Property StretchSqueeze As String
        Public Property ExternalId As String
        Public Property HardTime As String
        Public Property ChainType As String
        Public Property SplitMode As String
        Public Property Length As String
        Public Property Title As String
    End Class


End Class
End Namespace
