' Turns a list of log items into a tab-delimited playout log text and plugs that into the station
' export pipeline. PlayItLiveStationExport hands each list of items to the template class, passing
' whether the media column should carry external references. The template writes two header lines,
' then one line or none per item according to its effective type. Each item line holds four
' columns, each followed by a tab: local start time, media column, special column and reference.
' Bad ad breaks produce a Merge Start line and a matching Merge End line, while other media items
' that are not Good are left out.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace StationExports.PlayItLive

    Friend Class PlayItLiveLogFileTemplate

        ''' <summary>
        ''' Both fields are Friend, so other code in the assembly can read or replace them after
        ''' construction.
        ''' </summary>
        Friend _LogItems As New List(Of LogItem)
        Friend _MediaAsExtRef As Boolean

        Public Sub New(logItems As List(Of LogItem), mediaAsExtRef As Boolean)
            ' Copies the caller's list so later changes to it do not alter the output. A null list
            ' gives a log with only the two header lines.
            _LogItems = New List(Of LogItem)(If(logItems, New List(Of LogItem)))
            _MediaAsExtRef = mediaAsExtRef
        End Sub

        Public Function GetFileContents() As String
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("-- PlayIt Playout Log Format 2.0 --")
            sb.AppendLine("-- Delimiter=TAB --")

            For Each entry As LogItem In _LogItems
                ' This switch uses EffectiveItemType, whereas GetMediaIdColumn checks ItemType, so
                ' the two can take different branches for the same item.
                Select Case entry.EffectiveItemType
                    Case MyriadItemTypes.HourMarker
                        sb.AppendLine("-- Hour --")
                        Exit Select

                    Case MyriadItemTypes.AdBreak
                        sb.AppendLine(GetMediaLine(entry))
                        ' For a Bad ad break the first line carries the Merge Start text from
                        ' GetSpecialColumn, and this second line closes it at the same start time.
                        If entry.ItemStatus = LogItemStatusEnum.Bad Then sb.AppendLine(GetAdBreakEndMediaLine(entry))
                        Exit Select

                    ' These item types write nothing, including media and music tracks, because
                    ' they match these explicit cases before Case Else is reached.
                    Case MyriadItemTypes.Media
                        Exit Select

                    Case MyriadItemTypes.MusicTrack
                        Exit Select

                    Case MyriadItemTypes.Spacer
                        Exit Select

                    Case MyriadItemTypes.SilenceTrigger, MyriadItemTypes.Silence
                        Exit Select

                    Case MyriadItemTypes.VoiceTrack
                        Exit Select

                    Case MyriadItemTypes.HeaderMarker
                        Exit Select

                    Case MyriadItemTypes.Comment
                        Exit Select

                    Case MyriadItemTypes.PlaceHolder
                        Exit Select

                    Case MyriadItemTypes.Note
                        Exit Select

                    Case MyriadItemTypes.Macro
                        Exit Select

                    Case Else
                        If MediaEngCoreShared.IsMyriadTypeMediaItem(entry.EffectiveItemType, False) AndAlso entry.ItemStatus <> LogItemStatusEnum.Good Then
                            ' Bad items will be added as "Merge Starts"... we don't want them added twice!
                        Else
                            sb.AppendLine(GetMediaLine(entry))
                        End If
                        Exit Select
                End Select
            Next

            Return sb.ToString
        End Function

        Private Function GetMediaLine(item As LogItem) As String
            Dim line As String = ""

            ' Times are written in local time, matching ExportAsUtc returning False in the export
            ' class.
            Dim startTime As Date = item.EstimatedStartDateTimeUtc.ToLocalTime

            ' The invariant culture makes the ':' in this format a fixed colon.
            line &= startTime.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & vbTab     ' Start time + tab
            line &= GetMediaIdColumn(item) & vbTab                      ' media id + tab
            line &= GetSpecialColumn(item) & vbTab                      ' special + tab
            ' VB string comparison treats Nothing as empty, so a null or empty external scheduler
            ' reference falls back to the internal reference number.
            line &= If(item.ExtSchedulerReference > "", item.ExtSchedulerReference, ToInvariantString(item.Reference)) & vbTab  ' reference (ext or Int) + tab

            Return line
        End Function

        Private Function GetAdBreakEndMediaLine(item As LogItem) As String
            Dim line As String = ""

            Dim startTime As Date = item.EstimatedStartDateTimeUtc.ToLocalTime

            line &= startTime.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & vbTab      ' Start time + tab
            ' Only the time and the special column are filled, and the empty columns keep the
            ' four-column shape of a normal line.
            line &= "" & vbTab                                  ' media id + tab
            line &= "Merge End" & vbTab                         ' special + tab
            line &= "" & vbTab                                  ' reference (ext or Int) + tab

            Return line
        End Function

        Private Function GetMediaIdColumn(item As LogItem) As String
            If item Is Nothing Then Return ""

            If Not item.MediaItem Is Nothing Then
                ' Content type is checked first. A URL item becomes a live stream description
                ' whose duration comes from Extro.Length, a linked list gives an empty column, and
                ' other content types go on to the checks below.
                Select Case item.MediaItem.ContentType
                    Case MediaContentTypesEnum.Url
                        Return $"URL: Duration={GetFormattedDuration(item.MediaItem.Extro.Length)}; Title=""{item.MediaItem.ItemTitle}""; URL=""{item.MediaItem.MediaLocation}""; Type=Live"

                    Case MediaContentTypesEnum.LinkedList
                        Return ""

                End Select
            End If

            ' Bad ad breaks, and breaks with no media or a Bad status, leave this column empty,
            ' because their special column describes them instead.
            Select Case item.ItemType
                Case MyriadItemTypes.AdBreak
                    If item.ItemStatus = LogItemStatusEnum.Bad Then Return ""

                Case MyriadItemTypes.Break
                    ' This only applies to PIL at present:
                    If item.MediaId = 0 OrElse item.ItemStatus = LogItemStatusEnum.Bad Then Return ""

            End Select

            ' With external references on, the media item's reference is used, falling back to the
            ' item's MediaExternalReference only when no media item is loaded. Otherwise an ID of
            ' 0 or less gives an empty column and ID 1234 gives "1234".
            If _MediaAsExtRef Then
                If item.MediaItem Is Nothing Then Return If(item.MediaExternalReference, "")
                Return If(item.MediaItem.ExternalReference, "")
            Else
                Return If(item.MediaId > 0, ToInvariantString(item.MediaId), "")
            End If
        End Function

        Private Function GetSpecialColumn(item As LogItem) As String
            If item Is Nothing Then Return ""

            ' An audio log item with command text returns that text before the effective-type
            ' checks; without command text it continues below.
            If item.ItemType = MyriadItemTypes.AudioLog Then
                If item.MediaItem?.CommandText > "" Then Return item.MediaItem.CommandText
            End If

            Select Case item.EffectiveItemType
                Case MyriadItemTypes.FixedTimeItem
                    Return $"Fixed Time Marker: Type=Hard; TargetTime={GetFormattedTimePastTheHour(item.ReferenceDateTimeUtc)}"

                Case MyriadItemTypes.SoftFixedTimeItem
                    Return $"Fixed Time Marker: Type=Soft; TargetTime={GetFormattedTimePastTheHour(item.ReferenceDateTimeUtc)}"

                Case MyriadItemTypes.DelayBreak
                    Return $"Break Note: Duration={GetFormattedDuration(item.ReferenceLength)}; Notes="""""

                Case MyriadItemTypes.AdBreak
                    If item.ItemStatus = LogItemStatusEnum.Bad Then
                        Dim breakLength As TimeSpan = item.ReferenceLength
                        ' The duration is read from the break's JSON settings only when
                        ' ReferenceLength is zero, and EstimatedDuration is preferred over
                        ' MaxBreakDuration. A parse failure is ignored and leaves zero, which
                        ' gives "0m00s".
                        If breakLength = TimeSpan.Zero AndAlso item.Settings > "" Then
                            Try
                                Dim abSettings As AdvertBreakSettings = JsonConvert.DeserializeObject(Of AdvertBreakSettings)(item.Settings)
                                If abSettings.EstimatedDuration IsNot Nothing Then
                                    breakLength = abSettings.EstimatedDuration.Value
                                ElseIf abSettings.MaxBreakDuration IsNot Nothing Then
                                    breakLength = abSettings.MaxBreakDuration.Value
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                        ' For example, a break due at 14:30:05 local time that lasts 3 min 30 s
                        ' writes "Merge Start: StartTime=30m05s; Duration=3m30s".
                        Return $"Merge Start: StartTime={GetFormattedTimePastTheHour(item.ReferenceDateTimeUtc)}; Duration={GetFormattedDuration(breakLength)}"
                    Else
                        Return ""
                    End If

                Case MyriadItemTypes.Break
                    If item.MediaId = 0 OrElse item.ItemStatus = LogItemStatusEnum.Bad Then
                        Dim length As TimeSpan = item.ReferenceLength
                        ' A zero length is replaced by one minute, so the placeholder reads
                        ' "Duration=1m00s".
                        If length = TimeSpan.Zero Then length = TimeSpan.FromMinutes(1D)
                        Return $"Voice Track Placeholder: Duration={GetFormattedDuration(length)}"
                    Else
                        Return ""
                    End If

                Case MyriadItemTypes.Reminder
                    ' The item's own reminder note is tried first. A null Notes makes the
                    ' condition Nothing, which If treats as False. If no non-empty reminder note
                    ' is found, the media item's first available reminder note is used.
                    If item.Notes?.HasItems Then
                        Dim notes As String = item.Notes.FirstOrDefault(Function(note) note.NoteType = NoteType.NotesTypeEnum.Reminder)?.Notes

                        If notes > "" Then Return If(notes, "")
                    End If

                    If item.MediaItem?.Notes?.HasItems Then
                        Return If(item.MediaItem.GetFirstAvailableNote(NoteType.NotesTypeEnum.Reminder)?.Notes, "")
                    Else
                        Return ""
                    End If

            End Select

            Return ""
        End Function

        Private Function GetFormattedDuration(referenceLength As TimeSpan) As Object
            ' Negative lengths are clamped to zero. The output uses the whole total minutes and the
            ' Seconds component, so 3 min 7 s gives "3m07s".
            If referenceLength < TimeSpan.Zero Then referenceLength = TimeSpan.Zero

            ' Minutes are not wrapped at 60, so 1 h 15 min 9 s gives "75m09s".
            Return $"{referenceLength.Ticks \ TimeSpan.TicksPerMinute}m{referenceLength.Seconds:D2}s"
        End Function

        Private Function GetFormattedTimePastTheHour(utcTime As Date) As Object
            ' The local time within its hour, so 10:03:20 gives "3m20s".
            Dim localTime As Date = utcTime.ToLocalTime
            Return $"{localTime.Minute}m{localTime.Second:D2}s"
        End Function

    End Class

    ''' <summary>
    ''' Connects the template to the station export base class: it supplies the settings, asks for
    ''' media and scheduling data on each item, and picks how files are split from the filename
    ''' format.
    ''' </summary>
    Public Class PlayItLiveStationExport
        Inherits StationExportBase

        Private ReadOnly _ExportSettings As PlayItLiveStationExportSettings

        Public Overrides ReadOnly Property Settings As IStationExportSettings
            Get
                Return _ExportSettings
            End Get
        End Property

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.PlayItLiveFile

        Public Overrides Function ExportAsUtc() As Boolean
            Return False
        End Function

        Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
            ' Media data is needed because the template reads MediaItem for content type, external
            ' reference, command text and notes.
            Return LogItemAdditionalInfoEnum.MediaAndScheduled
        End Function

        Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
            ' The media-column mode comes from the settings' location, so the IxdeLin-style
            ' external references apply here too when that flag is set.
            Dim template As New PlayItLiveLogFileTemplate(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference)

            Return New StringResult(template.GetFileContents)
        End Function

        Protected Overrides Function GetSplitBy() As StationExportBase.SplitByEnum
            Dim filenameFormat As String = _ExportSettings?.LogFilesLocation?.FilenameFormat

            If String.IsNullOrWhiteSpace(filenameFormat) Then Return SplitByEnum.AllInOne
            ' Any h or H in the filename format splits by hour. For example, "yyyyMMddHH" gives
            ' Hours and "yyyyMMdd" gives Days, while a blank or missing format puts everything in
            ' one file.
            If filenameFormat.Contains("h") OrElse filenameFormat.Contains("H") Then Return SplitByEnum.Hours
            Return SplitByEnum.Days
        End Function

        Public Sub New(database As MyriadDatabase, settings As PlayItLiveStationExportSettings, progress As ProgressItem)
            MyBase.New(database, progress)

            _ExportSettings = settings
        End Sub

    End Class

End Namespace
