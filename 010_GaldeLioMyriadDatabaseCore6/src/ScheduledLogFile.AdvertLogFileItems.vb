' Turns one line of an advert log file into an AdvertLogFileItemStructure. It tests the line
' against four fixed layouts in turn, and the first match wins; any other line is passed to
' ConvertLineToNewFormat and then read by the Adverts helper methods. In every branch the external
' reference is either resolved through database.Media when lookupMediaIdViaExternalReference is
' set, which also keeps the reference text, or parsed directly as the media id. A time or length
' that fails to parse leaves zero, except the first layout's time, which becomes minus one second.
Imports System.Text.RegularExpressions

Partial Public Class ScheduledLogFile

    Partial Public Class Adverts
        ''' <summary>
        ''' Holds one parsed line. Only the pipe and tab layouts set IsReferenceTimeCumulative, so
        ''' it stays False for the others. MediaExternalReference is filled only when the database
        ''' lookup is used.
        ''' </summary>
        Public Structure AdvertLogFileItemStructure
            Dim Position As Double
            Dim ReferenceTime As TimeSpan
            Dim TxChain As String
            Dim MediaId As Integer
            Dim MediaExternalReference As String
            Dim AdvertTitle As String
            Dim AdvertSubTitle As String
            Dim ReferenceLength As TimeSpan
            Dim SchedulerReference As String
            Dim Notes As String
            Dim IsReferenceTimeCumulative As Boolean
        End Structure

        ''' <summary>
        ''' Awaits only the database lookup. The other steps are plain string slicing, so the order
        ''' of the layout tests decides how an ambiguous line is read.
        ''' </summary>
        Public Shared Async Function GetLogFileItemAsync(logFileLine As String, database As MyriadDatabase, lookupMediaIdViaExternalReference As Boolean) As Task(Of AdvertLogFileItemStructure)
            Dim Item As New AdvertLogFileItemStructure

            ' Fixed-width layout: at least 80 characters, a leading "##:##:## " time, and a
            ' non-blank character at column 80, where the length begins.
            If logFileLine.Length >= 80 AndAlso (logFileLine Like "##[:]##[:]##[ ]*" And logFileLine(79) > " ") Then
                ' full new format
                Item.Position = 0
                Try
                    Item.ReferenceTime = TimeSpan.Parse(logFileLine.Substring(0, 8))
                Catch exception As Exception
                    ' Minus one second marks an unreadable time, so it can be told apart from a
                    ' real midnight.
                    Item.ReferenceTime = TimeSpan.FromSeconds(-1)
                End Try
                ' Columns 71 to 78 hold the external reference. When they are all blank, MediaId
                ' keeps its default of zero.
                Dim extRef = logFileLine.Substring(70, 8)
                If Not String.IsNullOrWhiteSpace(extRef) Then
                    Dim mediaId = 0
                    If lookupMediaIdViaExternalReference Then
                        mediaId = Await database.Media.FindMediaIdByExternalReferenceAsync(extRef, True)
                        Item.MediaExternalReference = extRef
                    Else
                        ' Non-digits become spaces before parsing. For example, "AB001234" becomes
                        ' "  001234" and parses as 1234, but "12AB34" becomes "12  34", which
                        ' fails and leaves 0.
                        extRef = Regex.Replace(extRef, "[^\d]", " ")
                        Call Int32.TryParse(extRef, mediaId)
                    End If
                    Item.MediaId = mediaId
                End If
                Item.AdvertTitle = logFileLine.Substring(9, 30).Trim
                Item.AdvertSubTitle = logFileLine.Substring(39, 30).Trim()
                Try
                    ' The three padding spaces keep Substring(79, 3) in range for 80- and
                    ' 81-character lines. Val reads the leading number, so "30 " gives 30 seconds.
                    Item.ReferenceLength = TimeSpan.FromSeconds(Val((logFileLine & "   ").Substring(79, 3)))
                Catch exception As Exception
                    Item.ReferenceLength = TimeSpan.Zero
                End Try
                Item.Notes = ""
                Item.TxChain = ""
                Item.SchedulerReference = ""

            ElseIf Left(logFileLine, 1) = "|" AndAlso logFileLine.Split("|").Count = 8 Then
                ' | 1 | 00:26:02 | 000536 | 00:01:00 | | GT ADTS x6 .|..|...|##C.|..O|

                Dim vals As String() = logFileLine.Split("|")
                ' Eight parts from Split means seven pipes. vals(0) is the empty text before the
                ' first pipe, vals(2) is the time, vals(3) is the reference and vals(4) is the
                ' length.
                Dim time As TimeSpan
                Call TimeSpan.TryParse(vals(2), time)
                Item.ReferenceTime = time
                Dim length As TimeSpan
                ' A length of minutes and seconds gains an hours part, so "01:00" becomes
                ' "00:01:00", one minute. A failed parse leaves zero.
                Dim lengthText As String = vals(4).Trim()
                If lengthText.Split(":"c).Length = 2 Then lengthText = "00:" & lengthText
                Call TimeSpan.TryParse(lengthText, length)
                Item.ReferenceLength = length
                ' A field made only of spaces passes this test but is then dropped by
                ' IsNullOrWhiteSpace.
                If vals(3) > "" Then
                    Dim extRef As String = vals(3)
                    If Not String.IsNullOrWhiteSpace(extRef) Then
                        Dim mediaId = 0
                        If lookupMediaIdViaExternalReference Then
                            mediaId = Await database.Media.FindMediaIdByExternalReferenceAsync(extRef, True)
                            Item.MediaExternalReference = extRef
                        Else
                            extRef = Regex.Replace(extRef, "[^\d]", " ")
                            Call Int32.TryParse(extRef, mediaId)
                        End If
                        Item.MediaId = mediaId
                    End If
                End If
                ' The title is taken untrimmed, with any spaces next to the pipes.
                Item.AdvertTitle = vals(6)
                Item.AdvertSubTitle = ""
                Item.Notes = ""
                Item.TxChain = ""
                Item.SchedulerReference = ""
                Item.IsReferenceTimeCumulative = True

            ElseIf logFileLine > "" AndAlso logFileLine.IndexOf(vbTab) >= 0 AndAlso logFileLine.Split(vbTab).Count >= 5 Then
                ' Tab layout: field 0 is the time, field 1 the reference, field 3 the scheduler
                ' reference and field 4 the length in seconds.
                Dim vals As String() = logFileLine.Split(vbTab)
                Dim time As TimeSpan
                Call TimeSpan.TryParse(vals(0), time)
                Item.ReferenceTime = time
                ' Val returns 0 for non-numeric text, so "abc" gives a zero length and "45" gives
                ' 45 seconds.
                Dim length As TimeSpan = TimeSpan.FromSeconds(Val(vals(4)))
                Item.ReferenceLength = length
                Dim mediaId = 0
                If vals(1) > "" Then
                    Dim extRef As String = vals(1)
                    If lookupMediaIdViaExternalReference Then
                        mediaId = Await database.Media.FindMediaIdByExternalReferenceAsync(extRef, True)
                        Item.MediaExternalReference = extRef
                    Else
                        ' Non-digits are not stripped here, so a reference such as "A123" leaves
                        ' MediaId at 0.
                        Call Int32.TryParse(extRef, mediaId)
                    End If
                    ' The reference itself becomes the title. When field 1 is empty, the title
                    ' stays unset.
                    Item.AdvertTitle = extRef
                End If
                Item.MediaId = mediaId
                Item.AdvertSubTitle = ""
                Item.Notes = ""
                Item.TxChain = ""
                Item.SchedulerReference = vals(3)
                Item.IsReferenceTimeCumulative = True

            ElseIf logFileLine.Length >= 73 AndAlso
                Mid$(logFileLine, 9, 1) = " " AndAlso
                Mid$(logFileLine, 15, 1) = " " AndAlso
                Mid$(logFileLine, 26, 1) = " " AndAlso
                Mid$(logFileLine, 43, 1) = " " AndAlso
                Mid$(logFileLine, 44, 2).Trim > "" Then
                ' apst 1/1/2012
                ' Note that this code is not used for APST itself as the line is over-ridden
                Dim time As TimeSpan
                ' Mid$ is one-based: columns 1 to 8 hold the time, 10 to 14 the length, 16 to 25
                ' the reference and 44 to 73 the title.
                Call TimeSpan.TryParse(Mid$(logFileLine, 1, 8), time)
                Item.ReferenceTime = time
                Dim length As TimeSpan
                ' "02:30" gives two minutes thirty seconds. Minutes above 59 fail the exact format
                ' and leave zero.
                Call TimeSpan.TryParseExact(Mid$(logFileLine, 10, 5), "mm\:ss", Globalization.CultureInfo.InvariantCulture, length)
                Item.ReferenceLength = length
                Dim mediaId = 0
                Dim extRef As String = Mid$(logFileLine, 16, 10).Trim
                If extRef > "" Then
                    If lookupMediaIdViaExternalReference Then
                        mediaId = Await database.Media.FindMediaIdByExternalReferenceAsync(extRef, True)
                        Item.MediaExternalReference = extRef
                    Else
                        Int32.TryParse(extRef, mediaId)
                    End If
                End If
                Item.MediaId = mediaId
                Item.AdvertTitle = Mid$(logFileLine, 44, 30).Trim
                ' This layout leaves SchedulerReference and AdvertSubTitle unset rather than
                ' empty.
                Item.Notes = ""
                Item.TxChain = ""

            Else
                ' The line is rewritten before any field is read, so every helper below works on
                ' the converted text.
                logFileLine = ScheduledLogFile.Adverts.ConvertLineToNewFormat(logFileLine)
                Item.Position = 0
                Item.ReferenceTime = ScheduledLogFile.Adverts.GetReferenceTimeFromLine(logFileLine)
                Item.TxChain = ScheduledLogFile.Adverts.GetTXChainCodeFromLine(logFileLine)
                Dim mediaIdString As String = ScheduledLogFile.Adverts.GetMediaIdStringFromLine(logFileLine)
                Dim mediaId = 0
                If mediaIdString > "" Then
                    If lookupMediaIdViaExternalReference Then
                        mediaId = Await database.Media.FindMediaIdByExternalReferenceAsync(mediaIdString, True)
                        Item.MediaExternalReference = mediaIdString
                    Else
                        ' The helper's media id text is parsed as it stands. Unparseable text
                        ' leaves 0.
                        Call Int32.TryParse(mediaIdString, mediaId)
                    End If
                End If
                Item.MediaId = mediaId
                Item.AdvertTitle = ScheduledLogFile.Adverts.GetDescriptionFromLine(logFileLine)
                Item.ReferenceLength = ScheduledLogFile.Adverts.GetLengthFromLine(logFileLine)
                Item.SchedulerReference = ScheduledLogFile.Adverts.GetSchedulerReferenceFromLine(logFileLine)
                Item.Notes = ScheduledLogFile.Adverts.GetNotesFromLine(logFileLine)

            End If

            ' Fields that a branch did not assign keep their structure defaults.
            Return Item
        End Function

    End Class

End Class
