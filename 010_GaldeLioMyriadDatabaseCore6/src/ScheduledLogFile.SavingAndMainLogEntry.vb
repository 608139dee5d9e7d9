' Turns a scheduled log's items into text for export, writes that text to disk, and sets up the
' log file's database context. WriteLogItemsToString picks the output by format: JSON through
' WriteLogItemsToMMLJson, pipe-separated main-log lines built one per item by the nested
' MyriadMainLogEntry, or advert-log lines for advert items only. SaveLogItemsToFile and
' SaveMediaItemsToFile add file checks and error reporting around that text, and silentMode
' decides whether message boxes appear. Every constructor with arguments leads to the
' four-argument one, which stores the station and database and reads media ranges only when a
' database is given.
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports FluentFTP
Imports Dropbox.Api
Imports GaldeLio.Directory6
Imports GaldeLio.Multimedia6

Partial Public Class ScheduledLogFile

    ''' <summary>
    ''' Both ids are set once by the full constructor; the attributes id stays 0 when no
    ''' MyriadDatabase is given.
    ''' </summary>
    Private ReadOnly _StationId As Integer = 0
    Private ReadOnly _AttributesStationId As Integer = 0

    Private ReadOnly _MediaCache As New Dictionary(Of Integer, MediaItem)
    Private _LogFileType As LogFileTypeEnum = LogFileTypeEnum.Unknown

    ''' <summary>
    ''' Both collections start empty, so an instance that loads nothing writes empty output from
    ''' every writer here.
    ''' </summary>
    Private _MediaItems As MediaItems = New MediaItems()
    Private _LogItems As LogItems = New LogItems()

    ''' <summary>
    ''' The items as a Myriad main log in JSON (what LoadMyriadMainLogJsonAsync reads). With
    ''' generaliseTimes, each item keeps only what scheduled it: its played and estimated times are
    ''' left out.
    ''' </summary>
    Private Function WriteLogItemsToMMLJson(generaliseTimes As Boolean) As StringResult
        Try
            ' ToList takes a snapshot, so the copy step below can replace the list without
            ' touching _LogItems.
            Dim items As List(Of LogItem) = _LogItems.ToList
            If generaliseTimes Then
                ' Items are deep-copied before their times are cleared, so generalising an export
                ' never alters the items held in _LogItems.
                items = items.Select(Function(li) li.DeepCopy).ToList
                For Each li In items
                    ' Date.MinValue stands for an unset time, so an item played at 10:03 is
                    ' written with the minimum date in place of its real time.
                    li.PlayedDateTime = Date.MinValue
                    li.EstimatedStartDateTimeUtc = Date.MinValue
                Next
            End If
            Return New StringResult(JsonConvert.SerializeObject(items, Formatting.Indented))
        Catch ex As Exception
            ' A serialisation failure returns an empty result that carries the exception, which
            ' callers detect through FailOrExceptionMessage.
            Return New StringResult("", ex)
        End Try
    End Function

    ''' <summary>
    ''' The items written in the given file format: a Myriad main log (pipe-separated lines, as
    ''' LoadMyriadMainLogAsync reads them), its JSON form, or a Myriad advert log (one line per
    ''' advert, at its break time). Any other format gives a failed result.
    ''' </summary>
    Public Function WriteLogItemsToString(generaliseTimes As Boolean, fileType As SaveLogFileTypeEnum) As StringResult
        Try
            ' generaliseTimes only affects the JSON format; the pipe and advert formats use each
            ' item's times as they are.
            Select Case fileType
                Case SaveLogFileTypeEnum.MyriadMainLogJson
                    Return WriteLogItemsToMMLJson(generaliseTimes)

                Case SaveLogFileTypeEnum.MyriadMainLog
                    ' Invariant culture keeps numbers and separators independent of the machine's
                    ' regional settings.
                    Using writer As New StringWriter(Globalization.CultureInfo.InvariantCulture)
                        ' No header row and a pipe delimiter give bare lines; CsvHelper writes the
                        ' entry's properties in declared order, so a droppable auto media item
                        ' with id 1234 comes out like #|1234|X|Title|Subtitle|ref|notes.
                        Dim csvConfig As New CsvHelper.Configuration.CsvConfiguration(Globalization.CultureInfo.InvariantCulture) With {
                            .HasHeaderRecord = False,
                            .Delimiter = "|"
                        }
                        Using csvWriter As New CsvHelper.CsvWriter(writer, csvConfig)
                            For Each li As LogItem In _LogItems
                                Dim entry As New MyriadMainLogEntry
                                ' An item whose type matches no branch in SetFromLogItem leaves
                                ' LineType unset and is skipped, so only lines the format can
                                ' express are written.
                                If entry.SetFromLogItem(li, _LookupMediaIdViaExternalReference) AndAlso entry.LineType > "" Then
                                    csvWriter.WriteRecord(entry)
                                    ' WriteRecord does not end the line itself; without NextRecord
                                    ' every entry would run together on one line.
                                    csvWriter.NextRecord()
                                End If
                            Next
                        End Using
                        ' The inner Using has already disposed the CsvWriter, flushing its
                        ' buffered output into writer before the text is read.
                        Return New StringResult(writer.ToString)
                    End Using

                Case SaveLogFileTypeEnum.MyriadAdvertLog
                    Dim text As New Text.StringBuilder
                    ' Only the two advert item types are written; every other item is ignored in
                    ' this format.
                    For Each li As LogItem In _LogItems.Where(Function(i) i.ItemType = MyriadItemTypes.Advert OrElse i.ItemType = MyriadItemTypes.AdvertLogItem)
                        ' The break time is the reference time on the local clock, so 14:30:00 UTC
                        ' in a UTC+1 zone gives 15:30:00.
                        Dim breakTime As String = li.ReferenceDateTimeUtc.ToLocalTime.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                        Dim mediaReference As String = If(_LookupMediaIdViaExternalReference, li.MediaExternalReference, li.MediaId.ToString(Globalization.CultureInfo.InvariantCulture))
                        ' Only the first note, of any type, is passed; when Notes is Nothing or
                        ' empty the note text passed is Nothing.
                        Dim note As ItemNote = li.Notes?.FirstOrDefault
                        text.AppendLine(Adverts.CreateMyriadAdRecFileLine(breakTime, "", mediaReference, li.ItemTitle, li.ExtSchedulerReference, li.ReferenceLength, note?.Notes, 0))
                    Next
                    Return New StringResult(text.ToString)

                Case Else
                    ' An unsupported format gives a failed result whose message names the format.
                    Return New StringResult("", String.Format(My.Resources.DatabaseResources.LogFileCouldNotBeRead0Text, fileType))
            End Select
        Catch ex As Exception
            Return New StringResult("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the JSON form to fileName after removing any file already there; callers decide
    ''' beforehand whether replacing is allowed. Each failure is reported and gives False.
    ''' </summary>
    Private Function SaveLogItemsToMMLJson(fileName As String, generaliseTimes As Boolean, silentMode As Boolean) As Boolean

        If fileName = "" Then
            MessageBox.Show(My.Resources.DatabaseResources.YouMustSpecifyLogFileToExportToText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If File.Exists(fileName) Then
            Try
                ' With DFS compatibility on, the existing file is removed through DFSDelete rather
                ' than File.Delete.
                If UseDFSCompatibility Then
                    DFSDelete(fileName)
                Else
                    File.Delete(fileName)
                End If

            Catch ex As Exception
                ReportError(String.Format(My.Resources.MediaResources.DeletingTheExistingFileValueText, fileName), ex, silentMode, False)
                Return False
            End Try
        End If

        Dim Result As StringResult = WriteLogItemsToMMLJson(generaliseTimes)

        ' A missing result, or one with a failure message, stops the save before anything is
        ' written.
        If Result Is Nothing OrElse Result.FailOrExceptionMessage > "" Then
            If Not silentMode Then
                ' Result?. guards the Nothing case, so the message box gets an empty text rather
                ' than throwing.
                MessageBox.Show(If(Result?.FailOrExceptionMessage, ""), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

            Return False
        End If

        Try
            ' File.WriteAllText writes UTF-8 without a byte order mark and replaces any file that
            ' reappeared since the delete.
            File.WriteAllText(fileName, Result.Result)

        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.SavingLogItemsToFileValueText, fileName), ex, silentMode, False)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Writes the file's log items to a file in the given format. An existing file is replaced only
    ''' with overwrite. The formats carry each item's own times, so baseDateTimeUtc (the hour the
    ''' items start in) is not written.
    ''' </summary>
    Public Function SaveLogItemsToFile(fileName As String, baseDateTimeUtc As Date, overwrite As Boolean, fileType As SaveLogFileTypeEnum, silentMode As Boolean) As Boolean
        If fileName = "" Then
            If Not silentMode Then MessageBox.Show(My.Resources.DatabaseResources.YouMustSpecifyLogFileToExportToText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        ' An existing file with overwrite False gives False with no message, even outside silent
        ' mode.
        If File.Exists(fileName) AndAlso Not overwrite Then Return False
        ' JSON is handed on with generaliseTimes False, so played and estimated times are kept in
        ' the saved file.
        If fileType = SaveLogFileTypeEnum.MyriadMainLogJson Then Return SaveLogItemsToMMLJson(fileName, False, silentMode)
        ' The text is built completely in memory first, so a build failure leaves any existing
        ' file untouched.
        Dim result As StringResult = WriteLogItemsToString(False, fileType)
        If result Is Nothing OrElse result.FailOrExceptionMessage > "" Then
            If Not silentMode Then MessageBox.Show(result?.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        Try
            File.WriteAllText(fileName, result.Result)
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.SavingLogItemsToFileValueText, fileName), ex, silentMode, False)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Leaves every field at its initial value: no database, station 0 and empty item collections.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes no progress object to the full constructor.
    ''' </summary>
    Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer, lookupMediaIdViaExternalReference As Boolean)
        Me.New(myriadDatabase, stationId, lookupMediaIdViaExternalReference, Nothing)
    End Sub

    ''' <summary>
    ''' A media list file of the station given; a database that is no MyriadDatabase reads no items.
    ''' </summary>
    Public Sub New(myriadDatabase As MyriadDatabaseBase, stationId As Integer)
        ' TryCast yields Nothing for any other database type, so the full constructor then skips
        ' the attributes lookup, the media ranges and the station settings.
        Me.New(TryCast(myriadDatabase, MyriadDatabase), stationId, False, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the media items as a media list: one media id a line, a pause as -2, the form
    ''' LoadFileAsync reads back.
    ''' </summary>
    Public Function SaveMediaItemsToFile(fileName As String, silentMode As Boolean) As Boolean
        Try
            ' WriteAllLines creates or replaces the file with no overwrite check, writing one
            ' invariant-formatted id per line.
            File.WriteAllLines(fileName, _MediaItems.Select(Function(m) m.MediaId.ToString(Globalization.CultureInfo.InvariantCulture)), Text.Encoding.Default)
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.SavingLogItemsToFileValueText, fileName), ex, silentMode, False)
            Return False
        End Try
        Return True
    End Function

    Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer, lookupMediaIdViaExternalReference As Boolean, progress As ProgressClass)
        ' Chaining to the empty constructor runs first; the field initialisers have already
        ' created the collections and cache.
        Me.New()

        _progress = progress
        ' The ReadOnly station fields can only be assigned here, inside a constructor.
        _StationId = stationId
        _MyriadDatabase = myriadDatabase

        If myriadDatabase IsNot Nothing Then
            _AttributesStationId = myriadDatabase.GetStationAttributesId(stationId)
        End If

        _LookupMediaIdViaExternalReference = lookupMediaIdViaExternalReference

        If _MyriadDatabase IsNot Nothing Then
            ' Media ranges are read once, at construction, and kept for the instance's lifetime.
            _MediaRanges = _MyriadDatabase.Media.ReadMediaRanges()
            _MyriadDatabase.GetStationSettings(stationId, True)
        End If

    End Sub

    ''' <summary>
    ''' One line of a Myriad main log as seven fields. SetFromLogItem fills it for writing, while
    ''' the Get methods decode the type and mode fields of a line read back.
    ''' </summary>
    Private Class MyriadMainLogEntry

        Public Property LineType As String
        Public Property MediaOrReference As String
        Public Property ChainTypeOrMode As String
        Public Property Information1 As String
        Public Property Information2 As String
        Public Property SchedulerReference As String
        Public Property Notes As String

        ''' <summary>
        ''' Maps the four line symbols to item types; any other symbol, including the + written for
        ''' hour starts, gives Nothing, as does a blank field.
        ''' </summary>
        Public Function GetMyriadItemType() As MyriadItemTypes?
            If String.IsNullOrWhiteSpace(Me.LineType) Then
                Return Nothing
            End If

            Select Case Me.LineType.ToUpper
                Case "#"
                    Return MyriadItemTypes.Music

                Case "$"
                    Return MyriadItemTypes.TopOfHour

                Case "*"
                    Return MyriadItemTypes.Secondary

                Case ":"
                    Return MyriadItemTypes.InLog

                Case Else
                    Return Nothing

            End Select

        End Function

        ''' <summary>
        ''' Several spellings map to each chain type, while droppability is read separately by
        ''' GetIsNotDroppable; for example FIXED gives Auto here and True there.
        ''' </summary>
        Public Function GetTypeModeAsChainType() As LogItemChainTypeEnum?
            If String.IsNullOrWhiteSpace(Me.ChainTypeOrMode) Then
                Return Nothing
            End If

            Select Case Me.ChainTypeOrMode.ToUpper

                Case "X", "OVERLAP", "N"
                    Return LogItemChainTypeEnum.Auto

                Case "#", "FIXED"
                    Return LogItemChainTypeEnum.Auto

                Case "-", "Y", "PAUSE"
                    Return LogItemChainTypeEnum.Stop

                Case "+", "CUT"
                    Return LogItemChainTypeEnum.Stop

                Case "@", "AUTOPOST", "AUTO-POST"
                    Return LogItemChainTypeEnum.Sweep

                Case Else
                    Return Nothing

            End Select

        End Function

        ''' <summary>
        ''' Reverse of the two readers: X and # split Auto by droppability, - and + split Stop the
        ''' same way, and Sweep is always @ whatever isDroppable says. Other chain types give an
        ''' empty field.
        ''' </summary>
        Private Function GetChainTypeAsTypeMode(chainType As LogItemChainTypeEnum, isDroppable As Boolean) As String

            Select Case chainType

                Case LogItemChainTypeEnum.Auto
                    If isDroppable Then
                        Return "X"
                    Else
                        Return "#"
                    End If

                Case LogItemChainTypeEnum.Stop
                    If isDroppable Then
                        Return "-"
                    Else
                        Return "+"
                    End If

                Case LogItemChainTypeEnum.Sweep
                    Return "@"
                Case Else
                    Return ""

            End Select

        End Function

        ''' <summary>
        ''' A Sweep written as @ reads back as droppable, because @ returns False here; a blank or
        ''' unknown mode is also read as droppable.
        ''' </summary>
        Public Function GetIsNotDroppable() As Boolean
            If String.IsNullOrWhiteSpace(Me.ChainTypeOrMode) Then
                Return False
            End If

            Select Case Me.ChainTypeOrMode.ToUpper

                Case "X", "OVERLAP", "N"
                    Return False

                Case "#", "FIXED"
                    Return True

                Case "-", "Y", "PAUSE"
                    Return False

                Case "+", "CUT"
                    Return True

                Case "@", "AUTOPOST", "AUTO-POST"
                    Return False

                Case Else
                    Return False

            End Select

        End Function

        ''' <summary>
        ''' Fills the fields from item and returns False only for Nothing. Types that match no
        ''' branch leave LineType unset, which the main-log writer uses to skip them.
        ''' </summary>
        Friend Function SetFromLogItem(item As LogItem, mediaAsExtReference As Boolean) As Boolean
            If item Is Nothing Then
                Return False
            End If

            With item

                Select Case .ItemType

                    Case MyriadItemTypes.HourStart
                        Dim HourStart As New ILog.HourStartItem(item)
                        With HourStart
                            LineType = "+"
                            ' Only the local hour is kept; an hour starting at 13:00 UTC in a
                            ' UTC+1 zone gives 14:00:00, with minutes and seconds always zero.
                            MediaOrReference = .HourStartDateTimeUtc.ToLocalTime.TimeOfDay.ToString("hh") & ":00:00"
                            ' The mode field is A for AutoFade and L for any other hour mode.
                            ChainTypeOrMode = If(.HourMode = DbCoreShared.QaeModeEnum.AutoFade, "A", "L")
                            Information1 = .ShowName
                            Information2 = .ShowReference
                        End With

                    Case MyriadItemTypes.TimeMarker
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' $T followed by the local minutes, seconds and milliseconds; 10:05:30.250
                        ' gives $T05:30.250, with the hour dropped.
                        Information1 = "$T" & .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay.ToString("mm\:ss\.fff")

                    Case MyriadItemTypes.VoiceLink
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        Information1 = "$V" & .ItemTitle
                        ' The AI script goes into Notes, and a non-blank script stops the general
                        ' note from replacing it below. A failure is swallowed, so the line is
                        ' still written without a script.
                        If .IsAiVoiceLink Then
                            Try
                                Dim VoiceLinkItem As New AiVoiceLinkItem(item)
                                Notes = VoiceLinkItem.GetScriptText()
                            Catch ex As Exception
                            End Try
                        End If

                    Case MyriadItemTypes.AutoHook
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' The hook settings are stored as JSON in the first information string;
                        ' unreadable JSON leaves Information1 unset while the line is still
                        ' written.
                        If .InformationString(1) > "" Then
                            Try
                                Dim HookParams As AutoHookParams = JsonConvert.DeserializeObject(Of AutoHookParams)(.InformationString(1))
                                If HookParams IsNot Nothing Then
                                    With HookParams
                                        ' $K and a space, then seven comma-separated values in the
                                        ' order shown, with a trailing space at the end.
                                        Information1 = String.Format("$K {0},{1},{2},{3},{4},{5},{6} ",
                                                                     ModGeneral.ToInvariantString(.NumberItems),
                                                                     .SelectionMode.ToString,
                                                                     ModGeneral.ToInvariantString(.StartMediaId),
                                                                     ModGeneral.ToInvariantString(.SeparatorMediaId),
                                                                     ModGeneral.ToInvariantString(.EndMediaId),
                                                                     ModGeneral.ToInvariantString(.AlternateMediaId),
                                                                     ModGeneral.ToInvariantString(.NumberHours))
                                    End With
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                    Case MyriadItemTypes.Segment
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' Segment lines use $S and a space, then the first information string,
                        ' with the item reference as the second field.
                        Information1 = "$S " & .InformationString(1)
                        Information2 = .ItemReference

                    Case MyriadItemTypes.Note
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' Only the first General note is used; with none, the field is empty.
                        Dim NoteItem As ItemNote = .Notes.FirstOrDefault(Function(i) i.NoteType = NoteType.NotesTypeEnum.General)
                        If NoteItem Is Nothing Then
                            Information1 = ""
                        Else
                            Dim NoteText As String = NoteItem.Notes
                            ' Every line-break style is turned into LF, so the split on vbLf below
                            ' finds each break.
                            NoteText = Replace(NoteText, vbCrLf, vbLf)
                            NoteText = Replace(NoteText, vbCr, vbLf)
                            ' Longer notes are cut to 250 characters plus three dots, so a
                            ' 300-character note becomes 253 characters.
                            If Len(NoteText) > 254 Then
                                NoteText = Left(NoteText, 250) & "..."
                            End If
                            Information1 = ModGeneral.ParseLine(NoteText, 1, vbLf, 0, True, True)
                        End If

                    Case MyriadItemTypes.SoftTime
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' Soft time uses $S and the local minutes, seconds and milliseconds,
                        ' followed by a space and the first information value only when that value
                        ' is above zero.
                        Information1 = "$S" & .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay.ToString("mm\:ss\.fff")
                        If .Information(1) > 0 Then
                            Information1 = Information1 & " " & ModGeneral.ToInvariantString(.Information(1))
                        End If

                    Case MyriadItemTypes.RelativeTime
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        Information1 = "$R" & .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay.ToString("mm\:ss\.fff")

                    Case MyriadItemTypes.Hardware
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        Dim Command As String = ""
                        Dim Description As String = String.Format("Line {0}", .Information(1))
                        Select Case .Information(2)
                            Case 0
                                Command &= "$HC"
                                Description = Description & " " & My.Resources.GeneralResources.OffText
                            Case 1
                                Command &= "$HS"
                                Description = Description & " " & My.Resources.GeneralResources.OnText
                            Case 2
                                Command &= "$HF"
                                Description = Description & " " & My.Resources.GeneralResources.FlashText
                            Case 3
                                Command &= "$HP"
                                Description = Description & " " & My.Resources.GeneralResources.PulseText
                        End Select
                        Command &= .Information(1).ToString("000")
                        Information1 = Command & " " & Description

                    Case MyriadItemTypes.Secondary
                        LineType = "*"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        ' Secondary lines keep only the local minutes and seconds of the reference
                        ' time.
                        Information1 = .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay.ToString("mm\:ss")

                    Case MyriadItemTypes.Gpo
                        LineType = ":"
                        ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                        Dim GpoCommand As String = "$G"
                        ' The GPO number is zero-padded to three digits, so output 7 gives $G007.
                        GpoCommand &= .Information(1).ToString("000")
                        Information1 = GpoCommand

                    Case Else
                        ' A top-of-hour item becomes a $ line only when its status is Bad;
                        ' otherwise it falls through to the media check.
                        If .ItemType = MyriadItemTypes.TopOfHour AndAlso .ItemStatus = LogItemStatusEnum.Bad Then
                            LineType = "$"
                            ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                            Information1 = .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay.ToString("mm\:ss")

                        ElseIf MediaEngCoreShared.IsMyriadTypeMediaItem(.ItemType, False) Then
                            ' Media lines carry either the media id or the media's external
                            ' reference, chosen by mediaAsExtReference.
                            LineType = "#"
                            Dim Reference As String
                            If Not mediaAsExtReference Then
                                Reference = .MediaId.ToString
                            Else
                                Reference = .MediaItem?.ExternalReference
                            End If
                            ' A missing external reference or media item gives an empty field
                            ' rather than Nothing.
                            If Reference Is Nothing Then
                                Reference = ""
                            End If
                            MediaOrReference = Reference
                            ChainTypeOrMode = GetChainTypeAsTypeMode(.ChainType, .IsDroppable)
                            Information1 = .ItemTitle
                            Information2 = .ItemSubTitle
                        End If

                End Select

                ' The scheduler reference is set for every item type, including those that end up
                ' skipped.
                SchedulerReference = .ExtSchedulerReference

                ' The first General note is URL-encoded so that pipes and line breaks cannot split
                ' the record; a|b becomes a%7Cb.
                If String.IsNullOrWhiteSpace(Notes) Then
                    Dim FirstNote As ItemNote = .Notes.FirstOrDefault(Function(n) n.NoteType = NoteType.NotesTypeEnum.General)
                    If FirstNote IsNot Nothing Then
                        Notes = System.Net.WebUtility.UrlEncode(FirstNote.Notes)
                    End If
                End If

            End With

            Return True

        End Function

    End Class

End Class
