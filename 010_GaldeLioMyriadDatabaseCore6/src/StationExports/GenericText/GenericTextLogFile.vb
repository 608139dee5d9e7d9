' Turns a list of log items into the text of one generic export file in one of six layouts. The
' constructor copies the items and fixes the layout, media-field and UTC options. GetFileContents
' then either lists media IDs only, or filters the items into CsvColumns rows and renders those
' rows as one of two fixed-width layouts or as delimited text through CsvHelper. The output is
' built fresh on each call and the stored list is not changed by it.
Option Strict On

Imports System.IO
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace StationExports.GenericText

    ''' <summary>
    ''' An object that represents a pseudo log file and encapulates generic text creation
    ''' </summary>
    Friend Class GenericTextLogFile

#Region "Private members"
        Private ReadOnly _LogItems As New List(Of LogItem)
        Private ReadOnly _MediaAsExtRef As Boolean
        Private ReadOnly _ExportAsUtc As Boolean
        Private ReadOnly _GenericTextType As GenericTextStationExportSettings.GenericTextTypeEnum
#End Region

        ''' <summary>
        ''' Creates a LogFile instance
        ''' </summary>
        Public Sub New(ByVal logItems As List(Of LogItem), ByVal genericTextType As GenericTextStationExportSettings.GenericTextTypeEnum, ByVal mediaAsExtRef As Boolean, ByVal exportAsUtc As Boolean)
            ' Copies the caller's list so later changes to it do not alter the export; a Nothing
            ' list becomes an empty one, which yields empty contents in every layout.
            _LogItems = New List(Of LogItem)(If(logItems, New List(Of LogItem)))
            _GenericTextType = genericTextType
            _MediaAsExtRef = mediaAsExtRef
            _ExportAsUtc = exportAsUtc
        End Sub

        ''' <summary>
        ''' Returns the log file contents
        ''' </summary>
        Public Function GetFileContents() As String

            Dim builder As New System.Text.StringBuilder
            ' Comma stays the delimiter for any type value not matched below.
            Dim delimiter As String = ","
            Dim fixedWidth As Boolean = False

            Select Case _GenericTextType
                ' Both fixed-width types share the same row filtering below; they diverge only
                ' when the rows are rendered.
                Case GenericTextStationExportSettings.GenericTextTypeEnum.FixedWidth, GenericTextStationExportSettings.GenericTextTypeEnum.IxdeLinFixedWidth
                    delimiter = ""
                    fixedWidth = True
                Case GenericTextStationExportSettings.GenericTextTypeEnum.MediaFieldOnly
                    For Each logItem As LogItem In _LogItems
                        ' This branch returns early with its own filter, without the AudioFile
                        ' MediaId check that the main path applies.
                        If MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.ItemType, False) AndAlso logItem.ItemStatus = LogItemStatusEnum.Good Then
                            Dim mediaField As String = GetMediaIdString(logItem, _MediaAsExtRef)
                            ' VB string comparison treats Nothing as empty, so this skips both
                            ' Nothing and empty media IDs.
                            If mediaField > "" Then
                                builder.AppendLine(mediaField)
                            End If
                        End If
                    Next
                    Return builder.ToString
                Case GenericTextStationExportSettings.GenericTextTypeEnum.Comma
                    delimiter = ","
                Case GenericTextStationExportSettings.GenericTextTypeEnum.Tab
                    delimiter = ControlChars.Tab
                Case GenericTextStationExportSettings.GenericTextTypeEnum.Pipe
                    delimiter = "|"
            End Select

            Dim data As New List(Of CsvColumns)()
            For Each logItem As LogItem In _LogItems
                ' These types are dropped before any column is filled, so they never produce a
                ' row.
                Select Case GetEffectiveItemType(logItem)
                    Case MyriadItemTypes.Hdr, MyriadItemTypes.Section, MyriadItemTypes.Cue, MyriadItemTypes.Title, MyriadItemTypes.Script, MyriadItemTypes.GoPresenter, MyriadItemTypes.StartupItem, MyriadItemTypes.EndOfProgram, MyriadItemTypes.PowerData, MyriadItemTypes.ProviderExtension, MyriadItemTypes.scOther, MyriadItemTypes.ilmJob, MyriadItemTypes.Capture
                        'Ignore
                        Continue For
                End Select

                Dim columns As New CsvColumns

                columns.ScheduledTime = GetTimeString(logItem.EstimatedStartDateTimeUtc, _ExportAsUtc)
                columns.Title = logItem.ItemTitle
                columns.Artist = logItem.ItemSubTitle
                ' CInt rounds to the nearest whole second with ties to even, e.g. 185.6 s gives
                ' 186 and 90.5 s gives 90.
                columns.LengthSeconds = CInt(logItem.EffectiveMainLength.TotalSeconds)
                columns.LengthString = TrimmedTime(logItem.EffectiveMainLength, GaldeLio.Common6.TrimTimeParts.LMinsSecs)
                ' If the item has no media item or no intro, the null-conditional chain yields
                ' Nothing and the intro length falls back to 0.
                columns.IntroLength = CInt(If(logItem.MediaItem?.Intro?.Length.TotalSeconds, 0))
                columns.ChainType = logItem.ChainTypeDescription(ItemDescriptionTypeEnum.Short)

                Select Case GetEffectiveItemType(logItem)
                    ' Commands and triggers keep a row but show their command text as the title,
                    ' with artist and media field blanked.
                    Case MyriadItemTypes.Command, MyriadItemTypes.Trigger
                        columns.Title = GetCommandOrScriptString(logItem)
                        columns.Artist = ""
                        columns.MediaField = ""
                    Case Else
                        ' Other items need a Myriad media type, Good status and, for audio files,
                        ' a non-zero MediaId; an AudioFile with MediaId 0 is left out entirely.
                        If MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.ItemType, False) AndAlso logItem.ItemStatus = LogItemStatusEnum.Good AndAlso (logItem.ItemType <> MyriadItemTypes.AudioFile OrElse logItem.MediaId <> 0) Then
                            columns.MediaField = GetMediaIdString(logItem, _MediaAsExtRef)
                        Else
                            Continue For
                        End If
                End Select

                data.Add(columns)
            Next

            If fixedWidth Then  'Fixed width
                Dim delim As String
                Select Case _GenericTextType

                    ' Field widths here are 8, 16, 40, 40, 4, 3 and 5 with single-space
                    ' separators; length and intro use FwRight, and D0 adds no leading zeros.
                    Case GenericTextStationExportSettings.GenericTextTypeEnum.FixedWidth
                        For Each record As CsvColumns In data
                            delim = ""
                            delim = delim & Fw(record.ScheduledTime, 8) & " "
                            delim = delim & Fw(record.MediaField, 16) & " "
                            delim = delim & Fw(record.Title, 40) & " "
                            delim = delim & Fw(record.Artist, 40) & " "
                            delim = delim & FwRight(record.LengthSeconds.ToString("D0"), 4) & " "
                            delim = delim & FwRight(record.IntroLength.ToString("D0"), 3) & " "
                            delim = delim & Fw(record.ChainType, 5)
                            builder.AppendLine(delim)
                        Next
                    ' Widths here are 8, 8, 24, 4, 24 and 2, then a 2-wide blank; D4 and D2
                    ' zero-pad, so a 185-second length becomes 0185 and a 7-second intro becomes
                    ' 07.
                    Case GenericTextStationExportSettings.GenericTextTypeEnum.IxdeLinFixedWidth
                        For Each record As CsvColumns In data
                            delim = ""
                            delim = delim & Fw(record.ScheduledTime, 8) & " "
                            delim = delim & Fw(record.MediaField, 8) & "  "
                            delim = delim & Fw(record.Title, 24) & " "
                            delim = delim & FwRight(record.LengthSeconds.ToString("D4"), 4) & " "
                            delim = delim & Fw(record.Artist, 24)
                            delim = delim & FwRight(record.IntroLength.ToString("D2"), 2) & " "
                            delim = delim & Fw("", 2)
                            builder.AppendLine(delim)
                        Next
                End Select

            Else    'Not fixed width
                Using writer As New StringWriter()
                    'Use CSV Helper library, with custom configuration for the requirements
                    Dim csvConfig As New CsvConfiguration(Globalization.CultureInfo.InvariantCulture) With {.HasHeaderRecord = False, .Delimiter = delimiter}
                    ' Passing False for leaveOpen lets the CsvWriter dispose the StringWriter, so
                    ' the text must be read inside this block.
                    Using csvWriter As New CsvWriter(writer, csvConfig, False)
                        Try
                            ' With HasHeaderRecord off only data rows are written, one per
                            ' CsvColumns record from its public properties, including
                            ' LengthString, which the fixed-width layouts never print.
                            csvWriter.WriteRecords(data)
                        Catch ex As Exception
                        End Try
                        ' CsvWriter buffers its output; without this Flush the StringWriter could
                        ' hold only part of the rows, and rows written before an exception caught
                        ' above are still kept.
                        csvWriter.Flush()
                        builder.Append(writer.ToString())
                    End Using

                End Using
            End If

            Return builder.ToString

        End Function

        ''' <summary>
        ''' Both helpers forward to the shared fixed-width routines, which keeps the layout lines
        ''' short.
        ''' </summary>
        Private Function Fw(ByVal input As String, ByVal width As Integer) As String
            Return FixedWidthTruncatePad(input, width)
        End Function

        Private Function FwRight(ByVal input As String, ByVal width As Integer) As String
            Return FixedWidthTruncatePadRight(input, width)
        End Function

        ''' <summary>
        ''' One output row: the delimited writer emits all its properties, while the fixed-width
        ''' layouts pick fields one by one.
        ''' </summary>
        Private Class CsvColumns
            Public Property ScheduledTime As String
            Public Property MediaField As String
            Public Property Title As String
            Public Property Artist As String
            Public Property LengthSeconds As Integer
            Public Property LengthString As String
            Public Property IntroLength As Integer
            Public Property ChainType As String
        End Class

    End Class

End Namespace
