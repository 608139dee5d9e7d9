' Loads a schedule log from a file into this ScheduledLogFile by first classifying the file and
' then handing it to the reader for that format. LoadFileAsync is the single entry point:
' GetLogFileType picks the format, and the XML branches reuse the XDocument it leaves behind
' instead of reading the file again. On success each branch records the detected format in
' _LogFileType, and most failures reset it to Unknown. The specificLogItems value travels on as a
' number of seconds, so the default of -1 becomes a negative TimeSpan, which LoadAdvertLogAsync
' reads as no hour filter. Formats without a branch of their own are read as plain lists of media
' ids, one per line.
Imports System.Collections.Concurrent
Imports System.Data.Common
Imports System.IO
Imports System.Threading.Tasks
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports System.Data.SqlClient

Partial Public Class ScheduledLogFile


    ''' <summary>
    ''' Returns True only when the reader for the detected format reports success; an Unknown format
    ''' returns False at once, before any reader runs or _LogFileType is touched.
    ''' </summary>
    Public Async Function LoadFileAsync(fileName As String, baseDateTimeLocal As Date, silentMode As Boolean, Optional currentOrNext As LoadPeriodEnum = LoadPeriodEnum.Query, Optional specificLogItems As Single = -1) As Task(Of Boolean)

        Dim logFileType As LogFileTypeEnum
        Dim xDocument As XDocument = Nothing

        ' When xDocument is not Nothing after this call, the XML branches below use it as is and
        ' skip opening the file.
        logFileType = GetLogFileType(fileName, xDocument)
        If logFileType = LogFileTypeEnum.Unknown Then Return False

        Select Case logFileType
            Case LogFileTypeEnum.MyBroadcasterLogCsv, LogFileTypeEnum.MyriadCsv
                If LoadCSV(fileName, silentMode) Then
                    _LogFileType = logFileType
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.MyriadMainLogV1
                ' The Single is turned into seconds, e.g. 3600 becomes a one-hour span and the
                ' default -1 a negative span.
                If Await LoadMyriadMainLogAsync(fileName, baseDateTimeLocal, silentMode, currentOrNext, TimeSpan.FromSeconds(specificLogItems)) Then
                    _LogFileType = LogFileTypeEnum.MyriadMainLogV1
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.MyriadMainLogV2
                If Await LoadMyriadMainLogJsonAsync(fileName, baseDateTimeLocal, silentMode, currentOrNext, TimeSpan.FromSeconds(specificLogItems)) Then
                    _LogFileType = LogFileTypeEnum.MyriadMainLogV2
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.P1MusicLog
                If Await LoadP1MusicLogAsync(fileName, silentMode, currentOrNext, TimeSpan.FromSeconds(specificLogItems)) Then
                    _LogFileType = LogFileTypeEnum.P1MusicLog
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.MyriadMainLogXML, LogFileTypeEnum.MyriadMainLogXMLPreviewUnscheduled

                ' Only when no parsed document came back is the file opened and parsed here.
                If xDocument Is Nothing Then
                    Try
                        'cannot read opened file so cannot use the file already read in the filecache. Open file stream with 'File.Open' instead
                        'https://stackoverflow.com/questions/1065236/file-open-vs-filestream-when-reading-a-file-with-c-sharp
                        'https://docs.microsoft.com/en-us/dotnet/api/system.io.file.open?view=netframework-4.8#system-io-file-open(system-string-system-io-filemode-system-io-fileaccess-system-io-fileshare)
                        Using fileStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.Read Or FileShare.Write Or FileShare.Delete)
                            ' The sharing flags let the open succeed while another process still
                            ' has the file open for writing or deleting.
                            xDocument = XDocument.Load(fileStream)
                            fileStream.Close()
                        End Using

                        If xDocument Is Nothing Then Return False
                    Catch ex As Exception
                        ' Any open or parse error, such as malformed XML, ends the load with
                        ' False.
                        Return False
                    End Try
                End If

                ' A document with no nodes at all is refused before any log content is read.
                If xDocument.FirstNode Is Nothing Then Return False

                ' This reader gets the time span and file name, but not the base date or the load
                ' period.
                If Await LoadLogXMLAsync(xDocument, fileName, TimeSpan.FromSeconds(specificLogItems), silentMode) Then
                    _LogFileType = logFileType
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.MyBroadcasterLogRCSXML

                If xDocument Is Nothing Then
                    Try
                        'cannot read opened file so cannot use the file already read in the filecache. Open file stream with 'File.Open' instead
                        'https://stackoverflow.com/questions/1065236/file-open-vs-filestream-when-reading-a-file-with-c-sharp
                        'https://docs.microsoft.com/en-us/dotnet/api/system.io.file.open?view=netframework-4.8#system-io-file-open(system-string-system-io-filemode-system-io-fileaccess-system-io-fileshare)
                        Using fileStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.Read Or FileShare.Write Or FileShare.Delete)
                            xDocument = XDocument.Load(fileStream)
                            fileStream.Close()
                        End Using

                        ' Unlike the branch above, every failure in the RCS branch resets
                        ' _LogFileType to Unknown.
                        If xDocument Is Nothing Then
                            _LogFileType = LogFileTypeEnum.Unknown
                            Return False
                        End If
                    Catch ex As Exception
                        _LogFileType = LogFileTypeEnum.Unknown
                        Return False
                    End Try
                End If

                If xDocument.FirstNode Is Nothing Then
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

                ' LoadLogRCSXML returns False in every case, so this branch always ends with
                ' _LogFileType set to Unknown.
                If LoadLogRCSXML(xDocument, fileName, silentMode) Then
                    _LogFileType = LogFileTypeEnum.MyBroadcasterLogRCSXML
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.AdvertLog

                If Await LoadAdvertLogAsync(fileName, silentMode, currentOrNext, TimeSpan.FromSeconds(specificLogItems)) Then
                    _LogFileType = LogFileTypeEnum.AdvertLog
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.MusicLog

                If Await LoadMusicLogAsync(fileName, silentMode, currentOrNext, TimeSpan.FromSeconds(specificLogItems)) Then
                    _LogFileType = LogFileTypeEnum.MusicLog
                    Return True
                Else
                    _LogFileType = LogFileTypeEnum.Unknown
                    Return False
                End If

            Case LogFileTypeEnum.ArchiveMyBroadcaster

            Case Else

                ' Treats the file as a plain drop list with one media id per line, reported
                ' through ProgressEvent as it is read.
                Try
                    Dim periodEntered As Boolean = False
                    ' Encoding.Default is only the fallback; a byte order mark at the start of the
                    ' file picks the encoding instead.
                    Using streamReader As New StreamReader(fileName, System.Text.Encoding.Default, True)

                        Dim previousPercentage As Integer
                        Dim percentage As Integer
                        Do While streamReader.Peek() >= 0
                            Dim lineIn As String = streamReader.ReadLine

                            ' The base stream position runs ahead of the lines returned because
                            ' the reader buffers, so the figure moves in jumps; e.g. position 512
                            ' of 2048 gives 25.
                            percentage = 100 * (streamReader.BaseStream.Position / streamReader.BaseStream.Length)
                            ' The event is raised only when the whole-number percentage changes,
                            ' not once per line.
                            If percentage <> previousPercentage Then
                                previousPercentage = percentage
                                RaiseEvent ProgressEvent(percentage)
                            End If

                            ' Lines starting with # are passed on unparsed; the others keep one
                            ' field, chosen by whether the line is quoted, comma separated or
                            ' space separated.
                            If Left(lineIn, 1) <> "#" Then
                                If lineIn.IndexOf("<PAUSE>", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                    lineIn = ElementTypeEnum.Pause
                                End If
                                If Left(lineIn, 1) = """" Then
                                    lineIn = ParseLine(lineIn, 2, """", 0, True, True)
                                ElseIf lineIn.IndexOf(",") >= 0 Then
                                    lineIn = ParseLine(lineIn, 1, ",", 0, True, True)
                                Else
                                    lineIn = ParseLine(lineIn, 1, " ", 0, True, True)
                                End If
                            End If


                            ' Val reads only the leading number, so "1234 Title" gives 1234 and
                            ' text without a leading number gives 0.
                            If AddMediaItem(Val(lineIn), TimeSpan.Zero, silentMode) Then periodEntered = True

                        Loop

                        streamReader.Close()
                    End Using


                    ' One accepted line is enough for the whole file to count as a drop list.
                    If periodEntered Then
                        _LogFileType = LogFileTypeEnum.MyriadMusicMixDropList
                        Return True
                    Else
                        _LogFileType = LogFileTypeEnum.Unknown
                        Return False
                    End If
                Catch ex As Exception
                    ' Any read error is reported through ReportError, which receives silentMode,
                    ' and the load returns False.
                    ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromFileValueText, fileName), ex, silentMode, False)
                    Return False
                End Try

        End Select

    End Function



    ''' <summary>
    ''' Reads an advert (break) log: each line that Adverts.GetLogFileItemAsync understands becomes an
    ''' advert item whose ReferenceDateTimeUtc holds only the break time (the caller adds the date).
    ''' With a specific hour (or the current or next one), only the breaks within that hour are read.
    ''' </summary>
    Private Async Function LoadAdvertLogAsync(fileName As String, silentMode As Boolean, currentOrNext As LoadPeriodEnum, specificHour As TimeSpan) As Task(Of Boolean)
        ' Current uses the local hour now; NextItems wraps past midnight, e.g. at 23:40 the Mod 24
        ' gives 0:00. SpecificHour and SpecificTime keep the span passed in; every other period
        ' becomes -1 second, meaning no filter.
        Select Case currentOrNext
            Case LoadPeriodEnum.Current
                specificHour = New TimeSpan(Now.Hour, 0, 0)
            Case LoadPeriodEnum.NextItems
                specificHour = New TimeSpan((Now.Hour + 1) Mod 24, 0, 0)
            Case LoadPeriodEnum.SpecificHour, LoadPeriodEnum.SpecificTime
            Case Else
                specificHour = TimeSpan.FromSeconds(-1)
        End Select
        Try
            Dim anyAdded As Boolean = False
            ' Running total for relative times; only cumulative lines move it, so an absolute line
            ' does not reset it. Two lines of +0:02:00 and +0:03:00 give 0:02 and 0:05.
            Dim cumulativeTime As TimeSpan = TimeSpan.Zero
            ' The whole file is read into memory before any line is parsed.
            For Each logFileLine In File.ReadAllLines(fileName, System.Text.Encoding.Default)
                If String.IsNullOrWhiteSpace(logFileLine) Then Continue For
                Dim advert = Await Adverts.GetLogFileItemAsync(logFileLine, _MyriadDatabase, _LookupMediaIdViaExternalReference)
                ' A line whose time is relative runs on from the one before it.
                Dim referenceTime As TimeSpan = If(advert.IsReferenceTimeCumulative, cumulativeTime + advert.ReferenceTime, advert.ReferenceTime)
                If advert.IsReferenceTimeCumulative Then cumulativeTime = referenceTime
                ' Skips lines whose time comes out negative and lines that name no media id,
                ' external reference or title.
                If referenceTime < TimeSpan.Zero OrElse (advert.MediaId <= 0 AndAlso String.IsNullOrWhiteSpace(advert.MediaExternalReference) AndAlso String.IsNullOrWhiteSpace(advert.AdvertTitle)) Then Continue For
                ' The time is cut down to its whole hour, e.g. 14:35 gives 14:00 and matches a
                ' filter of 14:00; a time of 25:10 gives 25:00 and can never match Current or
                ' NextItems.
                If specificHour >= TimeSpan.Zero AndAlso TimeSpan.FromHours(Math.Floor(referenceTime.TotalHours)) <> specificHour Then Continue For
                ' Adding the time to Date.MinValue keeps only the time of day; an item without a
                ' media id is marked PendingMedia rather than dropped.
                Dim li As New LogItem With {
                    .ItemType = MyriadItemTypes.Advert,
                    .MediaId = advert.MediaId,
                    .MediaExternalReference = advert.MediaExternalReference,
                    .ItemTitle = advert.AdvertTitle,
                    .ForceItemSubTitle = advert.AdvertSubTitle,
                    .ReferenceLength = advert.ReferenceLength,
                    .ReferenceDateTimeUtc = Date.MinValue.Add(referenceTime),
                    .ExtSchedulerReference = advert.SchedulerReference,
                    .ItemStatus = If(advert.MediaId > 0, LogItemStatusEnum.Good, LogItemStatusEnum.PendingMedia)}
                ' A note is added only when Notes has text; in VB a Nothing string compares equal
                ' to "" and is skipped as well.
                If advert.Notes > "" Then li.Notes.Add(New ItemNote(advert.Notes, NoteType.NotesTypeEnum.General))
                If AddLogItem(li, advert.MediaId > 0, True, silentMode) Then anyAdded = True
            Next
            ' A file whose lines are all blank, skipped or outside the hour returns False.
            Return anyAdded
        Catch ex As Exception
            ' An exception from any line, including from GetLogFileItemAsync, stops the read;
            ' items added before it are not removed here.
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingLogFileValueText, fileName), ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RCS XML logs are not read: the layout of such a file is not known here, so the load is refused.
    ''' </summary>
    Private Function LoadLogRCSXML(xDocument As XDocument, fileName As String, silentMode As Boolean) As Boolean
        ' The message box is shown only when silentMode is off; the load is refused either way.
        If Not silentMode Then Windows.MessageBox.Show(String.Format(My.Resources.DatabaseResources.LogFileCouldNotBeRead0Text, fileName), GetApplicationTitle(), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Return False
    End Function

End Class
