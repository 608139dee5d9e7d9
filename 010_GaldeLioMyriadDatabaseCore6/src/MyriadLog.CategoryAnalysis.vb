' Predicts how often one item of a category would play, hour by hour, over a span of weeks, and
' finds log positions relative to a given log item. PrepareCategoryAnalysisHistoryAsync builds an
' empty grid with one entry per day and 24 zeroed hour slots in each. It hands the grid to
' PopulateCategoryAnalysisPredictionsAsync, which fills the play counts in place. It does this
' either by replaying one week of scheduled category history or by spacing plays at the category's
' turnover interval. Failures come back as result objects, not exceptions, and
' ReadNearestItemSequenceBaseByOffsetAsync queries the Log table on its own, apart from the grid.
#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports Statements"

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseEnums
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.MyriadPublicCore.DataModel
Imports GaldeLio.MyriadPublicData.MyriadPublicCore.Enums
Imports FluentFTP

#End Region

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged


#Region "Public Methods"

#Region "Category Analysis Methods"

    ''' <summary>
    ''' Builds the day and hour grid for the Category Analysis and populates it with the predicted plays.
    ''' </summary>
    Public Async Function PrepareCategoryAnalysisHistoryAsync(params As PrepareCategoryAnalysisHistoryParams) As Task(Of ObjectResult(Of PrepareCategoryAnalysisHistoryResult))

        ' Without a category attribute there is nothing to analyse, so an empty result is returned
        ' rather than a failure.
        If params?.Category?.Attribute Is Nothing Then Return New ObjectResult(Of PrepareCategoryAnalysisHistoryResult)()

        Try
            Dim result As New PrepareCategoryAnalysisHistoryResult With {.Predictions = New List(Of ItemDayHourCount)}

            Dim currentDate As Date = params.StartDateLocal.ToLocalTime()
            ' The grid holds NumberOfWeeks times seven days. For example, two weeks starting on
            ' the 1st give days 1 to 14 inclusive. Zero weeks give an empty grid, which the
            ' populate step then rejects as a failure.
            Dim lastDate As Date = currentDate.AddDays(params.NumberOfWeeks * 7).AddDays(-1)
            Dim dayInWeek As Integer = 1
            Dim weekNumber As Integer = 1

            Do While currentDate <= lastDate
                Dim dayCount As New ItemDayHourCount With {.ScheduledDate = currentDate}
                ' Only the first day of each seven-day block carries a week caption, so weeks are
                ' labelled 1, 2, 3 in the order they are built.
                If dayInWeek = 1 Then
                    dayCount.WeekCaption = ModGeneral.ToInvariantString(weekNumber)
                End If
                For hour As Integer = 0 To 23
                    ' Every hour slot must exist before populating, because the populate step
                    ' writes into HourCount(hour) without checking for Nothing.
                    If dayCount.HourCount(hour) Is Nothing Then
                        dayCount.HourCount(hour) = New ItemDayHourCount.HourCountClass(0, 0)
                    End If
                Next
                result.Predictions.Add(dayCount)
                dayInWeek += 1
                If dayInWeek = 8 Then
                    weekNumber += 1
                    dayInWeek = 1
                End If
                currentDate = currentDate.AddDays(1)
            Loop

            ' The grid is filled in place. A populate failure replaces the whole result, so a
            ' half-filled grid is never returned as a success.
            Dim populateResult As BooleanResult = Await PopulateCategoryAnalysisPredictionsAsync(params, result.Predictions)
            If populateResult?.FailOrExceptionMessage() > "" Then
                Return New ObjectResult(Of PrepareCategoryAnalysisHistoryResult)(populateResult)
            End If

            Return New ObjectResult(Of PrepareCategoryAnalysisHistoryResult)(result)
        Catch ex As Exception
            ' Unexpected errors are reported and returned inside the result instead of being
            ' rethrown to the caller.
            Dim errorMessage As String = ___BRDebug.ReportError("reading the Category Analysis History", ex, True, False)
            Return New ObjectResult(Of PrepareCategoryAnalysisHistoryResult)(errorMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Fills the predicted plays per hour, either from the scheduled history or from the category turnover.
    ''' </summary>
    Public Async Function PopulateCategoryAnalysisPredictionsAsync(params As PrepareCategoryAnalysisHistoryParams, predictions As List(Of ItemDayHourCount)) As Task(Of BooleanResult)

        If params?.Category Is Nothing Then
            Return New BooleanResult With {.FailMessage = My.Resources.DatabaseResources.CategoryNotSetText}
        End If
        If Not ModGeneral.HasItems(Of ItemDayHourCount)(predictions) Then
            Return New BooleanResult With {.FailMessage = My.Resources.DatabaseResources.NoPredictionsToPopulateText}
        End If

        ' Turnover values given explicitly in the parameters take precedence over the figures
        ' stored on the category.
        Dim itemsInCategory As Integer = If(params.TurnoverCalculationNumberOfItemsInCategory, params.Category.SchedulableItemCount)
        Dim itemsPerHour As Double = If(params.TurnoverCalculationItemsPerHour, params.Category.AverageCategoryPlaysPerHour)

        If params.Mode = CategoryAnalysisPredictionModeEnum.Historical Then
            Dim startDate As Date = params.StartDateLocal.ToLocalTime()
            Dim endDate As Date = startDate.AddDays(7).AddSeconds(-1)

            ' Only one week of history is read, from the start date up to one second before the
            ' same time seven days later. Every week of the grid reuses that one week.
            Dim historyResult As ObjectResult(Of List(Of ItemDayHourCount)) = Await ReadScheduledLogAttributeHistoryAsync(startDate, endDate, params.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, params.Category.CategoryNumber, False, CancellationToken.None)
            If historyResult?.FailOrExceptionMessage() > "" Then
                Return New BooleanResult(historyResult)
            End If

            Dim history As List(Of ItemDayHourCount) = historyResult.Result
            ' The counter carries on across hours and days instead of restarting. This imitates a
            ' rotation in which one particular item comes round once every itemsInCategory
            ' category plays. With three items and one category play in each of four hours, the
            ' item plays in the first and fourth hours.
            Dim itemsUntilNextPlay As Integer = 0
            Dim dayIndex As Integer = 0
            Try
                For Each prediction As ItemDayHourCount In predictions
                    For hour As Integer = 0 To 23
                        Dim playCount As Integer = 0
                        ' dayIndex wraps after seven, so each week of the grid repeats the same
                        ' historical week. A history list shorter than seven entries raises an
                        ' exception, which is reported and returned as a failure.
                        Dim historicalPlays As Integer = If(history(dayIndex)?.HourCount(hour)?.ItemPlayCount, 0)
                        For playIndex As Integer = 1 To historicalPlays
                            If itemsUntilNextPlay = 0 Then
                                playCount += 1
                                itemsUntilNextPlay = itemsInCategory - 1
                            Else
                                itemsUntilNextPlay -= 1
                            End If
                        Next
                        ' Highlighting marks every hour in which the category itself played, even
                        ' when the tracked item got no play there.
                        prediction.HourCount(hour).IsHighlit = historicalPlays > 0
                        prediction.HourCount(hour).ItemPlayCount = playCount
                    Next
                    dayIndex += 1
                    If dayIndex = 7 Then
                        dayIndex = 0
                    End If
                Next
            Catch ex As Exception
                Dim errorMessage As String = ___BRDebug.ReportError("populating the Category Analysis predictions", ex, True, False)
                Return New BooleanResult With {.FailMessage = errorMessage}
            End Try

            Return New BooleanResult(True)
        End If

        Dim playInterval As TimeSpan
        ' A non-positive rate or item count gives a zero interval, which leaves every hour at zero
        ' plays below.
        If itemsPerHour <= 0 OrElse itemsInCategory <= 0 Then
            playInterval = TimeSpan.Zero
        Else
            ' The interval is the time taken to cycle through the whole category. For example, 50
            ' items at 2 plays per hour give 25 hours, rounded to two decimals of an hour.
            playInterval = TimeSpan.FromHours(Math.Round(itemsInCategory / itemsPerHour, 2))
        End If

        ' The first play falls in the first hour of the first day, and each later play is due one
        ' interval after the previous due time.
        Dim nextPlayTime As Date = predictions.FirstOrDefault().ScheduledDate
        For Each prediction As ItemDayHourCount In predictions
            Dim predictionDate As Date = prediction.ScheduledDate
            For hour As Integer = 0 To 23
                Dim hourTime As Date = predictionDate.AddHours(hour)
                prediction.HourCount(hour).IsHighlit = False
                If playInterval > TimeSpan.Zero Then
                    ' At most one play is recorded per hour slot. With a 25-hour interval starting
                    ' at midnight, plays fall at 00:00 on day one, 01:00 on day two, 02:00 on day
                    ' three and so on.
                    If hourTime >= nextPlayTime Then
                        prediction.HourCount(hour).ItemPlayCount = 1
                        nextPlayTime = nextPlayTime.Add(playInterval)
                    Else
                        prediction.HourCount(hour).ItemPlayCount = 0
                    End If
                Else
                    prediction.HourCount(hour).ItemPlayCount = 0
                End If
            Next
        Next

        Return New BooleanResult(True)
    End Function

