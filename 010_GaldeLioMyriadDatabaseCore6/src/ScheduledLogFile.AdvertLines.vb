' Reads and writes single advert lines of scheduled log files in several fixed-column and
' delimited layouts. Each Get...FromLine reader first passes a non-empty line through
' ConvertLineToNewFormat, which rewrites RCS long form, VTLOG and legacy lines into the standard
' pipe-separated Myriad layout. It then cuts one field out at the standard column positions. This
' works only because those positions match what CreateMyriadAdRecFileLine writes. Writers go the
' other way: CreateAutoFormatLogFileLine picks a layout by file extension and builds a whole line
' from separate values. The readers keep no state between calls, and an empty line gives a fixed
' fallback value instead of an exception.
Imports System.Data.SqlClient
Imports System.Net
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseAutomation
Imports GaldeLio.MyriadDatabaseCore6.WordCloudTypes

Partial Public Class ScheduledLogFile

    Partial Public Class Adverts

        ''' <summary>
        ''' Legacy layout, 1-based for Mid: five-character HH:MM time at 1, then pipe-separated
        ''' TXCODE at 7, four-character HDREF at 12, thirty-character description at 17, three-digit
        ''' length at 48 and reference from 52.
        ''' </summary>
        Private Const LOG_LEGACY_TIME_START As Short = 1                        'Legacy Myriad Log File...
        Private Const LOG_LEGACY_TIME_LENGTH As Short = 5
        Private Const LOG_LEGACY_TXCODE_START As Short = 7
        Private Const LOG_LEGACY_TXCODE_LENGTH As Short = 4
        Private Const LOG_LEGACY_HDREF_START As Short = 12
        Private Const LOG_LEGACY_HDREF_LENGTH As Short = 4
        Private Const LOG_LEGACY_DESC_START As Short = 17
        Private Const LOG_LEGACY_DESC_LENGTH As Short = 30
        Private Const LOG_LEGACY_LENGTH_START As Short = 48
        Private Const LOG_LEGACY_LENGTH_LENGTH As Short = 3
        Private Const LOG_LEGACY_REF_START As Short = 52

        ''' <summary>
        ''' Standard layout: time 1-8, TXCODE 10-13, HDREF 15-22, description 24-53, length 55-58
        ''' and reference 60-93, each followed by a pipe. CreateMyriadAdRecFileLine puts the pipe
        ''' before the position at 95 and the one before the notes at 100, so these values must
        ''' change together with its literals 94 and 99.
        ''' </summary>
        Private Const LOG_TIME_START As Short = 1                               'Standard Myriad (Scheduled) Log file
        Private Const LOG_TIME_LENGTH As Short = 8
        Private Const LOG_TXCODE_START As Short = 10
        Private Const LOG_TXCODE_LENGTH As Short = 4
        Private Const LOG_HDREF_START As Short = 15
        Private Const LOG_HDREF_LENGTH As Short = 8
        Private Const LOG_DESC_START As Short = 24
        Private Const LOG_DESC_LENGTH As Short = 30
        Private Const LOG_LENGTH_START As Short = 55
        Private Const LOG_LENGTH_LENGTH As Short = 4
        Private Const LOG_REF_START As Short = 60
        Private Const LOG_REF_LENGTH As Short = 34
        Private Const LOG_POS_START As Short = 96
        Private Const LOG_POS_LENGTH As Short = 4
        Private Const LOG_NOTES_START As Short = 101

        ''' <summary>
        ''' VTLOG lines are recognised by a pipe at column 5. In them the HDREF field at 15 comes
        ''' before the TXCODE field at 21, and the length is read as plain seconds from 70.
        ''' </summary>
        Private Const VTLOG_TIME_START As Short = 6                             'Start point for first character of time in VTLOG file
        Private Const VTLOG_TIME_LENGTH As Short = 8
        Private Const VTLOG_TXCODE_START As Short = 21
        Private Const VTLOG_TXCODE_LENGTH As Short = 4
        Private Const VTLOG_HDREF_START As Short = 15                           'from start of line
        Private Const VTLOG_HDREF_LENGTH As Short = 5
        Private Const VTLOG_DESC_START As Short = 26
        Private Const VTLOG_DESC_LENGTH As Short = 42
        Private Const VTLOG_LENGTH_START As Short = 70
        Private Const VTLOG_LENGTH_LENGTH As Short = 4

        ''' <summary>
        ''' RCS long form lines start with C and have a colon at column 6. ConvertLineToNewFormat
        ''' repeats these positions as literals, so a change here must be mirrored there.
        ''' </summary>
        Private Const RCSLOG_TIME_START As Short = 2                             'Start of time in RCS format RCS Long code standarddDH 0730 PSA RSPCAA ..20500 15
        Private Const RCSLOG_TIME_LENGTH As Short = 4
        Private Const RCSLOG_HDREF_START As Short = 9
        Private Const RCSLOG_HDREF_LENGTH As Short = 4
        Private Const RCSLOG_DESC_START As Short = 13                            'from start of line
        Private Const RCSLOG_DESC_LENGTH As Short = 26
        Private Const RCSLOG_LENGTH_START As Short = 39
        Private Const RCSLOG_LENGTH_LENGTH As Short = 5
        Private Const RCSLOG_REF_START As Short = 48
        Private Const RCSLOG_REF_LENGTH As Short = 32

        ''' <summary>
        ''' The Simian and P1 constants count delimited columns, not character positions.
        ''' </summary>
        Friend Const SIMIAN_COLUMNCOUNT As Short = 8                            'Simian CSV File has 8 columns - only some are important though...
        Private Const SIMIAN_TIME_COLUMN As Short = 2
        Private Const SIMIAN_MEDIAID_COLUMN As Short = 3
        Private Const SIMIAN_DURATION_COLUMN As Short = 4
        Private Const SIMIAN_CONTENTTYPE_COLUMN As Short = 5
        Private Const SIMIAN_TITLE_COLUMN As Short = 6

        ''' <summary>
        ''' Marketron positions: time 1-8, length 10-14, HDREF 16-25 and description 44-73.
        ''' </summary>
        Private Const MARKETRONLOG_TIME_START As Short = 1                      'Start of Time in string Marketron log Line 
        Private Const MARKETRONLOG_TIME_LENGTH As Short = 8
        Private Const MARKETRONLOG_LENGTH_START As Short = 10
        Private Const MARKETRONLOG_LENGTH_LENGTH As Short = 5
        Private Const MARKETRONLOG_HDREF_START As Short = 16
        Private Const MARKETRONLOG_HDREF_LENGTH As Short = 10
        Friend Const MARKETRONLOG_DESC_START As Short = 44
        Private Const MARKETRONLOG_DESC_LENGTH As Short = 30

        Private Const P1_COLUMNCOUNT As Short = 5                                'Pilat Audio format has 5 columns
        Private Const P1_TIME_COLUMN As Short = 0
        Private Const P1_MEDIAID_COLUMN As Short = 1
        Private Const P1_ISCII_COLUMN As Short = 3
        Private Const P1_DURATION_COLUMN As Short = 4

        ''' <summary>
        ''' The private constructor stops instances being made, since every member is Shared.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Rewrites an older or foreign layout into the standard one so the LOG_* positions apply.
        ''' The tests run in order: RCS first, then a pipe at column 5 for VTLOG, then a pipe at
        ''' column 6 for legacy. A standard line, whose first pipe is at column 9, falls through
        ''' unchanged, as does any line that matches none of them.
        ''' </summary>
        Private Shared Function ConvertLineToNewFormat(ByVal logFileLine As String) As String
            If UCase(Left(logFileLine, 1)) = "C" And Mid(logFileLine, 6, 1) = ":" Then
                'Monitor system RCS Long Form (Digilog)
                Dim logTime As String = Mid(logFileLine, 2, 4)
                ' RCS time is four digits, e.g. 0730 becomes 07:30:00.
                logTime = Left(logTime, 2) & ":" & Mid(logTime, 3) & ":00"
                Dim dblLength As String = Mid(logFileLine, 39, 5)
                ' Blanks in the five-character length become zeros so TimeSpan can read it, e.g. "
                ' 0:30" becomes 00:30 and is parsed as 00:00:30, thirty seconds. If the parse
                ' fails, itemLength stays zero.
                dblLength = Replace(dblLength, " ", "0")
                Dim itemLength As TimeSpan
                TimeSpan.TryParse("00:" & dblLength, itemLength)
                ConvertLineToNewFormat = CreateMyriadAdRecFileLine(logTime, "",
                                                      Mid(logFileLine, 9, 4),
                                                      Mid(logFileLine, 13, 26),
                                                      Mid(logFileLine, 48, 32),
                                                      itemLength, "", 0)
            ElseIf Mid(logFileLine, 5, 1) = "|" Then
                ' Val reads the VTLOG length as whole seconds and gives 0 for a blank or
                ' non-numeric field. An empty scheduler reference is passed for VTLOG lines.
                ConvertLineToNewFormat = CreateMyriadAdRecFileLine(Mid(logFileLine, VTLOG_TIME_START, VTLOG_TIME_LENGTH), Mid(logFileLine, VTLOG_TXCODE_START, VTLOG_TXCODE_LENGTH), Mid(logFileLine, VTLOG_HDREF_START, VTLOG_HDREF_LENGTH), Mid(logFileLine, VTLOG_DESC_START, VTLOG_DESC_LENGTH), "", TimeSpan.FromSeconds(Val(Mid(logFileLine, VTLOG_LENGTH_START, VTLOG_LENGTH_LENGTH))), "", 0)
            ElseIf Mid(logFileLine, 6, 1) = "|" Then
                ' Legacy fields are shifted by splicing. HH:MM gains :00 to fill eight columns,
                ' and characters 6-11 move the pipe, TXCODE and pipe to 9-14. Four spaces
                ' right-align the four-character HDREF inside the eight-column field at 15-22.
                ' Characters 12-47 bring HDREF, description and its pipe, and one space
                ' right-aligns the three-digit length in 55-58, so the reference that began at 52
                ' now begins at 60.
                ConvertLineToNewFormat = Left(logFileLine, 5) & ":00" & Mid(logFileLine, 6, 6) & "    " & Mid(logFileLine, 12, 36) & " " & Mid(logFileLine, 48)
            Else
                ConvertLineToNewFormat = logFileLine
            End If
        End Function
        ''' <summary>
        ''' An empty line and an unparsable time both give minus one second, so a negative result is
        ''' the only failure signal; zero is a valid midnight time.
        ''' </summary>
        Private Shared Function GetReferenceTimeFromLine(ByVal logFileLine As String) As TimeSpan
            If logFileLine = "" Then
                GetReferenceTimeFromLine = TimeSpan.FromSeconds(-1)
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)

                Try
                    GetReferenceTimeFromLine = TimeSpan.Parse(Mid(logFileLine, 1, 8)) 'Cf the -1 of the error condition.
                Catch ex As Exception
                    GetReferenceTimeFromLine = TimeSpan.FromSeconds(-1)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Val reads columns 55-58 as whole seconds, so a blank or non-numeric field gives zero
        ''' rather than an error. Only an empty line gives minus one second.
        ''' </summary>
        Private Shared Function GetLengthFromLine(ByVal logFileLine As String) As TimeSpan
            If logFileLine = "" Then
                GetLengthFromLine = TimeSpan.FromSeconds(-1)
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                Try
                    GetLengthFromLine = TimeSpan.FromSeconds(Val(Mid(logFileLine, LOG_LENGTH_START, LOG_LENGTH_LENGTH)))
                Catch ex As Exception
                    GetLengthFromLine = TimeSpan.FromSeconds(0)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Returns columns 60-93 untrimmed. Padding added before a position or notes field stays in
        ''' the result, and a shorter line gives a shorter result.
        ''' </summary>
        Private Shared Function GetSchedulerReferenceFromLine(ByVal logFileLine As String) As String
            If logFileLine = "" Then
                GetSchedulerReferenceFromLine = ""
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                GetSchedulerReferenceFromLine = Mid(logFileLine, LOG_REF_START, LOG_REF_LENGTH)
            End If
        End Function
        ''' <summary>
        ''' A line without a position, or with blanks at 96-99, gives 0, the value
        ''' CreateMyriadAdRecFileLine treats as no position.
        ''' </summary>
        Private Shared Function GetPositionIndexFromLine(ByVal logFileLine As String) As Integer
            If logFileLine = "" Then
                GetPositionIndexFromLine = 0
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                GetPositionIndexFromLine = CInt(Val(Mid(logFileLine, LOG_POS_START, LOG_POS_LENGTH)))
            End If
        End Function
        ''' <summary>
        ''' Notes are everything from column 101 to the end. They are trimmed and URL-decoded to
        ''' undo the encoding applied when the line was built, e.g. a+b returns as a b.
        ''' </summary>
        Private Shared Function GetNotesFromLine(ByVal logFileLine As String) As String
            Dim tmpNotes As String

            If logFileLine = "" Then
                GetNotesFromLine = ""
            Else
                tmpNotes = ConvertLineToNewFormat(logFileLine)
                tmpNotes = Trim(Mid(tmpNotes, LOG_NOTES_START))
                If tmpNotes > "" Then
                    tmpNotes = WebUtility.UrlDecode(tmpNotes)
                    GetNotesFromLine = tmpNotes
                Else
                    GetNotesFromLine = ""
                End If
            End If
        End Function
        ''' <summary>
        ''' Trimming removes the padding that fills the description to thirty columns.
        ''' </summary>
        Private Shared Function GetDescriptionFromLine(ByVal logLine As String) As String
            If logLine = "" Then
                GetDescriptionFromLine = ""
            Else
                logLine = ConvertLineToNewFormat(logLine)
                GetDescriptionFromLine = Trim(Mid(logLine, LOG_DESC_START, LOG_DESC_LENGTH))
            End If
        End Function
        ''' <summary>
        ''' An empty line gives the text 0 rather than an empty string, as GetMediaIdFromLine gives
        ''' the number 0.
        ''' </summary>
        Private Shared Function GetMediaIdStringFromLine(ByVal logFileLine As String) As String
            If logFileLine = "" Then
                GetMediaIdStringFromLine = CStr(0)
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                GetMediaIdStringFromLine = Trim(Mid(logFileLine, LOG_HDREF_START, LOG_HDREF_LENGTH))
            End If
        End Function
        ''' <summary>
        ''' Val reads HDREF and the offset is added, e.g. "   12345" with offset 1000 gives 13345.
        ''' Val stops at the first non-numeric character, so 12AB gives 12. An empty line returns 0
        ''' without the offset.
        ''' </summary>
        Private Shared Function GetMediaIdFromLine(ByVal logFileLine As String, ByVal mediaItemOffset As Integer) As Integer
            If logFileLine = "" Then
                GetMediaIdFromLine = 0
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                logFileLine = Trim(Mid(logFileLine, LOG_HDREF_START, LOG_HDREF_LENGTH))
                Dim MedID As Integer = CInt(Val(logFileLine))
                If mediaItemOffset <> 0 Then MedID += mediaItemOffset
                GetMediaIdFromLine = MedID
            End If
        End Function
        ''' <summary>
        ''' RCS lines are converted with an empty TXCODE, so they give an empty string here.
        ''' </summary>
        Private Shared Function GetTXChainCodeFromLine(ByVal logFileLine As String) As String
            If logFileLine = "" Then
                GetTXChainCodeFromLine = ""
            Else
                logFileLine = ConvertLineToNewFormat(logFileLine)
                GetTXChainCodeFromLine = Trim(Mid(logFileLine, LOG_TXCODE_START, LOG_TXCODE_LENGTH))
            End If
        End Function

        Public Shared Function CreateAutoFormatLogFileLine(breakDateTime As Date, txChain As String,
                                         mediaReference As String, description As String,
                                         scheduledReference As String, itemLength As TimeSpan,
                                         notes As String, positionIndex As Integer, ByVal fileExtension As String) As String
            ' Appending an empty string turns Nothing into no extension. .mmt gives the
            ' tab-separated Marketron line, .201 the fixed-width pipe-separated one, and any other
            ' extension the standard Myriad line. txChain and positionIndex reach only the Myriad
            ' builder.
            Select Case (fileExtension & "").ToLower
                Case ".mmt"
                    CreateAutoFormatLogFileLine =
                        CreateMarketronSharedFormatAdRecFileLine(breakDateTime, mediaReference, description, scheduledReference, itemLength, notes)
                Case ".201"
                    CreateAutoFormatLogFileLine =
                        CreateMarketronAdRecFileLine(breakDateTime.TimeOfDay, mediaReference, description, scheduledReference, itemLength, notes)
                Case Else
                    ' The Myriad builder takes time as text, so ModGeneral.TrimmedTime formats the
                    ' time of day and it is cut to eight characters, the width of the time field.
                    CreateAutoFormatLogFileLine =
                        CreateMyriadAdRecFileLine(Left(ModGeneral.TrimmedTime(breakDateTime.TimeOfDay, TrimTimeParts.LHoursMinsSecs), 8), txChain,
                                              mediaReference, description, scheduledReference, itemLength,
                                              notes, positionIndex)
            End Select
        End Function
        ''' <summary>
        ''' Builds a tab-separated line: month-first date with a 12-hour AM/PM time, media
        ''' reference, description, an empty column, length as hh:mm:ss, reference and a trailing
        ''' tab. The / and AM/PM parts follow the current culture, and the hh format drops whole
        ''' days from the length.
        ''' </summary>
        Private Shared Function CreateMarketronSharedFormatAdRecFileLine(breakDateTime As Date, mediaReference As String, description As String, scheduledReference As String, itemLength As TimeSpan, notes As String) As String
            Return "" &
            breakDateTime.ToString("MM/dd/yyyy h\:mm\:ss tt") & vbTab &
            mediaReference & vbTab &
            description & vbTab &
            vbTab &
            itemLength.ToString("hh\:mm\:ss") & vbTab &
            scheduledReference & vbTab
        End Function
        ''' <summary>
        ''' Builds a fixed-width line of twelve pipe-ended fields, most blank. Time becomes six
        ''' digits, e.g. 07:30:00 gives 073000. Description is cut or padded to 29 and media
        ''' reference to 12, and appending an empty string turns Nothing into an empty field.
        ''' </summary>
        Private Shared Function CreateMarketronAdRecFileLine(breakTime As TimeSpan, mediaReference As String, description As String, scheduledReference As String, itemLength As TimeSpan, notes As String) As String
            ' Length is rounded to whole seconds with Math.Round's default to-even rule, e.g. 30.5
            ' gives 30 and 31.5 gives 32. It then goes through ModGeneral.ToRange with 0 and 999
            ' before the 000 format.
            Return "" &
                Left(breakTime.ToString("hhmmss"), 6).PadRight(6) & "|" &
                New String(" "c, 2) & "|" &
                Left(description & "", 29).PadRight(29) & "|" &
                Left(mediaReference & "", 12).PadRight(12) & "|" &
                New String(" "c, 12) & "|" &
                ModGeneral.ToRange(Math.Round(itemLength.TotalSeconds, 0), 0, 999).ToString("000") & "|" &
                New String(" "c, 3) & "|" &
                New String(" "c, 8) & "|" &
                New String(" "c, 3) & "|" &
                New String(" "c, 2) & "|" &
                New String(" "c, 16) & "|" &
                New String(" "c, 4) & "|"
        End Function

        ''' <summary>
        ''' Builds the standard line the Get...FromLine readers parse. Left cuts each value and
        ''' padding fills it to its fixed width; media reference and length are right-aligned, the
        ''' other fields left-aligned.
        ''' </summary>
        Public Shared Function CreateMyriadAdRecFileLine(breakTime As String, txChain As String,
                                         mediaReference As String, description As String,
                                         scheduledReference As String, itemLength As TimeSpan,
                                         notes As String, positionIndex As Integer) As String
            'Note the lack of the ADVERT designator character. A is no longer required as it will be added by the database loading 
            'functions. The change was made so that we could have a single place where the setting of the line format was maintained 
            'If mediaReference No longer has a value of 8 characters then we will have a problem.
            If mediaReference Is Nothing Then
                mediaReference = ""
            End If
            ' E.g. time 07:30:00, TXCODE TX1, reference 12345, description Spot and 30.4 seconds
            ' give "07:30:00|TX1 |   12345|Spot" plus 26 spaces, then "|  30|" and the scheduled
            ' reference. A length of five or more digits keeps only its first four.
            Dim logLine As String = Left(breakTime, LOG_TIME_LENGTH).PadRight(LOG_TIME_LENGTH, " "c) & "|" & Left(txChain & "", LOG_TXCODE_LENGTH).PadRight(LOG_TXCODE_LENGTH, " "c) & "|" & Left(mediaReference, LOG_HDREF_LENGTH).PadLeft(LOG_HDREF_LENGTH, " "c) & "|" & Left(description & "", LOG_DESC_LENGTH).PadRight(LOG_DESC_LENGTH, " "c) & "|" & Left(Math.Round(itemLength.TotalSeconds).ToString, LOG_LENGTH_LENGTH).PadLeft(LOG_LENGTH_LENGTH, " "c) & "|" & scheduledReference & ""
            'scheduledReference has no fixed length like the other fields of this string.
            If positionIndex <> 0 Then
                ' Cutting or padding to 94 puts the pipe at 95 and the index from 96, where
                ' GetPositionIndexFromLine reads four characters. A reference longer than 34
                ' characters loses its tail here.
                Dim pos As Integer = 94
                logLine = Left(logLine, pos).PadRight(pos, " "c) & "|" & positionIndex.ToString
            End If
            If notes > "" Then
                ' Cutting or padding to 99 puts the pipe at 100 and the notes from 101, keeping at
                ' most four characters of any position index. When no position was added and the
                ' reference ends before 96, the position columns are blank, so
                ' GetPositionIndexFromLine reads 0.
                Dim pos As Integer = 99
                ' UrlEncode turns spaces into + and escapes pipes and other reserved characters,
                ' so notes add no separators; GetNotesFromLine decodes them.
                logLine = Left(logLine, pos).PadRight(pos, " "c) & "|" & WebUtility.UrlEncode(notes)
            End If
            Return logLine
        End Function

    End Class

End Class
