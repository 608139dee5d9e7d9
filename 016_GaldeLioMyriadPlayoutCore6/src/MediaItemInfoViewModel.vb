' Backs a media item's info panel with two kinds of data: an hour-by-day play grid taken from the
' played-log history, and a set of scheduling-rule results built from the nearest plays around a
' test date. Callers use the constructor or set MediaItemViewModel and IgnoreLogReference, then
' call ReadScheduledLogHistoryAndWarningsAsync, which runs the history read and the rule check
' side by side. The history read fills ScheduledLogHistory and raises ScheduledHistoryChanged, and
' it sets IsReadingScheduleHistory while it runs. The rule check fills RulesResults with
' RuleResult rows whose Details hold one Info row per nearest play.
' ReadScheduledLogAttributeHistoryAsync builds the same grid from an attribute filter instead of a
' media item.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A view model that raises PropertyChanged from each setter only when the stored value actually
''' changes.
''' </summary>
Public Class MediaItemInfoViewModel
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The week-aligned first day of the grid last built by a read method. It is only set inside
    ''' this class, before the log queries run.
    ''' </summary>
    Private _StartDateTime As DateTime
    Public Property StartDateTime As DateTime
        Get
            Return _StartDateTime
        End Get
        Private Set(value As DateTime)
            If _StartDateTime.Equals(value) = False Then
                _StartDateTime = value
                NotifyPropertyChanged("StartDateTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last day of the grid, six days after the start of the week that holds the requested end
    ''' date; it also bounds the log queries.
    ''' </summary>
    Private _EndDateTime As DateTime
    Public Property EndDateTime As DateTime
        Get
            Return _EndDateTime
        End Get
        Private Set(value As DateTime)
            If _EndDateTime.Equals(value) = False Then
                _EndDateTime = value
                NotifyPropertyChanged("EndDateTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The item whose history and rules are checked; its MediaId and MediaItem.Artists feed both
    ''' reads.
    ''' </summary>
    Private _MediaItemViewModel As MediaItemViewModel
    Public Property MediaItemViewModel As MediaItemViewModel
        Get
            Return _MediaItemViewModel
        End Get
        Set(value As MediaItemViewModel)
            ' The Is Nothing test comes first, so assigning any value while the field is Nothing,
            ' Nothing included, still raises PropertyChanged.
            If _MediaItemViewModel Is Nothing OrElse _MediaItemViewModel.Equals(value) = False Then
                _MediaItemViewModel = value
                NotifyPropertyChanged("MediaItemViewModel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A log reference passed to every nearest-play query in CheckRulesAgainstScheduleHistoryAsync
    ''' through the backing field.
    ''' </summary>
    Private _IgnoreLogReference As Integer
    Public Property IgnoreLogReference As Integer
        Get
            Return _IgnoreLogReference
        End Get
        Set(value As Integer)
            If _IgnoreLogReference.Equals(value) = False Then
                _IgnoreLogReference = value
                NotifyPropertyChanged("IgnoreLogReference")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(curMediaItemVm As MediaItemViewModel, ignoreLogReference As Integer)
        Me.MediaItemViewModel = curMediaItemVm
        Me.IgnoreLogReference = ignoreLogReference
    End Sub

    ''' <summary>
    ''' True while a history read is running. Both read methods set it after their argument checks
    ''' and clear it on each later return path.
    ''' </summary>
    Private _IsReadingScheduleHistory As Boolean
    Public Property IsReadingScheduleHistory As Boolean
        Get
            Return _IsReadingScheduleHistory
        End Get
        Set(value As Boolean)
            If _IsReadingScheduleHistory.Equals(value) = False Then
                _IsReadingScheduleHistory = value
                NotifyPropertyChanged("IsReadingScheduleHistory")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raised after PropertyChanged whenever ScheduledLogHistory is replaced, including when it is
    ''' cleared to Nothing at the start of a read.
    ''' </summary>
    Public Event ScheduledHistoryChanged As EventHandler(Of EventArgs)
    Private _ScheduledLogHistory As List(Of ItemDayHourCount)
    Public Property ScheduledLogHistory As List(Of ItemDayHourCount)
        Get
            Return _ScheduledLogHistory
        End Get
        Set(value As List(Of ItemDayHourCount))
            ' When the field is already Nothing this branch always runs, so clearing an empty
            ' history still raises both notifications.
            If _ScheduledLogHistory Is Nothing OrElse _ScheduledLogHistory.Equals(value) = False Then
                _ScheduledLogHistory = value
                NotifyPropertyChanged("ScheduledLogHistory")
                ' An exception thrown by a ScheduledHistoryChanged handler is caught and dropped,
                ' so the setter still completes and the new list stays stored.
                Try
                    RaiseEvent ScheduledHistoryChanged(Me, New EventArgs())
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' The collection instance never changes; the rule check clears it and adds to it, so bindings
    ''' to it stay valid.
    ''' </summary>
    Private _RulesResults As New Collections.ObjectModel.ObservableCollection(Of RuleResult)
    Public ReadOnly Property RulesResults As Collections.ObjectModel.ObservableCollection(Of RuleResult)
        Get
            Return _RulesResults
        End Get
    End Property

    ''' <summary>
    ''' One row of the rules display: a name, an outcome, and Details rows of the same type. The
    ''' check methods add one Info row to Details per nearest play they find.
    ''' </summary>
    Public Class RuleResult
        Implements System.ComponentModel.INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Private _RuleName As String = ""
        Public Property RuleName As String
            Get
                Return _RuleName
            End Get
            Set(value As String)
                ' RuleName starts as an empty string, so assigning "" does not raise
                ' PropertyChanged; the Is Nothing test covers a field that was set to Nothing
                ' earlier.
                If _RuleName Is Nothing OrElse _RuleName.Equals(value) = False Then
                    _RuleName = value
                    NotifyPropertyChanged("RuleName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Info marks detail rows; Failed and OK are the outcomes of a top-level rule.
        ''' </summary>
        Public Enum ResultEnum
            Info
            Failed
            OK
        End Enum

        Private _Result As ResultEnum
        Public Property Result As ResultEnum
            Get
                Return _Result
            End Get
            Set(value As ResultEnum)
                If _Result.Equals(value) = False Then
                    _Result = value
                    NotifyPropertyChanged("Result")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Child rows shown under this rule; CheckRulesAgainstScheduleHistoryAsync adds to them
        ''' through DispatchService.Invoke.
        ''' </summary>
        Private _Details As New Collections.ObjectModel.ObservableCollection(Of RuleResult)
        Public ReadOnly Property Details As Collections.ObjectModel.ObservableCollection(Of RuleResult)
            Get
                Return _Details
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Goes through the property setters, so a non-default name or result also raises
        ''' PropertyChanged.
        ''' </summary>
        Public Sub New(ruleName As String, result As ResultEnum)
            Me.RuleName = ruleName
            Me.Result = result
        End Sub

    End Class

    ''' <param name="readHistory">whether or not to read schedule history</param>
    ''' <param name="checkWarnings">whether or not to check scheduling rules</param>
    ''' <param name="testDateLocal">the date used to do the checks on schedule history and scheduling rules</param>
    ''' <param name="numberOfDays">The number of days +/- of the Test Date to read the schedule history</param>
    ''' <returns>True if the operation completed, False if it failed</returns>
    Public Async Function ReadScheduledLogHistoryAndWarningsAsync(database As MyriadDatabase, stationId As Integer,
                                        readHistory As Boolean, checkWarnings As Boolean, testDateLocal As DateTime, numberOfDays As Integer, ct As System.Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)
        ' Any exception from building or awaiting the tasks turns the whole result into False.
        Try
            Dim taskList As New List(Of Task(Of Boolean))
            ' The history window is testDateLocal minus and plus numberOfDays. For example,
            ' numberOfDays 7 reads from a week before to a week after, and
            ' ReadScheduledLogHistoryAsync then widens that to whole weeks.
            If readHistory = True Then
                ' When there is no MediaItem the history read is skipped and nothing is added for
                ' it, so a missing item does not make the result False.
                If Me.MediaItemViewModel?.MediaItem IsNot Nothing Then
                    taskList.Add(ReadScheduledLogHistoryAsync(database, stationId, testDateLocal.AddDays(-1 * numberOfDays), testDateLocal.AddDays(numberOfDays), Me.MediaItemViewModel.MediaId, Me.MediaItemViewModel.MediaItem.Artists.Select(Function(a) a.ArtistId).ToList, ct, silentMode))
                End If
            End If
            If checkWarnings = True Then
                ' The rule check runs at the same time as the history read. The two touch
                ' different properties: rules use RulesResults, history uses ScheduledLogHistory
                ' and IsReadingScheduleHistory.
                taskList.Add(CheckRulesAgainstScheduleHistoryAsync(database, stationId, testDateLocal, ct, silentMode))
            End If
            ' An empty task list, which happens when both flags are False, gives an empty array,
            ' and All returns True for it.
            Dim results = Await Task.WhenAll(taskList)
            Return results.All(Function(r) r)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a day-by-hour play grid for a media item and for other items by the given artists,
    ''' then publishes it through ScheduledLogHistory. Cancellation returns False. Other query
    ''' errors are reported and the read carries on.
    ''' </summary>
    Public Async Function ReadScheduledLogHistoryAsync(ByVal database As MyriadDatabase, ByVal stationId As Integer, ByVal startDateLocal As DateTime, endDateLocal As DateTime, ByVal mediaId As Integer, artists As List(Of Integer), ct As System.Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)
        If database Is Nothing Then Return False
        If stationId < 0 Then Return False
        ' A non-positive mediaId is allowed only when artists are supplied; in that case only the
        ' artist pass runs.
        If mediaId <= 0 Then
            If artists Is Nothing OrElse artists.Count <= 0 Then
                Return False
            End If
        End If
        ' The old history is cleared before any checks that can fail, so after an early return
        ' ScheduledLogHistory is Nothing rather than stale.
        Me.IsReadingScheduleHistory = True
        Me.ScheduledLogHistory = Nothing
        ' Nothing for a DateTime is DateTime.MinValue, so this rejects an unset start date.
        If startDateLocal = Nothing Then
            Me.IsReadingScheduleHistory = False
            Return False
        End If

        'Read the History 
        Try
            ' False asks GetNewDbConnectionAsync for a new connection, which this Using block
            ' disposes when the read ends.
            Using db = Await database.GetNewDbConnectionAsync(False)
                If db Is Nothing Then
                    Me.IsReadingScheduleHistory = False
                    Return False
                End If
                If ct.IsCancellationRequested = True Then
                    Me.IsReadingScheduleHistory = False
                    Return False
                End If

                Dim tmpDate As DateTime
                ' The range is widened to whole weeks: it starts at StartOfWeek of the start date
                ' and ends six days after StartOfWeek of the end date. When both dates fall in the
                ' same week the grid covers exactly seven days.
                tmpDate = StartOfWeek(startDateLocal)
                ' Marks the values as local so the later ToUniversalTime calls that build the
                ' sequence bounds convert from local time.
                If tmpDate.Kind = DateTimeKind.Unspecified Then tmpDate = DateTime.SpecifyKind(tmpDate, DateTimeKind.Local)
                Dim tmpDate2 As DateTime
                tmpDate2 = StartOfWeek(endDateLocal).AddDays(6)
                If tmpDate2.Kind = DateTimeKind.Unspecified Then tmpDate2 = DateTime.SpecifyKind(tmpDate2, DateTimeKind.Local)
                Me.StartDateTime = tmpDate
                Me.EndDateTime = tmpDate2

                Dim tmpHistory As New List(Of ItemDayHourCount)

                ' Pre-fills one entry per day so days with no plays still appear. A blank entry
                ' goes between weeks. For two weeks starting at day D the list is D to D+6, a
                ' blank, then D+7 to D+13, which is 15 entries; no blank follows the last week
                ' because tmpDate then passes EndDateTime.
                tmpDate = Me.StartDateTime
                While tmpDate <= Me.EndDateTime
                    'Add a week of data
                    For i = 1 To 7
                        tmpHistory.Add(New ItemDayHourCount() With {.ScheduledDate = tmpDate})
                        tmpDate += TimeSpan.FromDays(1)
                    Next
                    'Add a week band
                    If tmpDate < Me.EndDateTime Then
                        ' This separator has the default ScheduledDate, so the date lookups below
                        ' never match it.
                        tmpHistory.Add(New ItemDayHourCount())
                    End If
                End While

                Dim log = database.GetSharedPlayoutLog(stationId, silentMode)
                If log Is Nothing Then
                    Me.IsReadingScheduleHistory = False
                    Return False
                End If

                ' The item pass counts only rows with status Played. The SequenceBase bounds come
                ' from the UTC forms of the grid's start and end.
                If mediaId > 0 Then
                    'read item history
                    'Get the log entries for the Media item and add these to the history
                    Dim sqlQuery = "SELECT [Log].SequenceBase " &
                        "FROM [Log] " & vbCrLf &
                        "WHERE [Log].MediaId=@MediaId and [Log].SequenceBase>=@StartSequence " &
                        " AND [Log].ItemStatus=@itemStatus  " & vbCrLf &
                        "AND [Log].SequenceBase<=@EndSequence"
                    sqlQuery = sqlQuery & " ORDER BY [Log].SequenceBase,[Log].SequenceIndex "
                    sqlQuery = log.ProcessSqlString(sqlQuery)
                    Using command As New SqlClient.SqlCommand(sqlQuery, db)
                        command.Parameters.AddWithValue("@MediaId", mediaId)
                        command.Parameters.AddWithValue("@StartSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.StartDateTime.ToUniversalTime))
                        command.Parameters.AddWithValue("@EndSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.EndDateTime.ToUniversalTime))
                        command.Parameters.AddWithValue("@itemStatus", LogItemStatusEnum.Played)
                        Try
                            Using reader = Await command.ExecuteReaderAsync(ct)
                                ' Rows arrive in SequenceBase order, so plays on the same local
                                ' day are consecutive. The cached entry is reused until the date
                                ' changes, which avoids searching the list on every row.
                                Dim curHourCount As ItemDayHourCount = Nothing
                                While Await reader.ReadAsync(ct)
                                    ' SequenceBase is turned back into UTC and then into local
                                    ' time, so both the day and the hour of the cell follow local
                                    ' time.
                                    Dim logDateLocal = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(reader, "SequenceBase", 0)).ToLocalTime

                                    If curHourCount IsNot Nothing AndAlso curHourCount.ScheduledDate <> logDateLocal.Date Then
                                        curHourCount = Nothing
                                    End If

                                    If curHourCount Is Nothing Then
                                        curHourCount = tmpHistory.Where(Function(i) i.ScheduledDate = logDateLocal.Date).FirstOrDefault
                                        ' A play whose local date has no pre-filled entry gets an
                                        ' entry appended after the weekly rows; it is not inserted
                                        ' in date order.
                                        If curHourCount Is Nothing Then
                                            'add a new record
                                            curHourCount = New ItemDayHourCount() With {.ScheduledDate = logDateLocal.Date}
                                            tmpHistory.Add(curHourCount)
                                        End If
                                    End If
                                    ' HourCount is indexed by the local hour, 0 to 23. The first
                                    ' play in an hour creates the cell with (1, 0), and later
                                    ' plays increment ItemPlayCount.
                                    If curHourCount.HourCount(logDateLocal.Hour) Is Nothing Then
                                        curHourCount.HourCount(logDateLocal.Hour) = New ItemDayHourCount.HourCountClass(1, 0)
                                    Else
                                        If curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount = 0 Then
                                            curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount = 1
                                        Else
                                            curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount += 1
                                        End If

                                    End If
                                End While
                            End Using
                        Catch ex As TaskCanceledException
                            Me.IsReadingScheduleHistory = False
                            ' On cancellation the method returns before publishing, so
                            ' ScheduledLogHistory stays Nothing.
                            Return False
                        Catch ex As Exception
                            ' Other read errors are reported and the artist pass still runs; the
                            ' item counts gathered up to the error stay in the grid.
                            ___BRDebug.ReportError($"reading the Scheduled Log History from the database for Media Item {mediaId}", ex, True)
                        End Try
                    End Using
                End If

                'read Artist History
                If ct.IsCancellationRequested = True Then
                    Me.IsReadingScheduleHistory = False
                    Return False
                End If
                ' The artist pass counts played rows of other items that list each artist.
                ' @ignoreMediaId excludes the item itself, so its own plays are not counted twice.
                If artists IsNot Nothing AndAlso artists.Count > 0 Then
                    Dim sqlQuery = "SELECT [Log].SequenceBase" & vbCrLf &
                    "FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId " & vbCrLf &
                    "WHERE  MediaArtists.ArtistId=@artistId AND [Log].SequenceBase>=@StartSequence " &
                    " AND [Log].MediaId<>@ignoreMediaId " &
                    " AND [Log].ItemStatus=@itemStatus  " & vbCrLf &
                    "AND [Log].SequenceBase<=@EndSequence ORDER BY [Log].SequenceBase,[Log].SequenceIndex "
                    sqlQuery = log.ProcessSqlString(sqlQuery)
                    ' One command is reused for all artists; only @artistId changes on each pass
                    ' through the loop.
                    Using command As New SqlClient.SqlCommand(sqlQuery, db)
                        command.Parameters.AddWithValue("@artistId", 0)
                        command.Parameters.AddWithValue("@StartSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.StartDateTime.ToUniversalTime))
                        command.Parameters.AddWithValue("@EndSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.EndDateTime.ToUniversalTime))
                        command.Parameters.AddWithValue("@itemStatus", LogItemStatusEnum.Played)
                        command.Parameters.AddWithValue("@ignoreMediaId", mediaId)

                        ' Each artist runs its own query, so a log row whose item lists two of
                        ' these artists adds to ArtistPlayCount once per matching artist.
                        Dim curArtistId As Integer
                        For Each curArtistId In artists
                            command.Parameters("@artistId").Value = curArtistId
                            Try
                                Using reader = Await command.ExecuteReaderAsync(ct)
                                    ' The day cache is reset for each artist because each artist's
                                    ' rows restart in sequence order.
                                    Dim curHourCount As ItemDayHourCount = Nothing
                                    While Await reader.ReadAsync(ct)
                                        Dim logDateLocal = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(reader, "SequenceBase", 0)).ToLocalTime
                                        If curHourCount IsNot Nothing AndAlso curHourCount.ScheduledDate <> logDateLocal.Date Then
                                            curHourCount = Nothing
                                        End If
                                        If curHourCount Is Nothing Then
                                            curHourCount = tmpHistory.Where(Function(i) i.ScheduledDate = logDateLocal.Date).FirstOrDefault
                                            If curHourCount Is Nothing Then
                                                'add a new record
                                                curHourCount = New ItemDayHourCount() With {.ScheduledDate = logDateLocal.Date}
                                                tmpHistory.Add(curHourCount)
                                            End If
                                        End If
                                        If curHourCount.HourCount(logDateLocal.Hour) Is Nothing Then
                                            ' A cell that does not exist yet is created with (0,
                                            ' 1) in this pass. A cell the item pass already
                                            ' created keeps its ItemPlayCount and increments
                                            ' ArtistPlayCount.
                                            curHourCount.HourCount(logDateLocal.Hour) = New ItemDayHourCount.HourCountClass(0, 1)
                                        Else
                                            If curHourCount.HourCount(logDateLocal.Hour).ArtistPlayCount = 0 Then
                                                curHourCount.HourCount(logDateLocal.Hour).ArtistPlayCount = 1
                                            Else
                                                curHourCount.HourCount(logDateLocal.Hour).ArtistPlayCount += 1
                                            End If
                                        End If
                                        ' With no media id the item column would stay empty, so it
                                        ' is copied from the artist count for the same hour.
                                        If mediaId <= 0 Then
                                            'item history will not have been read so set the Item Play Count for the hour
                                            If curHourCount.HourCount(logDateLocal.Hour) Is Nothing Then
                                                curHourCount.HourCount(logDateLocal.Hour) = New ItemDayHourCount.HourCountClass
                                            End If
                                            curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount = curHourCount.HourCount(logDateLocal.Hour).ArtistPlayCount
                                        End If
                                    End While
                                End Using
                            Catch ex As TaskCanceledException
                                Me.IsReadingScheduleHistory = False
                                Return False
                            Catch ex As Exception
                                ' A failure for one artist is reported and the loop moves on to
                                ' the next artist.
                                ___BRDebug.ReportError($"reading the Scheduled Log History from the database for first artist of Media Item {mediaId}", ex, True)
                            End Try
                        Next
                    End Using
                End If

                ' The grid is published only after both passes finish, which raises
                ' PropertyChanged and ScheduledHistoryChanged once.
                Me.ScheduledLogHistory = tmpHistory
            End Using
        Catch ex As Exception
            ' A connection or setup failure is reported (shown or not according to silentMode) and
            ' the method still falls through to return True, with ScheduledLogHistory left as
            ' Nothing if publishing had not happened yet.
            ___BRDebug.ReportError($"opening a connection to the database to read the Scheduled Log History for Media Item {mediaId}", ex, silentMode)
        End Try
        Me.IsReadingScheduleHistory = False
        Return True
    End Function

    ''' <summary>
    ''' Builds the same weekly grid as ReadScheduledLogHistoryAsync, but counts played rows of one
    ''' item type whose numbered Information column equals attributeNumber. It returns a
    ''' BooleanResult, whose message explains some failures.
    ''' </summary>
    Public Async Function ReadScheduledLogAttributeHistoryAsync(ByVal database As MyriadDatabase, ByVal stationId As Integer, ByVal startDateLocal As DateTime, endDateLocal As DateTime, itemType As MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer, ct As System.Threading.CancellationToken) As Task(Of BooleanResult)
        If database Is Nothing Then Return New BooleanResult(False)
        If stationId < 0 Then Return New BooleanResult(False)
        ' Only Songs, Links and Adverts pass; any other type returns a message before the reading
        ' flag or the history is touched.
        Select Case itemType
            Case MediaItemTypes.Advert, MediaItemTypes.Link, MediaItemTypes.Song
                'these types are OK
            Case Else
                Return New BooleanResult(False, "Item History can only be displayed for Songs, Links and Adverts")
        End Select
        Me.IsReadingScheduleHistory = True
        Me.ScheduledLogHistory = Nothing
        ' An unset start date (DateTime.MinValue) fails with no message.
        If startDateLocal = Nothing Then
            Me.IsReadingScheduleHistory = False
            Return New BooleanResult(False)
        End If

        'Read the History 
        Try
            Using db = Await database.GetNewDbConnectionAsync(False)
                If db Is Nothing Then
                    Me.IsReadingScheduleHistory = False
                    Return New BooleanResult(False, "Could not get a connection to the database")
                End If
                If ct.IsCancellationRequested = True Then
                    Me.IsReadingScheduleHistory = False
                    Return New BooleanResult(False)
                End If

                Dim tmpDate As DateTime
                tmpDate = StartOfWeek(startDateLocal)
                If tmpDate.Kind = DateTimeKind.Unspecified Then tmpDate = DateTime.SpecifyKind(tmpDate, DateTimeKind.Local)
                Dim tmpDate2 As DateTime
                tmpDate2 = StartOfWeek(endDateLocal).AddDays(6)
                If tmpDate2.Kind = DateTimeKind.Unspecified Then tmpDate2 = DateTime.SpecifyKind(tmpDate2, DateTimeKind.Local)
                Me.StartDateTime = tmpDate
                Me.EndDateTime = tmpDate2

                Dim tmpHistory As New List(Of ItemDayHourCount)

                tmpDate = Me.StartDateTime
                While tmpDate <= Me.EndDateTime
                    'Add a week of data
                    For i = 1 To 7
                        tmpHistory.Add(New ItemDayHourCount() With {.ScheduledDate = tmpDate})
                        tmpDate += TimeSpan.FromDays(1)
                    Next
                    'Add a week band
                    If tmpDate < Me.EndDateTime Then
                        tmpHistory.Add(New ItemDayHourCount())
                    End If
                End While

                ' The shared log is always requested with True here, whereas the item method
                ' passes silentMode.
                Dim log = database.GetSharedPlayoutLog(stationId, True)
                If log Is Nothing Then
                    Me.IsReadingScheduleHistory = False
                    Return New BooleanResult(False, "Could not open a connection to the scheduled Log")
                End If

                'Select the applicable log items
                Dim sqlQuery = "SELECT [Log].SequenceBase " &
                    "FROM [Log] " & vbCrLf &
                    "WHERE [Log].ItemType=@ItemType and [Log].SequenceBase>=@StartSequence " &
                    " AND [Log].ItemStatus=@itemStatus  " & vbCrLf &
                    "AND [Log].SequenceBase<=@EndSequence"
                ' A column name cannot be a SQL parameter, so it is built into the text from the
                ' enum's numeric value plus one. For example, an attribute type whose value is 0
                ' selects Information1, and value 2 selects Information3.
                sqlQuery = sqlQuery & String.Format(" AND Information{0}=@Information", attributeType + 1)
                sqlQuery = sqlQuery & " ORDER BY [Log].SequenceBase,[Log].SequenceIndex "
                sqlQuery = log.ProcessSqlString(sqlQuery)
                Using command As New SqlClient.SqlCommand(sqlQuery, db)
                    command.Parameters.AddWithValue("@ItemType", CInt(itemType))
                    ' The attribute value is passed as a parameter and compared with the selected
                    ' Information column.
                    command.Parameters.AddWithValue("@Information", attributeNumber)
                    command.Parameters.AddWithValue("@StartSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.StartDateTime.ToUniversalTime))
                    command.Parameters.AddWithValue("@EndSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(Me.EndDateTime.ToUniversalTime))
                    command.Parameters.AddWithValue("@itemStatus", LogItemStatusEnum.Played)
                    Try
                        Using reader = Await command.ExecuteReaderAsync(ct)
                            Dim curHourCount As ItemDayHourCount = Nothing
                            While Await reader.ReadAsync(ct)
                                Dim logDateLocal = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(reader, "SequenceBase", 0)).ToLocalTime
                                ' Rows are in sequence order, so the cached day entry is reused
                                ' until the local date changes, as in the item pass.
                                If curHourCount IsNot Nothing AndAlso curHourCount.ScheduledDate <> logDateLocal.Date Then
                                    curHourCount = Nothing
                                End If
                                If curHourCount Is Nothing Then
                                    curHourCount = tmpHistory.Where(Function(i) i.ScheduledDate = logDateLocal.Date).FirstOrDefault
                                    If curHourCount Is Nothing Then
                                        'add a new record
                                        curHourCount = New ItemDayHourCount() With {.ScheduledDate = logDateLocal.Date}
                                        tmpHistory.Add(curHourCount)
                                    End If
                                End If
                                If curHourCount.HourCount(logDateLocal.Hour) Is Nothing Then
                                    ' Only ItemPlayCount is filled here; this grid has no artist
                                    ' pass.
                                    curHourCount.HourCount(logDateLocal.Hour) = New ItemDayHourCount.HourCountClass(1, 0)
                                Else
                                    If curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount = 0 Then
                                        curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount = 1
                                    Else
                                        curHourCount.HourCount(logDateLocal.Hour).ItemPlayCount += 1
                                    End If
                                End If
                            End While
                        End Using
                    Catch ex As TaskCanceledException
                        Me.IsReadingScheduleHistory = False
                        Return New BooleanResult(False)
                    Catch ex As Exception
                        Me.IsReadingScheduleHistory = False
                        ' Unlike the item read, a query error ends the method with a failed
                        ' result, whose FailMessage comes from the error report.
                        Return New BooleanResult(False, ex) With {.FailMessage = ___BRDebug.ReportError("reading the Scheduled Log History from the database", ex, True)}
                    End Try
                End Using

                ' A cancellation that arrives after the reader finished still stops the grid from
                ' being published.
                If ct.IsCancellationRequested = True Then
                    Me.IsReadingScheduleHistory = False
                    Return New BooleanResult(False)
                End If

                Me.ScheduledLogHistory = tmpHistory
            End Using
        Catch ex As Exception
            Me.IsReadingScheduleHistory = False
            ' Setup errors return a failed result carrying the exception and the reported message,
            ' and IsReadingScheduleHistory is cleared first.
            Return New BooleanResult(False, ex) With {.FailMessage = ___BRDebug.ReportError("opening a connection to the database to read the Scheduled Log History", ex, True)}
        End Try
        Me.IsReadingScheduleHistory = False
        Return New BooleanResult(True)
    End Function
    ''' <summary>
    ''' Rebuilds RulesResults as three rules: item separation, artist separation, and item
    ''' separation on the previous and next day. Each rule is judged by its nearest play against the
    ''' station's warning thresholds. The checks run as parallel tasks, and their errors are
    ''' reported but do not change the True result.
    ''' </summary>
    Public Async Function CheckRulesAgainstScheduleHistoryAsync(database As MyriadDatabase, stationId As Integer, testDateLocal As DateTime, ct As System.Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)
        ' The collection is cleared first through DispatchService, so a call that fails the guards
        ' below leaves no rows from a previous item.
        DispatchService.Invoke(AddressOf RulesResults.Clear)
        If database Is Nothing Then Return False
        If Me.MediaItemViewModel Is Nothing Then Return False
        ' A MediaId equal to its type's default (Nothing) means there is no item to check.
        If MediaItemViewModel.MediaId = Nothing Then Return False

        ' All three rules start as OK, so a rule with no plays to check stays OK.
        Dim itemSepRule = New MediaItemInfoViewModel.RuleResult() With {.RuleName = "Item nearest Play ('Separation')", .Result = RuleResult.ResultEnum.OK}
        Dim artSepRule = New MediaItemInfoViewModel.RuleResult() With {.RuleName = "Other items by same Artist(s) nearest Play ('Separation')", .Result = RuleResult.ResultEnum.OK}
        Dim itemSepYestTomRule = New MediaItemInfoViewModel.RuleResult() With {.RuleName = "Item previous/next day nearest Play ", .Result = RuleResult.ResultEnum.OK}

        Dim settings = database.GetStationSettings(stationId, True)
        ' If the station's settings cannot be loaded, a new StationSettings for the station
        ' supplies the thresholds.
        If settings Is Nothing Then settings = New StationSettings(database, stationId)

        ' The rule rows are added before the tasks start, so the tasks can update the same objects
        ' the view already shows. Collection changes go through DispatchService.Invoke, but Result
        ' and RuleName are set directly from the worker tasks.
        DispatchService.Invoke(Sub()
                                   RulesResults.Clear()
                                   RulesResults.Add(itemSepRule)
                                   RulesResults.Add(artSepRule)
                                   RulesResults.Add(itemSepYestTomRule)
                               End Sub)
        Dim taskList As New Collections.Generic.List(Of Task)
        'Check Item Separation
        taskList.Add(Task.Run(Async Function() As Task(Of Boolean)
                                  'get the nearest plays for the item
                                  Dim result = Await Schedule.Scheduler.ReadNearestPlaysAsync(New Schedule.Scheduler.ReadNearestPlaysParams(Schedule.Scheduler.HistoryTypeEnum.Play, Nothing, database, stationId, testDateLocal.ToUniversalTime, TimeSpan.Zero, 1) With {.MediaId = MediaItemViewModel.MediaId, .IgnoreLogReference = Me._IgnoreLogReference}, silentMode)
                                  If result IsNot Nothing Then
                                      Dim plays = result.GetAllPlays()
                                      If plays.Count > 0 Then
                                          ' The nearest play is the one with the smallest absolute
                                          ' gap, on either side of the test date. For example,
                                          ' with a test time of 12:00 and plays at 10:30 and
                                          ' 14:00, the gaps are -1:30 and +2:00, so 10:30 is
                                          ' picked.
                                          Dim nearestPlay = (From d In plays Select scheduledDateLocal = d.ToLocalTime, separation = (d.ToLocalTime - testDateLocal) Order By Math.Abs(separation.Ticks)).FirstOrDefault
                                          ' TimeSpan custom formats show no sign, so a play 1:30
                                          ' before the test time is shown as "1h 30m 0s". The day
                                          ' part is added only when the gap is a day or more.
                                          Dim detail = New RuleResult($"{nearestPlay.scheduledDateLocal.ToString("g")} ({nearestPlay.separation.ToString(If(nearestPlay.separation.Days <> 0, "d'd 'h'h 'm'm 's's'", "h'h 'm'm 's's'"))})", RuleResult.ResultEnum.Info)
                                          ' The check is inclusive: with a 3-hour threshold, a
                                          ' 1.5-hour gap fails, and a gap of exactly 3 hours also
                                          ' fails.
                                          If (Math.Abs(nearestPlay.separation.TotalSeconds) <= settings.Scheduling.ItemSepWarningThreshold.TotalSeconds) Then
                                              itemSepRule.Result = RuleResult.ResultEnum.Failed
                                          Else
                                              itemSepRule.Result = RuleResult.ResultEnum.OK
                                          End If

                                          DispatchService.Invoke(Sub() itemSepRule.Details.Add(detail))
                                      End If
                                  End If
                                  Return True
                              End Function))

        'Check Item Separation on the previous and next day
        taskList.Add(Task.Run(Async Function() As Task(Of Boolean)
                                  'get the nearest plays for the item on the previous and next day
                                  Dim result = Await Schedule.Scheduler.ReadNearestPlaysAsync(New Schedule.Scheduler.ReadNearestPlaysParams(Schedule.Scheduler.HistoryTypeEnum.PlaysYesterdayTomorrow, Nothing, database, stationId, testDateLocal.ToUniversalTime, TimeSpan.Zero, 1) With {.MediaId = MediaItemViewModel.MediaId, .IgnoreLogReference = Me._IgnoreLogReference}, silentMode)
                                  If result IsNot Nothing Then
                                      With result
                                          If .PreviousPlaysUtc.Count > 0 Then
                                              ' Previous-day plays are measured against the same
                                              ' clock time one day earlier. For example, with a
                                              ' test time of Tuesday 14:00, a Monday 13:00 play
                                              ' gives a 1-hour gap.
                                              Dim nearestPlay = (From d In .PreviousPlaysUtc Select scheduledDateLocal = d.ToLocalTime, separation = (d.ToLocalTime - testDateLocal.AddDays(-1)) Order By Math.Abs(separation.Ticks)).FirstOrDefault
                                              Dim detail = New RuleResult($"{nearestPlay.scheduledDateLocal.ToString("g")} ({nearestPlay.separation.ToString(If(nearestPlay.separation.Days <> 0, "d'd 'h'h 'm'm 's's'", "h'h 'm'm 's's'"))})", RuleResult.ResultEnum.Info)
                                              ' The previous-day and next-day checks write the
                                              ' same Result; the next-day check does not clear
                                              ' a Failed result set here.
                                              If (Math.Abs(nearestPlay.separation.TotalSeconds) <= settings.Scheduling.ItemSepYestTomWarningThreshold.TotalSeconds) Then
                                                  itemSepYestTomRule.Result = RuleResult.ResultEnum.Failed
                                              Else
                                                  itemSepYestTomRule.Result = RuleResult.ResultEnum.OK
                                              End If

                                              DispatchService.Invoke(Sub() itemSepYestTomRule.Details.Add(detail))
                                          End If
                                          If .NextPlaysUtc.Count > 0 Then
                                              ' Next-day plays are measured against the test time
                                              ' plus one day.
                                              Dim nearestPlay = (From d In .NextPlaysUtc Select scheduledDateLocal = d.ToLocalTime, separation = (d.ToLocalTime - testDateLocal.AddDays(1)) Order By Math.Abs(separation.Ticks)).FirstOrDefault
                                              Dim detail = New RuleResult($"{nearestPlay.scheduledDateLocal.ToString("g")} ({nearestPlay.separation.ToString(If(nearestPlay.separation.Days <> 0, "d'd 'h'h 'm'm 's's'", "h'h 'm'm 's's'"))})", RuleResult.ResultEnum.Info)
                                              If (Math.Abs(nearestPlay.separation.TotalSeconds) <= settings.Scheduling.ItemSepYestTomWarningThreshold.TotalSeconds) Then
                                                  itemSepYestTomRule.Result = RuleResult.ResultEnum.Failed
                                              ElseIf itemSepYestTomRule.Result <> RuleResult.ResultEnum.Failed Then
                                                  itemSepYestTomRule.Result = RuleResult.ResultEnum.OK
                                              End If

                                              DispatchService.Invoke(Sub() itemSepYestTomRule.Details.Add(detail))
                                          End If
                                          ' The name gets a suffix only when the query returned a
                                          ' result with no plays on either side; a result of
                                          ' Nothing leaves the name unchanged.
                                          If .PreviousPlaysUtc.Count = 0 AndAlso .NextPlaysUtc.Count = 0 Then
                                              itemSepYestTomRule.RuleName += " - no plays previous/next day"
                                          End If
                                      End With
                                  End If
                                  Return True
                              End Function))

        ' Artist separation runs only when the first listed artist has a positive id; otherwise
        ' the rule is labelled as having no artist.
        If Me.MediaItemViewModel.MediaItem IsNot Nothing AndAlso Me.MediaItemViewModel.MediaItem.Artists.Count > 0 AndAlso Me.MediaItemViewModel.MediaItem.Artists.FirstOrDefault.ArtistId > 0 Then
            'Check Artist Separation
            taskList.Add(Task.Run(Async Function() As Task(Of Boolean)
                                      ' Artists are queried one after another inside a single
                                      ' task, and each play found adds a detail row tagged with
                                      ' the artist's name.
                                      For Each artist In Me.MediaItemViewModel.MediaItem.Artists
                                          'get the nearest Plays for the artist
                                          Dim result = Await Schedule.Scheduler.ReadNearestPlaysAsync(New Schedule.Scheduler.ReadNearestPlaysParams(Schedule.Scheduler.HistoryTypeEnum.PlaysByArtists, Nothing, database, stationId, testDateLocal.ToUniversalTime, TimeSpan.Zero, 1) With {.IgnoreMediaId = MediaItemViewModel.MediaId, .ArtistId = artist.ArtistId, .IgnoreLogReference = Me._IgnoreLogReference}, silentMode)
                                          If result IsNot Nothing Then
                                              Dim plays = result.GetAllPlays()
                                              If plays.Count > 0 Then
                                                  Dim nearestPlay = (From d In plays Select scheduledDateLocal = d.ToLocalTime, separation = (d.ToLocalTime - testDateLocal) Order By Math.Abs(separation.Ticks)).FirstOrDefault
                                                  Dim detail = New RuleResult($"{nearestPlay.scheduledDateLocal.ToString("g")} ({nearestPlay.separation.ToString(If(nearestPlay.separation.Days <> 0, "d'd 'h'h 'm'm 's's'", "h'h 'm'm 's's'"))}) ({artist.ArtistName})", RuleResult.ResultEnum.Info)
                                                  ' Failed is set but never reset here, so a single
                                                  ' artist within the threshold fails the whole rule.
                                                  If (Math.Abs(nearestPlay.separation.TotalSeconds) <= settings.Scheduling.ArtistSepWarningThreshold.TotalSeconds) Then
                                                      artSepRule.Result = RuleResult.ResultEnum.Failed
                                                  End If

                                                  DispatchService.Invoke(Sub() artSepRule.Details.Add(detail))
                                              End If
                                          End If
                                      Next
                                      Return True
                                  End Function))
        Else
            'Artist separation rule cannot be done as the media item has no artist
            artSepRule.RuleName += " - item has no artist"
            artSepRule.Result = RuleResult.ResultEnum.OK
        End If

        Try
            ' The tasks' Boolean results are not read; an exception from any task is reported
            ' under silentMode, and the method still returns True.
            Await Task.WhenAll(taskList)
        Catch ex As Exception
            ___BRDebug.ReportError($"checking the scheduling rules for the media Item {MediaItemViewModel.MediaId}", ex, silentMode)
        End Try

        Return True
    End Function

End Class
