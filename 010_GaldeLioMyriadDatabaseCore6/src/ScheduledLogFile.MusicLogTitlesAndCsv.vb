Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Directory6


Partial Public Class ScheduledLogFile


#Region "Private Functions"


    'E   : F04101 Strings
    'Data: IQLETR   Operations Log
    'Format new (with validation level)
    ' 1234567890123456789012345678901234567890123456789012345678901234
    ' Q30002 Cart          Q390 Title                                 35
    '        Cut           Q391 Sweeper Indicator                      1
    ' Q637  Contracts ID   Q638 Library                              10
    ' Q780  Option 1       Q781 Option 2                           43 43
    '
    'Format old
    ' QUSRSYS/QT410DAT.FILE(IQLETR)
    ' ONEW *SPFDTA 19/08/14 17:19:05 *INPUT
    'Format
    '    1=Carts 6/1/0
    ' 222222222233333333334444444444555555555566666666667777777777888888888899999999990000000000111111111122222222223
    ' 123456789012345678901234567890123456789012345678901234567890123456789012345678901234567890123456789012345678901
    '   104100  NO-TRIAL NO-PAY ADD.WAV   NO-TITLE 1   NO-TYPE 006 30    20 450        60     000    40 NowPlayingSmallch
    '      2 Fabs  1 NO-DATE 16.02.06.22.21.35 5                                  
    '          000000 00000063 01 AD1           000000063   0                  
    '                 000    20 000   0 000   0                                  
    '                 000    20 000   0 000   0 RODENT         96.bin            
    '      6 Cubes MB AD PARADES NEW 30 NS                                            
    '
    ' Q30002 Cart          Q390 Title                               35
    '        Sound Effect  Q391 Sweeper indicator                       1
    ' Q637 Contracts ID    Q638 Library                            10
    '
    ' 72307 012307_0044_1_30s 0 30.TI       N0.18.20
    ' 71307 012307_0044_1_30sA   30S         30 N0.18.20
    ' 5 Eoi  X NO-TITLE SPOT  4 NO-DATE          Right   0     Right       1   0
    '      0000 00000000 29 Q457 Q461 Q462  Q463                               Allow refer

    '    1=Carts 6/1/0
    ' Q30002 Cart          Q390 Title                 35
    '                      Q391 Sweeper Indicator   
    ' 104100  NO-TRIAL NO-PA ADD.WAV         NO-TITLE X
    ' Q29002 Track no      Q30002 Cart          Q390 Titl 35
    '      2 Fab           Q391 Sweeper Indicator     
    '     10 Item list no  1  NO-DATE       600721       20                 1
    '        Song name        NO-TITLE                                     
    '          Song name        NO-TITLE                                     
    '     2 Title

    'Note:
    'Format Non- M/S LiveSpot 
    'Increased size of Track no.
    '1         2         3         4         5         6         7         8         9         10        11        12
    '1234567890123456789012345678901234567890123456789012345678901234567890123456789012345678901234567890123453678
    '  108082  Listen for more information for acti022 31.05.04    Bn Hvacrintlc.wav          
    '      2 Creat           
    '         Notes spot          NO-TITLE       1 NO-DATE      Sun    530                120        30    70 Lego D2            82.WAV           
    '

    '
    'Format M/S LiveSpot
    '   1234567890123456789012345678901234567890123456789012345678901234567890123456789012345678901234567890123453678
    '   108082  Listen for more information for acti022 31.05.04    Bn Hvacrintlc.wav  40 30  30  30  30  30  30  30  30  30  30  30  30  30  30  30  30  30  30  30  30    

    'Format Cart insert (I don't need this for LiveSpot)

    'Format Custom tones
    ' 12345678901234567890123456789012345678901234567890
    '        WHEEL            WHEEL        Sta   rtzzzz
    '    5                                            
    '   0000000000    0.000    0.000    0.000    0.000  
    Private Function MusicLogGetTitleInfo(sr As StreamReader, ByRef logFileLine As String, ByRef returnHour As Date, ByRef returnClockName As String, silentMode As Boolean) As Boolean
        Dim FieldStartPosition As Integer = 0
        Dim returnValue As String = ""
        Dim timeStr As String
        Dim durStr As TimeSpan
        ' A '*' in column 2 marks a log with labelled "Date :", "Hour :" and "Clock:" lines; any
        ' other line carries date, time and clock name on one line, separated by spaces.
        If Mid(logFileLine, 2, 1) <> "*" Then
            returnValue = ParseLine(logFileLine, 2, " ", FieldStartPosition, True, True)
            If Not IsDate(returnValue) Or FieldStartPosition = 0 Then ' An offset value for the next line is required to indicate a new hour
                ReportError(String.Format(My.Resources.DatabaseResources.UnderstandingDateInMusicLogValueText, returnValue), Nothing, silentMode)
                Return False
            End If
            Try
                returnHour = Date.SpecifyKind(Convert.ToDateTime(returnValue), DateTimeKind.Local)
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.ProcessingDateInMusicLogValueText, returnValue), ex, silentMode)
                Return False
            End Try
            ' The time field starts one character past the end of the date field. Only its Hours
            ' component is added below, so minutes and seconds are dropped and returnHour stays on
            ' the hour.
            timeStr = ParseLine(logFileLine, FieldStartPosition + 1, " ", FieldStartPosition, True, True)
            If timeStr > "" Then
                Try
                    durStr = TimeSpan.Parse(timeStr)
                    returnHour = returnHour.AddHours(durStr.Hours)
                Catch ex As Exception
                    ReportError(String.Format(My.Resources.DatabaseResources.ProcessingTimeInMusicLogValueText, timeStr), ex, silentMode, False)
                    Return False
                End Try
            End If
            returnClockName = ""
            If FieldStartPosition > 0 Then
                ' The clock name is the rest of the line after the time field, spaces included.
                returnClockName = Mid(logFileLine, FieldStartPosition + 1)
            End If
            Return True
        End If
        ' The current line is tested before any read, so a line that already holds the label is
        ' not skipped.
        Do While Not sr.EndOfStream And Not Left(logFileLine, 6).Equals("Date :", StringComparison.InvariantCultureIgnoreCase)
            logFileLine = sr.ReadLine()
        Loop
        ' Reaching the end of the stream counts as no hour found, and the caller gets False.
        If sr.EndOfStream Then Return False
        ' Widens a two-digit year to four digits before parsing. For example, "Date : 16/02/06"
        ' has "06" at column 14, which is below 20, so the line becomes "Date : 16/02/2006".
        If Val(Mid(logFileLine, 14, 2)) < 20 Then logFileLine = Left(logFileLine, 13) & "20" & Mid(logFileLine, 14)
        returnValue = Mid(logFileLine, 7)
        Try
            returnHour = Date.SpecifyKind(Convert.ToDateTime(returnValue), DateTimeKind.Local)
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.ProcessingDateInMusicLogValueText, returnValue), ex, silentMode, False)
            Return False
        End Try
        ' A year that still parses below 1000 is treated as an offset from 2000.
        If returnHour.Year < 1000 Then returnHour = returnHour.AddYears(2000)
        ' The "Hour :" and "Clock:" lines must follow the "Date :" line in that order, because
        ' each search carries on from where the last one stopped.
        Do While Not sr.EndOfStream And Not Left(logFileLine, 6).Equals("Hour :", StringComparison.InvariantCultureIgnoreCase)
            logFileLine = sr.ReadLine()
        Loop
        If sr.EndOfStream Then Return False
        timeStr = Mid(logFileLine, 7)
        If timeStr > "" Then
            Try
                durStr = TimeSpan.Parse(timeStr)
                returnHour = returnHour.AddHours(durStr.Hours)
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.ProcessingTimeInMusicLogValueText, timeStr), ex, silentMode, False)
                Return False
            End Try
        End If
        Do While Not sr.EndOfStream And Not Left(logFileLine, 6).Equals("Clock:", StringComparison.InvariantCultureIgnoreCase)
            logFileLine = sr.ReadLine()
        Loop
        If Not Left(logFileLine, 6).Equals("Clock:", StringComparison.InvariantCultureIgnoreCase) Then Return False
        returnClockName = Trim(Mid(logFileLine, 7))

        Return True
    End Function

    ''' <summary>
    ''' Load a CSV file into the log
    ''' </summary>
    Private Function LoadCSV(fileName As String, silentMode As Boolean) As Boolean
        Try
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(fileName)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.CommentTokens = {"#"}
                parser.Delimiters = {","}
                parser.HasFieldsEnclosedInQuotes = True

                ' The first record is the header row. Columns are matched by name, so their order
                ' and any extra columns do not matter.
                Dim headers() As String = parser.ReadFields()

                While Not parser.EndOfData
                    Dim fields() As String
                    Dim cartNo As Integer
                    Dim duration As TimeSpan
                    ' Read the fields and add the line to the log
                    fields = parser.ReadFields()
                    ' Rows with no fields are not added. Lines starting with '#' are skipped by
                    ' the parser.
                    If fields.Length > 0 Then
                        cartNo = 0
                        duration = TimeSpan.Zero
                        For idx As Integer = 0 To headers.Length - 1
                            ' A row shorter than the header leaves its missing columns unread, so
                            ' cartNo and duration stay at 0 and zero.
                            If idx < fields.Length Then
                                ' Header names are matched without regard to case. Any of the
                                ' listed aliases fills the same value, and a later match
                                ' overwrites an earlier one.
                                Select Case headers(idx).ToLower
                                    Case "id", "cart", "cartno", "mediaid", "hdreference", "hdref", "harddiskreference", "cut", "cutid", "cutno"
                                        ' Val reads only the leading number, so a non-numeric cell
                                        ' gives cart 0.
                                        cartNo = CInt(Val(fields(idx).Replace("""", "")))
                                        If duration <> TimeSpan.Zero Then Exit For ' If you have both the cart number and the duration we're done
                                    Case "length", "scheduledlength", "referencelength"
                                        Try
                                            ' If parsing fails, duration stays zero.
                                            Dim lengthStr As String = fields(idx).Replace("""", "").Trim()
                                            duration = If(EncoParsers.ParseSeconds(lengthStr), TimeSpan.Parse(lengthStr))
                                        Catch ex As Exception
                                        End Try
                                        If cartNo <> 0 Then Exit For 'If you have both the cart number and duration we are done (assuming it will be after cart number in the CSV file)
                                End Select
                            End If
                        Next
                        ' The item is added even when no cart column was found, in which case
                        ' cartNo is 0.
                        AddMediaItem(cartNo, duration, silentMode)
                    End If
                End While
                parser.Close()
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingLogFileValueText, fileName), ex, silentMode)
            Return False
        End Try
        ' Every exception in the block above is reported, and this function then returns
        ' False.
        Return True
    End Function


#End Region

End Class
