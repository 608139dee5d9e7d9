' Stores scheduled Myriad tasks in the [dbo].[MyriadTasks] table and expands placeholder tokens in
' task strings. Reads go through FillMyriadTaskInfoFromReader, which turns each row into a
' MyriadTaskInfo, decrypts HTTP request passwords and marks stored dates as UTC.
' WriteMyriadTaskAsync does the reverse: it encrypts those passwords and tries an UPDATE before
' falling back to an INSERT. SetTaskStatusAsync changes only the run-state columns and can raise
' started, finished or failed notifications, while DeleteMyriadTaskAsync also removes the task's
' notification subscriptions. GetTaskStringReplacements lists the tokens ProcessTaskString
' replaces, so the two are changed together. Each method that runs SQL opens its own connection
' from the MyriadDatabase given to the constructor and catches exceptions into its result object.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.Common6.BooleanResult
Imports GaldeLio.Common6.IntegerResult
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.HardCoreClient6.___BRDebug
Imports Newtonsoft.Json

Namespace MyriadTasks
Public Class MyriadTaskStorage
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' In this class the event is raised only by the MyriadDatabase setter; the constructor assigns
    ''' the field directly and raises nothing.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected Friend, so derived classes and other code in the same assembly can raise the event
    ''' for any property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Source of every connection opened here; the query methods read this field directly rather
    ''' than going through the property, so replacing the database affects all later calls.
    ''' </summary>
    Private _MyriadDatabase As MyriadDatabase

    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' While the field is still Nothing the assignment and notification always happen, even
            ' when value is also Nothing; after that, Equals decides whether anything changed.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged(NameOf(MyriadDatabase))
            End If
        End Set
    End Property

    Public Sub New(ByVal database As MyriadDatabase)
        _MyriadDatabase = database
    End Sub

    ''' <summary>
    ''' Builds a MyriadTaskInfo from the reader's current row, so the caller must already have
    ''' advanced the reader with ReadAsync. Each column goes through SafeItem with a default
    ''' argument of the property's type, such as 0 for Reference, True for IsEnabled and Nothing for
    ''' the string columns.
    ''' </summary>
    Private Function FillMyriadTaskInfoFromReader(ByVal reader As SqlDataReader) As MyriadTaskInfo
        ' The params column is named by a literal because its property is ParamsString. The other
        ' columns use NameOf, so renaming one of those properties also changes the column name
        ' that is read.
        Dim ret = New MyriadTaskInfo With {
            .Reference = SafeItem(reader, NameOf(MyriadTaskInfo.Reference), 0),
            .Guid = SafeItem(reader, NameOf(MyriadTaskInfo.Guid), Guid.Empty),
            .LocationId = SafeItem(reader, NameOf(MyriadTaskInfo.LocationId), 0),
            .IsEnabled = SafeItem(reader, NameOf(MyriadTaskInfo.IsEnabled), True),
            .CreatorContactReference = SafeItem(reader, NameOf(MyriadTaskInfo.CreatorContactReference), 0),
            .Title = SafeItem(reader, NameOf(MyriadTaskInfo.Title), ""),
            .SubTitle = SafeItem(reader, NameOf(MyriadTaskInfo.SubTitle), ""),
            .ParamsString = SafeItem(reader, "params", DirectCast(Nothing, String)),
            .TaskType = SafeItem(reader, NameOf(MyriadTaskInfo.TaskType), DirectCast(Nothing, String)),
            .SchedulePattern = SafeItem(reader, NameOf(MyriadTaskInfo.SchedulePattern), DirectCast(Nothing, String)),
            .RunAtStartup = SafeItem(reader, NameOf(MyriadTaskInfo.RunAtStartup), False)
        }
        ' WriteMyriadTaskAsync stores HTTP request task params with their passwords encrypted.
        ' Here they are deserialised, decrypted and serialised back, so callers receive a
        ' ParamsString with plain passwords. Any exception in that round trip is swallowed, and
        ' the string keeps the value it had when read.
        If ret.TaskType.Equals(NameOf(HttpRequestMyriadTask)) Then
            Try
                Dim httpParams = JsonConvert.DeserializeObject(Of HttpRequestMyriadTask.HttpRequestTaskParams)(ret.ParamsString)
                If httpParams IsNot Nothing Then
                    httpParams.DecryptPasswords()
                    ret.ParamsString = JsonConvert.SerializeObject(httpParams)
                End If
            Catch ex As Exception
            End Try
        End If
        ' A station is optional. Only values of 0 or more are copied, so the -1 default or any
        ' negative value leaves ret.StationId unset.
        Dim stationReference As Integer? = SafeItem(reader, NameOf(MyriadTaskInfo.StationId), -1)
        If stationReference >= 0 Then ret.StationId = CInt(stationReference)

        ' store UTC dates as UTC
        Dim createdDate = SafeItem(reader, "CreatedDateUtc", CDate(Nothing))
        ' CDate(Nothing) is Date.MinValue, so the > Nothing test copies only real dates.
        ' SpecifyKind keeps the ticks exactly as stored and only marks them as UTC; it does not
        ' convert them.
        If createdDate > Nothing Then ret.CreatedDateTimeUtc = Date.SpecifyKind(createdDate, DateTimeKind.Utc)
        Dim startedDateUtc = SafeItem(reader, "StartedDateUtc", CDate(Nothing))
        If startedDateUtc > Nothing Then ret.StartedDateTimeUtc = Date.SpecifyKind(startedDateUtc, DateTimeKind.Utc)
        Dim completedDateUtc = SafeItem(reader, "CompletedDateUtc", CDate(Nothing))
        If completedDateUtc > Nothing Then ret.CompletedDateTimeUtc = Date.SpecifyKind(completedDateUtc, DateTimeKind.Utc)

        Dim lastModifiedDateUtc = SafeItem(reader, "LastModifiedDateUtc", CDate(Nothing))
        If lastModifiedDateUtc > Nothing Then ret.LastModifiedDateTimeUtc = Date.SpecifyKind(lastModifiedDateUtc, DateTimeKind.Utc)


        ' A row without a status comes back as Created.
        ret.LastStatus = SafeItem(reader, NameOf(MyriadTaskInfo.LastStatus), MyriadTaskBase.TaskStatusEnum.Created)
        ret.LastResult = SafeItem(reader, NameOf(MyriadTaskInfo.LastResult), DirectCast(Nothing, String))
        ' LastRunId is first read as a string with a Nothing default, so a null column can be told
        ' apart from 0. Only when a value is present is it read again as an integer, and rows
        ' without a run id leave LastRunId as Nothing.
        If SafeItem(reader, NameOf(MyriadTaskInfo.LastRunId), DirectCast(Nothing, String)) IsNot Nothing Then
            ret.LastRunId = SafeItem(reader, NameOf(MyriadTaskInfo.LastRunId), 0)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Filters for ReadAllMyriadTasksAsync, where Nothing in either nullable property means that
    ''' column is not filtered. IncludeAnyLocation adds rows with LocationId 0, but it only takes
    ''' effect when IsEnabled or LocationId is also set.
    ''' </summary>
    Public Class ReadAllTaskParams
        Public Property IsEnabled As Boolean?
        Public Property LocationId As Integer?
        Public Property IncludeAnyLocation As Boolean
    End Class

    ''' <summary>
    ''' Values for SetTaskStatusAsync. A property left Nothing, or a blank LastResult, leaves its
    ''' column unchanged. LastRunId has no constructor argument and has to be set as a property.
    ''' </summary>
    Public Class SetStatusParams
        Public Sub New()
        End Sub

        Public Sub New(startedDateUtc As Date?, completedDateUtc As Date?, lastStatus As MyriadTaskBase.TaskStatusEnum?, lastResult As String)
            Me.StartedDateUtc = startedDateUtc
            Me.CompletedDateUtc = completedDateUtc
            Me.LastStatus = lastStatus
            Me.LastResult = lastResult
        End Sub

        Public Property StartedDateUtc As Date?
        Public Property CompletedDateUtc As Date?
        Public Property LastStatus As MyriadTaskBase.TaskStatusEnum?
        Public Property LastResult As String
        Public Property LastRunId As Integer?
    End Class

    ''' <summary>
    ''' Chooses which optional token groups GetTaskStringReplacements adds; with all three False the
    ''' list holds only the current-date tokens and the computer name.
    ''' </summary>
    Public Class GetTaskStringReplacementsParams
        Public Property IncludeLogTime As Boolean
        Public Property IncludeFilename As Boolean
        Public Property IncludeMedia As Boolean
    End Class
    ''' <summary>
    ''' Returns display name and token pairs: the current-date group always, then the optional log,
    ''' filename and media groups, and the computer name last. A parameterless HeaderWithReference
    ''' comes before each group after the first. The flags only shape this list, because
    ''' ProcessTaskString replaces every group whatever they say, so each token listed here must
    ''' also be handled there.
    ''' </summary>
    Public Shared Function GetTaskStringReplacements(ByVal params As GetTaskStringReplacementsParams) As List(Of HeaderWithReference)
        Dim ret = New List(Of HeaderWithReference) From {
            New HeaderWithReference("Current Date", "<CURRENTDATE>"),
            New HeaderWithReference("Current Date (XML)", "<CURRENTDATEXML>"),
            New HeaderWithReference("Current Time", "<CURRENTTIME>"),
            New HeaderWithReference("Current Date+Time", "<CURRENTDATETIME>"),
            New HeaderWithReference("Current Date+Time (XML)", "<CURRENTDATETIMEXML>"),
            New HeaderWithReference("Current Date (UTC)", "<CURRENTUTCDATE>"),
            New HeaderWithReference("Current Date (UTC) (XML)", "<CURRENTUTCDATEXML>"),
            New HeaderWithReference("Current Date+Time (UTC)", "<CURRENTUTCDATETIME>"),
            New HeaderWithReference("Current Date+Time (UTC) (XML)", "<CURRENTUTCDATETIMEXML>")
        }
        ' If(params?.IncludeLogTime, False) turns a Nothing params into False instead of a null
        ' Boolean; the filename and media tests below do the same.
        If If(params?.IncludeLogTime, False) Then
            ret.AddRange({
                New HeaderWithReference(),
                New HeaderWithReference("Log Start Date", "<LOGSTARTDATE>"),
                New HeaderWithReference("Log Start Date (XML)", "<LOGSTARTDATEXML>"),
                New HeaderWithReference("Log Start Time", "<LOGSTARTTIME>"),
                New HeaderWithReference("Log Start Date+Time", "<LOGSTARTDATETIME>"),
                New HeaderWithReference("Log Start Date+Time (XML)", "<LOGSTARTDATETIMEXML>"),
                New HeaderWithReference("Log Start Date (UTC) (XML)", "<LOGSTARTUTCDATEXML>"),
                New HeaderWithReference("Log Start Date+Time (UTC)", "<LOGSTARTUTCDATETIME>"),
                New HeaderWithReference("Log Start Date+Time (UTC) (XML)", "<LOGSTARTUTCDATETIMEXML>"),
                New HeaderWithReference(),
                New HeaderWithReference("Log End Date", "<LOGENDDATE>"),
                New HeaderWithReference("Log End Time", "<LOGENDTIME>"),
                New HeaderWithReference("Log End Date+Time", "<LOGENDDATETIME>"),
                New HeaderWithReference("Log End Date+Time (XML)", "<LOGENDDATETIMEXML>"),
                New HeaderWithReference("Log End Date+Time (UTC)", "<LOGENDUTCDATETIME>"),
                New HeaderWithReference("Log End Date+Time (UTC) (XML)", "<LOGENDUTCDATETIMEXML>")
                })
        End If
        If If(params?.IncludeFilename, False) Then
            ret.AddRange({
                New HeaderWithReference(),
                New HeaderWithReference("Filename", "<FILENAME>"),
                New HeaderWithReference("Filename (full)", "<FILEFULLNAME>"),
                New HeaderWithReference("File title", "<FILETITLE>"),
                New HeaderWithReference("File extension", "<FILEEXTENSION>"),
                New HeaderWithReference("File path", "<FILEPATH>")
                })
        End If
        If If(params?.IncludeMedia, False) Then
            ret.AddRange({
                New HeaderWithReference(),
                New HeaderWithReference("Media ID", "<MEDIAID>"),
                New HeaderWithReference("Media Title", "<MEDIATITLE>"),
                New HeaderWithReference("Media SubTitle", "<MEDIASUBTITLE>")
                })
        End If
        ret.AddRange({
                New HeaderWithReference(),
                New HeaderWithReference("Computer name", "<COMPUTERNAME>")
                })
        Return ret
    End Function
    ''' <summary>
    ''' Used by ProcessTaskString for date, time and media title values. COMPUTERNAME, MEDIAID and
    ''' all filename tokens are inserted without going through it.
    ''' </summary>
    Private Shared Function SanitiseFilename(ByVal value As String, ByVal sanitise As Boolean) As String
        Return If(sanitise, ___BRGeneral.SanitiseFilename(value, ""), value)
    End Function

    ''' <summary>
    ''' Replaces each known token case-insensitively (CompareMethod.Text) and returns the result.
    ''' Local tokens use Now or ToLocalTime, and UTC tokens use Date.UtcNow or the log dates as
    ''' passed, so logStartUtc and logEndUtc have to be UTC already. When a log date, the media item
    ''' or the filename is missing, its tokens become empty strings instead of staying in the text.
    ''' Text that matches no token passes through unchanged.
    ''' </summary>
    Public Shared Function ProcessTaskString(ByVal value As String, ByVal logStartUtc As Date?, ByVal logEndUtc As Date?,
                                             ByVal mediaItem As MediaItem, ByVal filename As String,
                                             ByVal sanitiseStringsForFiles As Boolean) As String
        Dim ret = value
        ' Every token ends with '>', so a shorter token such as <CURRENTDATE> cannot match inside
        ' <CURRENTDATEXML>, and the order of these replacements does not matter. Strings.Replace
        ' returns Nothing for an empty input, and the & "" turns that back into an empty string.
        ret = Replace(ret, "<CURRENTDATE>", SanitiseFilename(Now.ToShortDateString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ' The XML variants use fixed formats that do not depend on the current culture. The plain
        ' variants follow the culture's short date, long time or general 'G' pattern, and those
        ' can contain characters such as '/' or ':'.
        ret = Replace(ret, "<CURRENTDATEXML>", SanitiseFilename(XmlConvert.ToString(Now, "yyyy-MM-dd"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTTIME>", SanitiseFilename(Now.ToLongTimeString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTDATETIME>", SanitiseFilename(Now.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(Now, XmlDateTimeSerializationMode.Local), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTUTCDATE>", SanitiseFilename(Date.UtcNow.ToShortDateString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTUTCDATEXML>", SanitiseFilename(XmlConvert.ToString(Date.UtcNow, "yyyy-MM-dd"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTUTCDATETIME>", SanitiseFilename(Date.UtcNow.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<CURRENTUTCDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(Date.UtcNow, XmlDateTimeSerializationMode.Utc), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ' The machine name is inserted as it is, with no sanitising.
        ret = Replace(ret, "<COMPUTERNAME>", Environment.MachineName, Compare:=CompareMethod.Text) & ""
        ' logStartUtc is treated as UTC: the local tokens call ToLocalTime, and the UTC tokens
        ' format the value unchanged.
        If logStartUtc IsNot Nothing Then
            Dim startTime As Date = logStartUtc
            ret = Replace(ret, "<LOGSTARTDATE>", SanitiseFilename(startTime.ToLocalTime.ToShortDateString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATEXML>", SanitiseFilename(XmlConvert.ToString(startTime.ToLocalTime, "yyyy-MM-dd"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTTIME>", SanitiseFilename(startTime.ToLocalTime.ToLongTimeString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATETIME>", SanitiseFilename(startTime.ToLocalTime.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(startTime.ToLocalTime, XmlDateTimeSerializationMode.Local), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATEXML>", SanitiseFilename(XmlConvert.ToString(startTime, "yyyy-MM-dd"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATETIME>", SanitiseFilename(startTime.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(startTime, XmlDateTimeSerializationMode.Utc), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        Else
            ' Without a start time, every log-start token is blanked so that no raw placeholder
            ' reaches the output.
            ret = Replace(ret, "<LOGSTARTDATE>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATEXML>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTTIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATETIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTDATETIMEXML>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATEXML>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATETIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGSTARTUTCDATETIMEXML>", "", Compare:=CompareMethod.Text) & ""
        End If
        ' The end group is smaller than the start group and has no XML date-only tokens, local or
        ' UTC; GetTaskStringReplacements lists the same reduced set.
        If logEndUtc IsNot Nothing Then
            Dim endTime As Date = logEndUtc
            ret = Replace(ret, "<LOGENDDATE>", SanitiseFilename(endTime.ToLocalTime.ToShortDateString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDTIME>", SanitiseFilename(endTime.ToLocalTime.ToLongTimeString, sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDDATETIME>", SanitiseFilename(endTime.ToLocalTime.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(endTime.ToLocalTime, XmlDateTimeSerializationMode.Local), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDUTCDATETIME>", SanitiseFilename(endTime.ToString("G"), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDUTCDATETIMEXML>", SanitiseFilename(XmlConvert.ToString(endTime, XmlDateTimeSerializationMode.Utc), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        Else
            ret = Replace(ret, "<LOGENDDATE>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDTIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDDATETIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDDATETIMEXML>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDUTCDATETIME>", "", Compare:=CompareMethod.Text) & ""
            ret = Replace(ret, "<LOGENDUTCDATETIMEXML>", "", Compare:=CompareMethod.Text) & ""
        End If

        ' MediaId is not passed through SanitiseFilename.
        ret = Replace(ret, "<MEDIAID>", mediaItem?.MediaId, Compare:=CompareMethod.Text) & ""
        Dim mediaTitle As String = "",
            mediaSubTitle As String = ""
        If mediaItem IsNot Nothing Then
            ' DisplayAs and DisplayBy win when they are non-empty. Comparing with > "" is False
            ' for both Nothing and "", so ItemTitle and ItemSubTitle are the fallbacks. Example:
            ' an empty DisplayAs with ItemTitle 'Song' makes <MEDIATITLE> become 'Song'.
            mediaTitle = If(mediaItem.DisplayAs > "", mediaItem.DisplayAs, mediaItem.ItemTitle)
            mediaSubTitle = If(mediaItem.DisplayBy > "", mediaItem.DisplayBy, mediaItem.ItemSubTitle)
        End If
        ' If(…, "") guards against a Nothing ItemTitle or ItemSubTitle before the value is
        ' sanitised.
        ret = Replace(ret, "<MEDIATITLE>", SanitiseFilename(If(mediaTitle, ""), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<MEDIASUBTITLE>", SanitiseFilename(If(mediaSubTitle, ""), sanitiseStringsForFiles), Compare:=CompareMethod.Text) & ""

        ' A blank or whitespace filename becomes "", so every file token is removed. Example:
        ' C:\Out\show.mp3 gives <FILENAME> show.mp3, <FILETITLE> show and <FILEEXTENSION> .mp3.
        ' <FILEPATH> uses GetFullPath, so a relative name is resolved against the process's
        ' current directory.
        If String.IsNullOrWhiteSpace(filename) Then filename = ""
        ret = Replace(ret, "<FILEFULLNAME>", filename, Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<FILENAME>", If(filename = "", "", IO.Path.GetFileName(filename)), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<FILETITLE>", If(filename = "", "", IO.Path.GetFileNameWithoutExtension(filename)), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<FILEEXTENSION>", If(filename = "", "", IO.Path.GetExtension(filename)), Compare:=CompareMethod.Text) & ""
        ret = Replace(ret, "<FILEPATH>", If(filename = "", "", IO.Path.GetFullPath(filename)), Compare:=CompareMethod.Text) & ""
        Return ret

    End Function

    ''' <summary>
    ''' Looks a task up by Reference. The Nothing guid becomes Guid.Empty and is used only when
    ''' reference is 0 or less.
    ''' </summary>
    Public Async Function ReadMyriadTaskAsync(ByVal reference As Integer) As Task(Of ObjectResult(Of MyriadTaskInfo))
        EnterMethod2(, $"reference: {reference}")
        Dim ret = Await ReadMyriadTaskInternalAsync(reference, Nothing)
        ExitMethod2()
        Return ret
    End Function

    ''' <summary>
    ''' Nothing for an Integer is 0, which makes the internal query match on Guid instead of
    ''' Reference.
    ''' </summary>
    Public Async Function ReadMyriadTaskAsync(ByVal guid As Guid) As Task(Of ObjectResult(Of MyriadTaskInfo))
        EnterMethod2(, $"guid: {guid}")
        Dim ret = Await ReadMyriadTaskInternalAsync(Nothing, guid)
        ExitMethod2()
        Return ret
    End Function

    ''' <summary>
    ''' Runs one SELECT, filtered by Reference when it is positive and by Guid otherwise, and maps
    ''' only the first row returned. No match gives a parameterless ObjectResult. An exception is
    ''' reported through ReportError and returned inside the result instead of being thrown. The
    ''' column list matches the one in ReadAllMyriadTasksAsync and covers every column
    ''' FillMyriadTaskInfoFromReader reads.
    ''' </summary>
    Private Async Function ReadMyriadTaskInternalAsync(ByVal reference As Integer, ByVal guid As Guid) As Task(Of ObjectResult(Of MyriadTaskInfo))
        EnterMethod2(, $"reference: {reference}, guid: {guid}")
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim query As String = "SELECT [Reference],[Guid],[StationId],[TaskType],[IsEnabled],[LocationId],[Title],[SubTitle]," & vbCrLf &
                  "[CreatorContactReference],[CreatedDateUtc],[StartedDateUtc],[CompletedDateUtc],[Params],[LastModifiedDateUtc],[LastStatus],[LastResult],[LastRunId],[SchedulePattern],[RunAtStartup] " & vbCrLf &
                  "FROM [dbo].[MyriadTasks]"
                ' The same reference > 0 test picks both the WHERE clause and the parameter added
                ' below, so the SQL placeholder and its parameter always match.
                If reference > 0 Then
                    query += " WHERE Reference=@reference"
                Else
                    query += " WHERE Guid=@guid"
                End If
                Using command = New SqlCommand(query, connection)
                    If reference > 0 Then
                        command.Parameters.AddWithValue("@reference", reference)
                    Else
                        command.Parameters.AddWithValue("@guid", guid)
                    End If
                    Using reader = Await command.ExecuteReaderAsync()
                        If Await reader.ReadAsync Then
                            Dim ret = FillMyriadTaskInfoFromReader(reader)
                            Return New ObjectResult(Of MyriadTaskInfo)(ret)
                        End If
                        Return New ObjectResult(Of MyriadTaskInfo)()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The result carries both the message text and the exception. The Finally pairs the
            ' EnterMethod2 above with ExitMethod2 on the success, not-found and error paths.
            Dim errorText As String = ReportError("reading the Myriad Task from the database", ex, True, False)
            Return New ObjectResult(Of MyriadTaskInfo)(errorText, ex)
        Finally
            ExitMethod2()
        End Try
    End Function

    ''' <summary>
    ''' Returns every task that matches the optional filters. A Nothing params means no filters and
    ''' reads the whole table. The query has no ORDER BY, so rows come back in whatever order the
    ''' server returns them.
    ''' </summary>
    Public Async Function ReadAllMyriadTasksAsync(ByVal params As ReadAllTaskParams) As Task(Of ObjectResult(Of List(Of MyriadTaskInfo)))
        EnterMethod2()
        If params Is Nothing Then params = New ReadAllTaskParams
        Try
            Dim ret As List(Of MyriadTaskInfo)
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim query As String = "SELECT [Reference],[Guid],[StationId],[TaskType],[IsEnabled],[LocationId],[Title],[SubTitle]," & vbCrLf &
                  "[CreatorContactReference],[CreatedDateUtc],[StartedDateUtc],[CompletedDateUtc],[Params],[LastModifiedDateUtc],[LastStatus],[LastResult],[LastRunId],[SchedulePattern],[RunAtStartup]" & vbCrLf &
                  "FROM [dbo].[MyriadTasks]"
                ' A WHERE clause is added only when IsEnabled or LocationId is set, so
                ' IncludeAnyLocation on its own adds no filter. 'Reference>0' gives each later
                ' condition something to AND onto. Example: LocationId=3 with IncludeAnyLocation
                ' gives WHERE Reference>0 AND (LocationId=@LocationId OR LocationId=0).
                If params.IsEnabled IsNot Nothing OrElse params.LocationId IsNot Nothing Then
                    query += " WHERE Reference>0 "
                    If params.IsEnabled IsNot Nothing Then query += " AND IsEnabled=@IsEnabled"

                    If params.LocationId IsNot Nothing Or params.IncludeAnyLocation Then
                        Dim locationClauses = New List(Of String)
                        If params.LocationId IsNot Nothing Then locationClauses.Add("LocationId=@LocationId")
                        If params.IncludeAnyLocation Then locationClauses.Add("LocationId=0")
                        If locationClauses.Any Then
                            query += $" AND ({String.Join(" OR ", locationClauses)}) "
                        End If
                    End If
                End If
                Using command = New SqlCommand(query, connection)
                    ' Parameters are added under the same conditions that added their
                    ' placeholders, so the SQL and the parameter list stay in step.
                    If params.IsEnabled IsNot Nothing Then
                        command.Parameters.AddWithValue("@IsEnabled", params.IsEnabled.Value)
                    End If
                    If params.LocationId IsNot Nothing Then
                        command.Parameters.AddWithValue("@LocationId", params.LocationId.Value)
                    End If
                    Using reader = Await command.ExecuteReaderAsync
                        ' The list exists only once the reader is open. An exception before the
                        ' loop ends goes to the catch branch, so no partial list is ever returned.
                        ret = New List(Of MyriadTaskInfo)
                        While Await reader.ReadAsync
                            Dim entry = FillMyriadTaskInfoFromReader(reader)
                            ret.Add(entry)
                        End While
                    End Using
                End Using
            End Using
            Return New ObjectResult(Of List(Of MyriadTaskInfo))(ret)
        Catch ex As Exception
            Dim errorText As String = ReportError("reading the Myriad Tasks from the database", ex, True, False)
            Return New ObjectResult(Of List(Of MyriadTaskInfo))(errorText, ex)
        Finally
            ExitMethod2()
        End Try
    End Function

    ''' <summary>
    ''' Saves a task with an UPDATE on Reference first. When no row changes, an INSERT runs and its
    ''' SCOPE_IDENTITY value becomes the new Reference. The caller's object is changed in place: a
    ''' blank TaskType is filled in, CreatedDateTimeUtc is set if missing, LastModifiedDateTimeUtc
    ''' is always set to now, and Reference is replaced after an insert. On success the result holds
    ''' the task's Reference.
    ''' </summary>
    Public Async Function WriteMyriadTaskAsync(ByVal taskInfo As MyriadTaskInfo) As Task(Of IntegerResult)
        ' The Nothing check returns before the Try, so it calls ExitMethod2 itself; on every other
        ' path the Finally does this.
        EnterMethod2(, $"reference: {taskInfo?.Reference}")
        If taskInfo Is Nothing Then
            ExitMethod2(, "No task supplied")
            Return New IntegerResult(My.Resources.DatabaseResources.NoTaskSuppliedText, Nothing)
        End If
        ' The stored name is that of taskInfo's runtime type, and both
        ' FillMyriadTaskInfoFromReader and the password handling below compare TaskType with type
        ' names.
        If String.IsNullOrWhiteSpace(taskInfo.TaskType) Then
            ' store type of task to help deserialisation on reading
            taskInfo.TaskType = taskInfo.GetType.Name
        End If
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim task = taskInfo
                Dim utcNow = Date.UtcNow
                ' A CreatedDateTimeUtc no later than Nothing (Date.MinValue) counts as unset. Both
                ' dates take the same utcNow, so a new task's created and modified times are
                ' equal.
                If task.CreatedDateTimeUtc <= Nothing Then task.CreatedDateTimeUtc = utcNow
                ' always update the modified date/time
                task.LastModifiedDateTimeUtc = utcNow
                Append($"Trying to update Task '{task.Summary}'")
                Dim query As String = "UPDATE [dbo].[MyriadTasks]" & vbCrLf &
                    "   SET [Guid] = @guid" & vbCrLf &
                    "      ,[StationId] = @StationId" & vbCrLf &
                    "      ,[TaskType] = @taskType" & vbCrLf &
                    "      ,[IsEnabled] = @isEnabled" & vbCrLf &
                    "      ,[LocationId] = @LocationId" & vbCrLf &
                    "      ,[Title] = @Title" & vbCrLf &
                    "      ,[SubTitle] = @SubTitle" & vbCrLf &
                    "      ,[CreatorContactReference] = @CreatorContactReference" & vbCrLf &
                    "      ,[CreatedDateUtc] = @CreatedDateUtc" & vbCrLf &
                    "      ,[StartedDateUtc] = @StartedDateUtc" & vbCrLf &
                    "      ,[CompletedDateUtc] = @CompletedDateUtc" & vbCrLf &
                    "      ,[LastModifiedDateUtc] = @LastModifiedDateUtc" & vbCrLf &
                    "      ,[Params] = @Params" & vbCrLf &
                    "      ,[LastStatus] = @LastStatus" & vbCrLf &
                    "      ,[LastResult] = @LastResult" & vbCrLf &
                    "      ,[LastRunId] = @LastRunId" & vbCrLf &
                    "      ,[SchedulePattern]=@SchedulePattern" & vbCrLf &
                    "      ,[RunAtStartup]=@RunAtStartup" & vbCrLf &
                    "WHERE Reference=@Reference"
                Using command As New SqlCommand(query, connection)
                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = task.Reference
                    command.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = task.Guid
                    ' A task without a station is stored with a NULL StationId, which the read
                    ' side leaves unset.
                    command.Parameters.Add("@StationId", SqlDbType.Int).Value = If(task.StationId IsNot Nothing, task.StationId, DBNull.Value)
                    command.Parameters.Add("@TaskType", SqlDbType.NVarChar).Value = If(task.TaskType, "")
                    command.Parameters.Add("@IsEnabled", SqlDbType.NVarChar).Value = task.IsEnabled
                    command.Parameters.Add("@LocationId", SqlDbType.Int).Value = task.LocationId
                    ' Blank or whitespace Title, SubTitle, Params, LastResult and SchedulePattern
                    ' are stored as NULL rather than as empty text, both here and in the insert.
                    command.Parameters.Add("@Title", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.Title), task.Title, DBNull.Value)
                    command.Parameters.Add("@SubTitle", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.SubTitle), task.SubTitle, DBNull.Value)
                    command.Parameters.Add("@CreatorContactReference", SqlDbType.Int).Value = task.CreatorContactReference
                    command.Parameters.Add("@CreatedDateUtc", SqlDbType.DateTime).Value = If(task.CreatedDateTimeUtc > Nothing, task.CreatedDateTimeUtc, DBNull.Value)
                    command.Parameters.Add("@StartedDateUtc", SqlDbType.DateTime).Value = If(task.StartedDateTimeUtc IsNot Nothing, task.StartedDateTimeUtc, DBNull.Value)
                    command.Parameters.Add("@CompletedDateUtc", SqlDbType.DateTime).Value = If(task.CompletedDateTimeUtc IsNot Nothing, task.CompletedDateTimeUtc, DBNull.Value)
                    command.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = task.LastModifiedDateTimeUtc
                    ' params is a separate string used only for the database, so task.ParamsString
                    ' keeps plain passwords in memory. The encryption mirrors the decryption in
                    ' FillMyriadTaskInfoFromReader, and if deserialising fails the text is stored
                    ' as it is. The insert below reuses this same encrypted value.
                    Dim params = task.ParamsString
                    If task.TaskType.Equals(NameOf(HttpRequestMyriadTask)) Then
                        ' encrypt the password, if it exists
                        Try
                            Dim httpParams = JsonConvert.DeserializeObject(Of HttpRequestMyriadTask.HttpRequestTaskParams)(params)
                            If httpParams IsNot Nothing Then
                                httpParams.EncryptPasswords()
                                params = JsonConvert.SerializeObject(httpParams)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    command.Parameters.Add("@Params", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(params), params, DBNull.Value)
                    command.Parameters.Add("@LastStatus", SqlDbType.Int).Value = CInt(task.LastStatus)
                    command.Parameters.Add("@LastResult", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.LastResult), task.LastResult, DBNull.Value)
                    ' A Nothing LastRunId becomes NULL, which FillMyriadTaskInfoFromReader reads
                    ' back as Nothing.
                    command.Parameters.Add("@LastRunId", SqlDbType.Int).Value = If(task.LastRunId Is Nothing, DBNull.Value, task.LastRunId.Value)
                    command.Parameters.Add("@SchedulePattern", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.SchedulePattern), task.SchedulePattern, DBNull.Value)
                    command.Parameters.Add("@RunAtStartup", SqlDbType.Bit).Value = task.RunAtStartup
                    ' The affected-row count decides whether the row already existed: 0 means no
                    ' row has this Reference, so the task is inserted instead.
                    Dim rowsChanged As Integer = Await ExecuteNonQueryRetryAsync(command, 5, 10)
                    If rowsChanged = 0 Then
                        Append($"didn't UPDATE any existing  Myriad Task information, switching to insert")
                        ' The INSERT and the SCOPE_IDENTITY select run in one batch, so the
                        ' identity returned is the one this insert generated. Reference is not in
                        ' the column list because the database assigns it. The parameters repeat
                        ' the UPDATE's values, and any new column has to be added to both
                        ' commands.
                        Using insertCommand As New SqlCommand("BEGIN " & vbCrLf &
                            "    INSERT INTO [dbo].[MyriadTasks]" & vbCrLf &
                            "           ([Guid],[StationId],[TaskType],[IsEnabled],[LocationId],[Title],[SubTitle],[CreatorContactReference],[CreatedDateUtc],[StartedDateUtc],[CompletedDateUtc],[LastModifiedDateUtc],[Params],[LastStatus],[LastResult],[LastRunId],[SchedulePattern],[RunAtStartup])" & vbCrLf &
                            "     VALUES" & vbCrLf &
                            "           (@Guid, @StationId, @TaskType, @IsEnabled, @LocationId, @Title, @SubTitle, @CreatorContactReference, @CreatedDateUtc, @StartedDateUtc, @CompletedDateUtc, @LastModifiedDateUtc, @Params, @LastStatus, @LastResult, @LastRunId, @SchedulePattern, @RunAtStartup)" & vbCrLf &
                            "    SELECT CAST(SCOPE_IDENTITY() AS int)" & vbCrLf &
                            "  END" & vbCrLf,
                            connection)
                            insertCommand.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = task.Guid
                            insertCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = If(task.StationId IsNot Nothing, task.StationId, DBNull.Value)
                            insertCommand.Parameters.Add("@TaskType", SqlDbType.NVarChar).Value = task.TaskType
                            insertCommand.Parameters.Add("@IsEnabled", SqlDbType.Bit).Value = task.IsEnabled
                            insertCommand.Parameters.Add("@LocationId", SqlDbType.Int).Value = task.LocationId
                            insertCommand.Parameters.Add("@Title", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.Title), task.Title, DBNull.Value)
                            insertCommand.Parameters.Add("@SubTitle", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.SubTitle), task.SubTitle, DBNull.Value)
                            insertCommand.Parameters.Add("@CreatorContactReference", SqlDbType.Int).Value = task.CreatorContactReference
                            insertCommand.Parameters.Add("@CreatedDateUtc", SqlDbType.DateTime).Value = If(task.CreatedDateTimeUtc > Nothing, task.CreatedDateTimeUtc, DBNull.Value)
                            insertCommand.Parameters.Add("@StartedDateUtc", SqlDbType.DateTime).Value = If(task.StartedDateTimeUtc IsNot Nothing, task.StartedDateTimeUtc, DBNull.Value)
                            insertCommand.Parameters.Add("@CompletedDateUtc", SqlDbType.DateTime).Value = If(task.CompletedDateTimeUtc IsNot Nothing, task.CompletedDateTimeUtc, DBNull.Value)
                            insertCommand.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = task.LastModifiedDateTimeUtc
                            insertCommand.Parameters.Add("@Params", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(params), params, DBNull.Value)
                            insertCommand.Parameters.Add("@LastStatus", SqlDbType.Int).Value = CInt(task.LastStatus)
                            insertCommand.Parameters.Add("@LastResult", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.LastResult), task.LastResult, DBNull.Value)
                            insertCommand.Parameters.Add("@LastRunId", SqlDbType.Int).Value = If(task.LastRunId Is Nothing, DBNull.Value, task.LastRunId.Value)
                            insertCommand.Parameters.Add("@SchedulePattern", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(task.SchedulePattern), task.SchedulePattern, DBNull.Value)
                            insertCommand.Parameters.Add("@RunAtStartup", SqlDbType.Bit).Value = task.RunAtStartup

                            ' The scalar is converted with CInt and written back into
                            ' taskInfo.Reference, which is also the value the success result
                            ' returns.
                            Dim newId = Await ExecuteScalarRetryAsync(insertCommand, 5, 250)
                            taskInfo.Reference = CInt(newId)
                        End Using
                    End If
                End Using
                Append($"Success: Reference={taskInfo.Reference}")
                Return New IntegerResult(taskInfo.Reference)
            End Using
        Catch ex As Exception
            Dim errorText As String = ReportError("writing the Myriad Task to the database", ex, True, False)
            Return New IntegerResult(errorText, ex)
        Finally
            ExitMethod2()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the task row, then removes the notification subscriptions held for this Reference
    ''' under the MyriadTask notification class. The subscription cleanup runs even when no row was
    ''' deleted. The result is True only when the DELETE removed a row, and an exception in either
    ''' step comes back inside a failed BooleanResult.
    ''' </summary>
    Public Async Function DeleteMyriadTaskAsync(ByVal reference As Integer) As Task(Of BooleanResult)
        EnterMethod2(, $"reference: {reference}")
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim query As String = "DELETE FROM  [dbo].[MyriadTasks] " &
                  "WHERE Reference=@Reference"
                Using command = New SqlCommand(query, connection)
                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = reference
                    Dim rowsChanged = Await ExecuteNonQueryRetryAsync(command, 5, 10)
                    Append($"Success: {rowsChanged > 0}")
                    Await _MyriadDatabase.NotificationManager.Storage.DeleteSubscriptionsAsync(Notifications.NotificationClassEnum.MyriadTask,
                                                                                                                     reference.ToInvariantString, True)
                    Return New BooleanResult(rowsChanged > 0)
                End Using
            End Using
        Catch ex As Exception
            Dim errorText As String = ReportError("deleting the Myriad Task from the database", ex, True, False)
            Return New BooleanResult(errorText, ex)
        Finally
            ExitMethod2()
        End Try
    End Function

    ''' <summary>
    ''' Makes sure three default tasks exist, two replication tasks and one hourly auto-schedule
    ''' task, and writes only those that are missing. Each default is recognised by a fixed Guid
    ''' together with its TaskType. When all three are present, the result carries a FailMessage
    ''' saying so and nothing is written. Writes happen one at a time, so a failure returns at once
    ''' while tasks already written stay in the database.
    ''' </summary>
    Public Async Function CreateExampleReplicationTasksAsync(ByVal createEnabled As Boolean) As Task(Of BooleanResult)
        Try
            ' IsEnabled = Nothing means no filter, so disabled defaults are found as well and are
            ' not created a second time.
            Dim taskInfo = Await ReadAllMyriadTasksAsync(New ReadAllTaskParams With {
                .IsEnabled = Nothing
                })
            If taskInfo Is Nothing Then Return FalseResult()
            If taskInfo?.FailOrExceptionMessage > "" Then Return New BooleanResult(taskInfo)
            Dim tasks = taskInfo.Result
            ' These fixed Guids are how a later call recognises the defaults; changing one makes
            ' the next call add another copy of that task.
            Dim setupTaskId = Guid.Parse("135f4191-ff7f-448d-a7a8-000000000001"),
                    settingsTaskId = Guid.Parse("135f4191-ff7f-448d-a7a8-000000000011"),
                    autoScheduleTaskId = Guid.Parse("135f4191-ff7f-448d-a7a8-000000000101")
            ' TaskType is compared ignoring case, and a task with the right Guid but a different
            ' type counts as missing.
            Dim replicationTask = tasks.FirstOrDefault(Function(info) info.TaskType.Equals(NameOf(CLReplicateMyriadTask), StringComparison.InvariantCultureIgnoreCase) AndAlso info.Guid.Equals(setupTaskId)),
                    settingsTask = tasks.FirstOrDefault(Function(info) info.TaskType.Equals(NameOf(CLReplicateMyriadTask), StringComparison.InvariantCultureIgnoreCase) AndAlso info.Guid.Equals(settingsTaskId)),
                    autoScheduleTask = tasks.FirstOrDefault(Function(info) info.TaskType.Equals(NameOf(CLAutoScheduleMyriadTask), StringComparison.InvariantCultureIgnoreCase) AndAlso info.Guid.Equals(autoScheduleTaskId))
            If replicationTask IsNot Nothing AndAlso settingsTask IsNot Nothing AndAlso autoScheduleTask IsNot Nothing Then
                Dim ret = New BooleanResult With {
                        .FailMessage = My.Resources.TaskResources.AllDefaultTasksAreAlreadyInDatabaseText
                        }
                Return ret
            End If
            If replicationTask Is Nothing OrElse settingsTask Is Nothing Then
                If replicationTask Is Nothing Then
                    ' The main replication task gets literal start and end date strings and a
                    ' media range from 0 up to the database's MaxMediaId. The settings task below
                    ' sets only its actions and StationId.
                    Dim replicationParams = New CLReplicateMyriadTask.ReplicationParameters With {
                            .ReplicationActions = CType(3329, ReplicationActionsFlags),
                            .StationId = 0,
                            .StartDateString = "NowDayTNowHour+1",
                            .EndDateString = "NowDayTNowHour+2",
                            .StartMediaId = 0,
                            .EndMediaId = MyriadDatabase.DatabaseSettings.Media.MaxMediaId
                            }
                    Dim rnd = New Random
                    ' replicate the time/date and other tovolatile items every hour
                    Dim secondSeconds As Integer = 0,
                        secondMinutes As Integer = rnd.Next(6, 50)
                    ' Random.Next(6, 50) returns 6 to 49, so a minute of 23 gives the pattern "0
                    ' 23 0/1 * * ?". The minute varies from one call to the next.
                    Dim schedulePattern = $"{secondSeconds} {secondMinutes} 0/1 * * ?"
                    replicationTask = New MyriadTaskInfo(New CLReplicateMyriadTask(Nothing, MyriadDatabase, Nothing) With {
                            .Params = replicationParams
                            }) With {
                            .Guid = setupTaskId,
                            .SchedulePattern = schedulePattern,
                            .Title = My.Resources.TaskResources.MainReplicationText,
                            .IsEnabled = createEnabled
                        }
                    Dim writeResult = Await WriteMyriadTaskAsync(replicationTask)
                    If writeResult?.FailOrExceptionMessage > "" Then Return New BooleanResult(writeResult)
                End If
                If settingsTask Is Nothing Then
                    Dim replicationParams = New CLReplicateMyriadTask.ReplicationParameters With {
                            .ReplicationActions = CType(49153, ReplicationActionsFlags),
                            .StationId = 0
                            }
                    Dim rnd = New Random
                    Dim firstSeconds = 0,
                        firstMinutes = rnd.Next(6, 50),
                                               firstHours = 12
                    ' Same field layout with the hour fixed at 12; for example, minute 37 gives "0
                    ' 37 12 * * ?".
                    Dim schedulePattern = $"{firstSeconds} {firstMinutes} {firstHours} * * ?"
                    settingsTask = New MyriadTaskInfo(New CLReplicateMyriadTask(Nothing, MyriadDatabase, Nothing) With {
                            .Params = replicationParams
                            }) With {
                            .Guid = settingsTaskId,
                            .SchedulePattern = schedulePattern,
                            .Title = My.Resources.TaskResources.SettingsReplicationText,
                            .IsEnabled = createEnabled
                            }
                    Dim writeResult = Await WriteMyriadTaskAsync(settingsTask)
                    If writeResult?.FailOrExceptionMessage > "" Then Return New BooleanResult(writeResult)
                End If
            End If ' if either none or one replication task and one  settings task
            ' The auto-schedule default uses a fixed minute of 45, giving "0 45 0/1 * * ?". Its
            ' first and last hour strings are wrapped in an ASParams object inside the task
            ' params.
            If autoScheduleTask Is Nothing Then
                Dim autoScheduleParams = New AutoScheduleMyriadTask.AutoScheduleTaskParams With {
                    .StationId = 0,
                    .ASParams = New AutoScheduleMyriadTask.TaskAutoScheduleParams With {
                        .FirstHourUtcString = "NowDayTNowHour+1",
                        .LastHourUtcString = "NowDayTNowHour+2"
                        }
                    }
                Dim secondSeconds As Integer = 0,
                    secondMinutes As Integer = 45
                Dim schedulePattern = $"{secondSeconds} {secondMinutes} 0/1 * * ?"
                autoScheduleTask = New MyriadTaskInfo(New CLAutoScheduleMyriadTask(Nothing, MyriadDatabase, Nothing) With {
                    .Params = autoScheduleParams
                    }) With {
                            .Guid = autoScheduleTaskId,
                            .SchedulePattern = schedulePattern,
                            .IsEnabled = createEnabled,
                            .Title = My.Resources.DatabaseResources.HourlyScheduleText
                        }
                Dim writeResult = Await WriteMyriadTaskAsync(autoScheduleTask)
                If writeResult?.FailOrExceptionMessage > "" Then Return New BooleanResult(writeResult)
            End If
            Return TrueResult()
        Catch ex As Exception
            Dim errorText As String = ReportError(My.Resources.DatabaseResources.WorkingWithTasksInMyriadDatabaseText, ex, False)
            Return New BooleanResult(errorText, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes only the run-state columns that have values, leaving the rest of the row untouched,
    ''' then optionally raises a notification for the new status. Only taskInfo.Reference and
    ''' ShortSummary are used, and the in-memory taskInfo is not updated with the new values. A
    ''' Nothing taskInfo or params returns a failed result without querying.
    ''' </summary>
    Public Async Function SetTaskStatusAsync(ByVal taskInfo As MyriadTaskInfo, ByVal params As SetStatusParams,
                                             ByVal triggerNotification As Boolean) As Task(Of BooleanResult)
        EnterMethod2(, $"reference: {taskInfo?.Reference}")
        If taskInfo Is Nothing OrElse params Is Nothing Then
            ExitMethod2(, "No params supplied")
            Return New BooleanResult(My.Resources.DatabaseResources.NoParamsSuppliedText, Nothing)
        End If
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim baseParams = params ' avoid confusing 'params' 
                Append($"Trying to update Task '{taskInfo.Reference}'")
                Dim query As String = "UPDATE [dbo].[MyriadTasks] SET "
                Dim elementsToUpdate As New List(Of String)
                ' Each supplied field adds one SET clause, so a blank LastResult cannot clear the
                ' stored result. At least one field must be supplied, because with none the SET
                ' list is empty and the resulting SQL error comes back through the catch branch.
                ' Example: only LastStatus=Running gives SET [LastStatus] = @LastStatus WHERE
                ' Reference=@Reference.
                If baseParams.StartedDateUtc IsNot Nothing Then elementsToUpdate.Add("[StartedDateUtc] = @StartedDateUtc")
                If baseParams.CompletedDateUtc IsNot Nothing Then elementsToUpdate.Add("[CompletedDateUtc] = @CompletedDateUtc")
                If baseParams.LastStatus IsNot Nothing Then elementsToUpdate.Add("[LastStatus] = @LastStatus")
                If Not String.IsNullOrWhiteSpace(baseParams.LastResult) Then elementsToUpdate.Add("[LastResult] = @LastResult")
                If baseParams.LastRunId IsNot Nothing Then elementsToUpdate.Add("[LastRunId] = @LastRunId")
                query += String.Join(",", elementsToUpdate) & " WHERE Reference=@Reference"
                Using command As New SqlCommand(query, connection)
                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = taskInfo.Reference
                    ' Parameters are added under exactly the same tests as the clauses above, so a
                    ' new field needs both places changed.
                    If baseParams.StartedDateUtc IsNot Nothing Then command.Parameters.Add("@StartedDateUtc", SqlDbType.DateTime).Value = baseParams.StartedDateUtc.Value
                    If baseParams.CompletedDateUtc IsNot Nothing Then command.Parameters.Add("@CompletedDateUtc", SqlDbType.DateTime).Value = baseParams.CompletedDateUtc.Value
                    If baseParams.LastStatus IsNot Nothing Then command.Parameters.Add("@LastStatus", SqlDbType.Int).Value = CInt(baseParams.LastStatus.Value)
                    If Not String.IsNullOrWhiteSpace(baseParams.LastResult) Then command.Parameters.Add("@LastResult", SqlDbType.NVarChar).Value = baseParams.LastResult
                    If baseParams.LastRunId IsNot Nothing Then command.Parameters.Add("@LastRunId", SqlDbType.Int).Value = baseParams.LastRunId.Value
                    Dim rowsChanged As Integer = Await ExecuteNonQueryRetryAsync(command, 5, 10)
                    ' Notifications depend only on triggerNotification and LastStatus, not on
                    ' whether the UPDATE matched a row. Running raises MyriadTaskStarted, Finished
                    ' raises MyriadTaskFinished, and Cancelled or Faulted raise MyriadTaskFailed;
                    ' any other status raises nothing.
                    If triggerNotification AndAlso baseParams.LastStatus IsNot Nothing Then
                        Select Case baseParams.LastStatus.Value
                            Case MyriadTaskBase.TaskStatusEnum.Running
                                ' The started message gets LastStatus.ToString, which is the enum
                                ' name. The finished and failed messages get the status as its
                                ' integer text, and LastResult may be Nothing in all three.
                                Dim notificationParams = Notifications.Manager.GetNotificationParamsFromString(Notifications.NotificationTypeEnum.MyriadTaskStarted,
                                                                            My.Resources.Resources.Notifications_MyriadTaskStartedMessageJson,
                                                                                   {taskInfo.ShortSummary, baseParams.LastStatus.ToString, baseParams.LastResult})
                                ' TriggerNotificationAsync is not awaited, so this method returns
                                ' without waiting for the notification, and its outcome is not
                                ' part of the result.
                                _MyriadDatabase.NotificationManager.TriggerNotificationAsync(Notifications.NotificationTypeEnum.MyriadTaskStarted, taskInfo.Reference.ToInvariantString, notificationParams)
                            Case MyriadTaskBase.TaskStatusEnum.Finished
                                Dim notificationParams = Notifications.Manager.GetNotificationParamsFromString(Notifications.NotificationTypeEnum.MyriadTaskFinished,
                                                                            My.Resources.Resources.Notifications_MyriadTaskFinishedMessageJson,
                                                                                   {taskInfo.ShortSummary, CStr(CInt(baseParams.LastStatus.Value)), baseParams.LastResult})
                                _MyriadDatabase.NotificationManager.TriggerNotificationAsync(Notifications.NotificationTypeEnum.MyriadTaskFinished, taskInfo.Reference.ToInvariantString, notificationParams)
                            Case MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Faulted
                                Dim notificationParams = Notifications.Manager.GetNotificationParamsFromString(Notifications.NotificationTypeEnum.MyriadTaskFailed,
                                                                            My.Resources.Resources.Notifications_MyriadTaskFailedMessageJson,
                                                                                   {taskInfo.ShortSummary, CStr(CInt(baseParams.LastStatus.Value)), baseParams.LastResult})
                                _MyriadDatabase.NotificationManager.TriggerNotificationAsync(Notifications.NotificationTypeEnum.MyriadTaskFailed, taskInfo.Reference.ToInvariantString, notificationParams)
                        End Select
                    End If
                    ' True only when the UPDATE changed a row; a Reference with no matching row
                    ' gives False rather than an error.
                    Return New BooleanResult(rowsChanged > 0)
                End Using
            End Using
        Catch ex As Exception
            Dim errorText As String = ReportError("udpating the Myriad Task running details in the database", ex, True, False)
            Return New BooleanResult(errorText, ex)
        Finally
            ExitMethod2()
        End Try
    End Function


End Class
End Namespace
