' Turns a list of log items into the text of a headerless, comma-separated playlist with CRLF line
' endings, one record per kept item. The constructor drops non-playable item types once, and
' GetFileContents then maps each remaining item onto a private record class that CsvHelper writes
' out in order. Start times are written in local time. The line type and line data are chosen by
' item type and, for media, by whether an external reference or a file location is available.
Imports System.Globalization
Imports System.IO
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports.mAirList

  Class mAirListPlaylistFile
    ''' <summary>
    ''' Filtered items in their original order; fixed at construction and read by GetFileContents.
    ''' </summary>
    Private ReadOnly _LogItems As List(Of LogItem)
    ''' <summary>
    ''' When False, media lines always carry the internal media id. When True, they carry the
    ''' external reference or, failing that, the file location.
    ''' </summary>
    Private ReadOnly _MediaAsExtRef As Boolean

    Public Sub New(logItems As List(Of LogItem), mediaAsExtRef As Boolean)
      _MediaAsExtRef = mediaAsExtRef

      _LogItems = New List(Of LogItem)
      For Each item In logItems
        Select Case item.ItemType
          ' Items of these types produce no record at all. Every other type is kept, including
          ' types that GetFileContents later skips.
          Case MyriadItemTypes.Error, MyriadItemTypes.Dump, MyriadItemTypes.Note, MyriadItemTypes.Comment,
               MyriadItemTypes.Command, MyriadItemTypes.Placeholder, MyriadItemTypes.Unknown
            'Ignore these types.
          Case Else
            _LogItems.Add(item)
        End Select
      Next
    End Sub

    Public Function GetFileContents() As String
      'Ref: https://support.prooptions.de/index.php?/Knowledgebase/Article/View/67/14/general-settings-mixer-formats-playlist-formats
      Using writer As New StringWriter()
        ' InvariantCulture keeps the output independent of the machine's culture settings.
        Dim config As New CsvConfiguration(CultureInfo.InvariantCulture) With {.HasHeaderRecord = False, .NewLine = vbCrLf}
        ' Quoting is decided only by field position within the row, not by content. With this
        ' delegate in place, fields at other positions are written unquoted whatever they contain.
        config.ShouldQuote = Function(args) (args.Row.Index = 4 OrElse args.Row.Index = 5 OrElse args.Row.Index = 10)

        Using csv As CsvWriter = New CsvWriter(writer, config)
          For Each logItem In _LogItems
            Dim entry = New mAirListEntryFields
            With entry
              ' The hour comes from the sequence base time converted to local time, matching
              ' ExportAsUtc returning False in the station export.
              Dim logStart As Date = logItem.SequenceBaseDateTimeUtc.ToLocalTime
              Dim transitionOffset As TimeSpan = logItem.EstimatedStartDateTimeUtc - logItem.SequenceBaseDateTimeUtc
              ' The minute part carries the whole offset from the sequence base and is not wrapped
              ' into the hour. For example, base 14:00 and estimated start 14:03:25 give 14:03:25,
              ' but a start 75 min 5 s after the base gives 14:75:05.
              .StartTime = logStart.ToString("HH") & ":" & Math.Truncate(transitionOffset.TotalMinutes).ToString("00") & ":" & transitionOffset.Seconds.ToString("00")

              ' Defaults for an ordinary item; the time markers below overwrite them.
              .Timing = "N"
              .Title = logItem.ItemTitle
              .Artist = logItem.ItemSubTitle

              If (logItem.ItemType = MyriadItemTypes.HardTime) Then
                ' Hard and soft time markers use their own reference time as a full local HH:mm:ss
                ' instead of the offset form above. The artist column keeps the subtitle.
                .StartTime = logItem.ReferenceDateTimeUtc.ToLocalTime.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                .Timing = "H"
                .LineType = "D"
                .Title = "Hard Time"
              ElseIf (logItem.ItemType = MyriadItemTypes.SoftTime) Then
                .StartTime = logItem.ReferenceDateTimeUtc.ToLocalTime.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                .Timing = "S"
                .LineType = "D"
                .Title = "Soft Time"
              ElseIf logItem.EffectiveItemType = MyriadItemTypes.FinanceExtra OrElse
                  logItem.EffectiveItemType = MyriadItemTypes.PromoExtra Then
                ' Finance and promo extras become D lines with no line data.
                .LineType = "D"
              ElseIf MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.EffectiveItemType, False) And
                  logItem.ItemStatus <> LogItemStatusEnum.Good Then
                'Omit these items until we know how we plan to handle bad media at the small stations
                Continue For
              Else
                ' Internal ids are formatted with the shared invariant helper, so the number does
                ' not depend on culture.
                If _MediaAsExtRef = False Then
                  .LineType = "I"
                  .LineData = ModGeneral.ToInvariantString(logItem.MediaId)
                Else
                  ' A prefix of I:, E: or O: (any case) sets the line type and is stripped from
                  ' the data. A reference with no prefix is treated as external.
                  If StationExportHelper.GetMediaExternalReference(logItem) > "" Then
                    .LineData = StationExportHelper.GetMediaExternalReference(logItem)
                    If .LineData.StartsWith("I:", StringComparison.InvariantCultureIgnoreCase) Then
                      .LineType = "I"
                      .LineData = .LineData.Substring(2)
                    ElseIf .LineData.StartsWith("E:", StringComparison.InvariantCultureIgnoreCase) Then
                      .LineType = "E"
                      .LineData = .LineData.Substring(2)
                    ElseIf .LineData.StartsWith("O:", StringComparison.InvariantCultureIgnoreCase) Then
                      .LineType = "O"
                      .LineData = .LineData.Substring(2)
                    ElseIf _MediaAsExtRef Then
                      .LineType = "E"
                    Else
                      .LineType = "I"
                    End If
                  End If

                  ' This runs when there was no external reference or only a bare prefix. A file
                  ' location gives an F line, and with neither the item falls back to a D line.
                  If String.IsNullOrWhiteSpace(.LineData) Then
                    If logItem.MediaItem?.MediaLocation > "" Then
                      .LineData = logItem.MediaItem?.MediaLocation
                      .LineType = "F"
                    Else
                      .LineType = "D"
                    End If
                  End If
                End If
              End If

            End With
            ' WriteRecord does not end the row, so NextRecord must follow it, or the next item
            ' would continue on the same line.
            csv.WriteRecord(entry)
            csv.NextRecord()
          Next
        End Using

        ' The text is read only after the CsvWriter's Using block has ended, so everything it
        ' buffered has been flushed into the StringWriter.
        Return writer.ToString()
      End Using
    End Function

    ''' <summary>
    ''' One record per playlist line; each property becomes one column. ItemType is never assigned
    ''' in GetFileContents, so its column is empty.
    ''' </summary>
    Private Class mAirListEntryFields
      Public Property StartTime As String
      Public Property Timing As String
      Public Property LineType As String
      Public Property LineData As String
      Public Property Title As String
      Public Property Artist As String
      Public Property ItemType As String
    End Class
  End Class

End Namespace