#End Region

#Region "Log Related Methods"

    ''' <summary>
    ''' Reads the sequence base of the log item that lies the given number of items before or after a sequence.
    ''' </summary>
    ''' <param name="maxOffset">
    ''' The number of items to move; positive moves forward, negative moves back.
    ''' </param>
    ''' <param name="maxHours">
    ''' The hours added to the sequence base to give the furthest sequence base to look at.
    ''' </param>
    Public Async Function ReadNearestItemSequenceBaseByOffsetAsync(sequenceBase As LogItemSequence, maxOffset As Integer, maxHours As Integer) As Task(Of Integer) Implements ILog.ReadNearestItemSequenceBaseByOffsetAsync

        Dim selectClause As String = ""
        ' The search bound comes from converting the sequence base to UTC time, adding maxHours
        ' and converting back. For a backward search, maxHours has to be zero or negative for any
        ' earlier row to pass the bound.
        Dim furthestUtcSequenceBaseOffset As Date = LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase.SequenceBase).AddHours(maxHours)
        Dim furthestSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(furthestUtcSequenceBaseOffset)
        ' An offset of zero only confirms that the exact item exists and returns its own sequence
        ' base.
        If maxOffset = 0 Then
            selectClause = $"SELECT TOP 1 SequenceBase FROM [Log] WHERE [SequenceBase]=@SequenceBase AND [SequenceIndex]=@SequenceIndex"
        Else
            ' Rows after the given item are sorted by sequence base, then by index, and maxOffset
            ' minus one of them are skipped. So an offset of 1 returns the item right after the
            ' given one, and 3 returns the third one after it.
            If maxOffset > 0 Then
                selectClause = $"SELECT SequenceBase FROM [Log] 
WHERE (sequencebase<=@furthestSequenceBase AND   ((SequenceBase=@SequenceBase AND SequenceIndex>@SequenceIndex) OR (SequenceBase>@SequenceBase)) )
ORDER BY SequenceBase ASC,SequenceIndex ASC
OFFSET     {Math.Abs(maxOffset)}-1 ROWS       -- skip 10 rows
FETCH NEXT 1 ROWS ONLY; -- take 10 rows"
            Else
                ' The backward search mirrors this in descending order, so an offset of -1 returns
                ' the item just before the given one.
                selectClause = $"SELECT SequenceBase FROM [Log] 
WHERE (sequencebase>=@furthestSequenceBase AND   ((SequenceBase=@SequenceBase AND SequenceIndex<@SequenceIndex) OR (SequenceBase<@SequenceBase)) )
ORDER BY SequenceBase DESC,SequenceIndex DESC
OFFSET     {Math.Abs(maxOffset)}-1 ROWS       -- skip 10 rows
FETCH NEXT 1 ROWS ONLY; -- take 10 rows"
            End If
        End If
        selectClause = ProcessSqlString(selectClause)

        Try
            Using sqlConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using sqlCommand As New SqlCommand(selectClause, sqlConnection)
                    ' All three parameters are added whichever query was chosen; SQL Server
                    ' ignores the ones a query does not reference.
                    sqlCommand.Parameters.Add("@furthestSequenceBase", SqlDbType.Int).Value = furthestSequenceBase
                    sqlCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase.SequenceBase
                    sqlCommand.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = sequenceBase.SequenceIndex
                    Try
                        Dim scalar As Object = Await GaldeLio.Common6.DatabaseMethods.ExecuteScalarRetryAsync(sqlCommand, 5, 250)
                        ' Returning Nothing from an Integer function yields 0. A missing row, a
                        ' failed query and a connection failure therefore all come back as 0.
                        If scalar Is Nothing Then Return Nothing
                        Return CInt(scalar)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region

#End Region

End Class
