Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Namespace Reports.SchedulingReports

    ''' <summary>
    ''' Lists, hour by hour over the run dates, the clock each hour is assigned, chosen as the
    ''' scheduler chooses it: the assignment set that applies to the hour, else the default set.
    ''' </summary>
    Public Class ClockAssignmentsReport
        Inherits ReportBase

        Private ReadOnly _MyriadDatabase As MyriadDatabase
        Private ReadOnly _StationId As Integer

        Public Property DirectoryDatabase As DirectoryDatabase

        Public Sub New(database As MyriadDatabase, stationId As Integer)
            _MyriadDatabase = database
            _StationId = stationId
        End Sub

        Public Overrides ReadOnly Property StationId As Integer
            Get
                Return _StationId
            End Get
        End Property

        Public Overrides ReadOnly Property UsesRunDates As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Threading.Tasks.Task(Of Boolean)
            Try
                Dim station = _MyriadDatabase.GetStationInfo(_StationId)
                If station Is Nothing Then Return False
                Dim schedulePlus = Await _MyriadDatabase.IsStationFeatureEnabledAsync(_StationId, EnablerCodeFeaturesFlags.SchedulePlus)
                Dim elements = Await _MyriadDatabase.ScheduleStorage.ReadScheduleElementsAsync(Storage.ScheduleElementTypeEnum.ClockAssignmentSets, station.FamilyStationId, False, Nothing, SilentMode)
                If elements Is Nothing Then Return False
                Dim sets = elements.OfType(Of ClockAssignmentSetInfo).ToList
                Dim defaultSet = sets.FirstOrDefault(Function(s) s.IsDefault)
                Dim fullSets As New Dictionary(Of Integer, ClockAssignmentSet)

                Dim presenterNames As New Dictionary(Of Integer, String)
                If DirectoryDatabase IsNot Nothing Then
                    For Each contact In If(Await DirectoryDatabase.ReadContactNamesAsync(True), New List(Of KeyValuePair(Of Integer, String)))
                        presenterNames(contact.Key) = contact.Value
                    Next
                End If

                Dim hourUtc = New Date(StartDateUtc.Year, StartDateUtc.Month, StartDateUtc.Day, StartDateUtc.Hour, 0, 0, DateTimeKind.Utc)
                Do While hourUtc <= EndDateUtc
                    ct.ThrowIfCancellationRequested()
                    Dim hourSet = If(sets.FirstOrDefault(Function(s) s.IsApplicable(hourUtc)), defaultSet)
                    Dim item As New ClockAssignmentReportItem With {.HourDateTimeUtc = hourUtc}
                    If hourSet IsNot Nothing Then
                        Dim fullSet As ClockAssignmentSet = Nothing
                        If Not fullSets.TryGetValue(hourSet.SetReference, fullSet) Then
                            fullSet = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(hourSet.SetReference, station.FamilyStationId, SilentMode)
                            fullSets(hourSet.SetReference) = fullSet
                        End If
                        item.AssignmentSetName = hourSet.SetName
                        Dim assignment = fullSet?.GetHourAssignment(hourUtc.ToLocalTime, schedulePlus)
                        If assignment IsNot Nothing Then
                            item.WeekNumber = assignment.WeekNumber
                            item.ClockName = assignment.ClockInfo?.ClockName
                            item.PresenterNames = String.Join(", ", If(assignment.ClockInfo?.ShowPresenters, New List(Of Integer)).Select(Function(p) If(presenterNames.ContainsKey(p), presenterNames(p), p.ToString)))
                            If Not String.IsNullOrEmpty(assignment.ClockInfo?.ShowTitle) Then item.PresenterNames = String.Join(" - ", {assignment.ClockInfo.ShowTitle, item.PresenterNames}.Where(Function(s) s > ""))
                        End If
                    End If
                    item.Reference = hourUtc
                    item.FirstColumn = hourUtc.ToLocalTime.ToString("g")
                    item.SecondColumn = item.ClockName
                    results.Add(item)
                    hourUtc = hourUtc.AddHours(1)
                Loop
                Return True
            Catch ex As OperationCanceledException
                Throw
            Catch ex As Exception
                ReportError("reading the clock assignments", ex, SilentMode, True)
                Return False
            End Try
        End Function

    End Class

    Public Class ClockAssignmentReportItem : Inherits ReportItem
        Public Property HourDateTimeUtc As Date
        Public Property AssignmentSetName As String
        Public Property WeekNumber As Integer
        Public Property ClockName As String
        Public Property PresenterNames As String
    End Class

End Namespace
