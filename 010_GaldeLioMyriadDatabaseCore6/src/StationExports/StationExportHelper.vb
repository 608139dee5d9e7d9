Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports

    ''' <summary>
    ''' What the station exporters read from a log item in the same way, and the fixed-width
    ''' columns they write.
    ''' </summary>
    Public Module StationExportHelper

        ''' <summary>
        ''' The media item's time stretch setting; Default leaves stretching to the playout system.
        ''' </summary>
        Public Enum ItemStretchOptionTypes
            [Default] = 0
        End Enum

        ''' <summary>
        ''' Cuts the text to the width, or pads it with spaces on the right to the width.
        ''' </summary>
        Public Function FixedWidthTruncatePad(input As String, width As Integer) As String
            Return StringLeft(If(input, ""), width).PadRight(width)
        End Function

        ''' <summary>
        ''' Cuts the text to the width, or pads it with spaces on the left to the width.
        ''' </summary>
        Public Function FixedWidthTruncatePadRight(input As String, width As Integer) As String
            Return StringLeft(If(input, ""), width).PadLeft(width)
        End Function

        Public Function GetEffectiveItemType(logItem As LogItem) As MyriadItemTypes
            Return logItem.EffectiveItemType
        End Function

        ''' <summary>
        ''' The text of a command or script item, kept on its media item.
        ''' </summary>
        Public Function GetCommandOrScriptString(logItem As LogItem) As String
            Return If(logItem.MediaItem?.CommandText, "")
        End Function

        ''' <summary>
        ''' The external reference read with the log item, else the one on its media item.
        ''' </summary>
        Public Function GetMediaExternalReference(logItem As LogItem) As String
            If logItem.MediaExternalReference > "" Then Return logItem.MediaExternalReference
            Return If(logItem.MediaItem?.ExternalReference, "")
        End Function

        ''' <summary>
        ''' The media field of an export: the external reference, or the media id.
        ''' </summary>
        Public Function GetMediaIdString(logItem As LogItem, mediaAsExtRef As Boolean) As String
            If mediaAsExtRef Then Return GetMediaExternalReference(logItem)
            Return ToInvariantString(logItem.MediaId)
        End Function

        ''' <summary>
        ''' The time of day of a UTC time as "HH:mm:ss", written in UTC or local time.
        ''' </summary>
        Public Function GetTimeString(dateTimeUtc As Date, exportAsUtc As Boolean) As String
            Return If(exportAsUtc, dateTimeUtc.ToUniversalTime, dateTimeUtc.ToLocalTime).ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The plain form of a log file: one line per good media item, of its start time (UTC or
        ''' local), media field, title, artist and length in whole seconds, between delimiters. A
        ''' field holding the delimiter is quoted, as the CSV layout writes it.
        ''' </summary>
        Public Function GetPlainLogFileContents(logItems As List(Of LogItem), mediaAsExtRef As Boolean, exportAsUtc As Boolean, delimiter As String) As String
            Using writer As New IO.StringWriter(Globalization.CultureInfo.InvariantCulture)
                Using csvWriter As New CsvHelper.CsvWriter(writer, New CsvHelper.Configuration.CsvConfiguration(Globalization.CultureInfo.InvariantCulture) With {.HasHeaderRecord = False, .Delimiter = delimiter})
                    For Each logItem In If(logItems, New List(Of LogItem))
                        If Not MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.ItemType, False) OrElse logItem.ItemStatus <> LogItemStatusEnum.Good Then Continue For
                        For Each field In {GetTimeString(logItem.EstimatedStartDateTimeUtc, exportAsUtc), GetMediaIdString(logItem, mediaAsExtRef), logItem.ItemTitle, logItem.ItemSubTitle, ToInvariantString(CInt(logItem.EffectiveMainLength.TotalSeconds))}
                            csvWriter.WriteField(field)
                        Next
                        csvWriter.NextRecord()
                    Next
                End Using
                Return writer.ToString
            End Using
        End Function

    End Module

End Namespace
