Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6

Namespace Scheduling
''' <summary>
''' Works on one station's shared playout log for one user. UnScheduleAsync either deletes whole
''' hours from the log, or blanks the song and link items whose categories match, and can then
''' remove adverts.
''' </summary>
Public Class UnScheduler
    Private ReadOnly _ObjectWatcher As New GaldeLio.Common6.Metrics.ObjectWatcher(Me)

    ''' <summary>
    ''' Kept private so that an instance can only be made through the public constructor, which
    ''' fills every read-only field.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' The order matters: AttributesStationId and PlayoutLog are derived from database and
    ''' stationId, so those must be assigned first. A Nothing database would throw at the attributes
    ''' lookup, before any field depends on it.
    ''' </summary>
    Public Sub New(database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser)
        Me.MyriadDatabase = database
        Me.StationId = stationId
        Me.AttributesStationId = database.GetStationAttributesId(stationId)
        Me.PlayoutLog = Me.MyriadDatabase.GetSharedPlayoutLog(Me.StationId, True)
        Me.CurrentUser = currentUser
    End Sub

    ''' <summary>
    ''' These fields are set once in the constructor. Every call to UnScheduleAsync reuses the same
    ''' log, station and user.
    ''' </summary>
    Public ReadOnly MyriadDatabase As MyriadDatabase
    Public ReadOnly StationId As Integer
    Public ReadOnly AttributesStationId As Integer
    Public ReadOnly PlayoutLog As MyriadLog
    Public ReadOnly CurrentUser As MyriadUser

    ''' <summary>
    ''' With no params it returns a failed result with a message. Under RemoveAllItems it deletes
    ''' hours through DeleteHoursAsync and returns whether anything went. Otherwise it blanks
    ''' matching items and optionally removes adverts. Only that second path catches exceptions;
    ''' errors in the delete path reach the caller.
    ''' </summary>
    Public Async Function UnScheduleAsync(params As UnScheduleParams) As Task(Of UnScheduleResult)

        ' Each return path below calls DebugMode.ExitMethod to pair with this call.
        DebugMode.EnterMethod()

        If params Is Nothing Then
            DebugMode.ExitMethod("No Params")
            Return New UnScheduleResult(False, My.Resources.DatabaseResources.NoParametersSuppliedText)
        End If

        ' Only the unrestricted delete branch assigns this; the hour-by-hour branch tracks its own
        ' flag.
        Dim itemsRemoved As Boolean = False

        With params
            ' Progress is the share of the ticks from FirstHourUtc to LastHourUtc. A single hour
            ' gives a span of 0, so 1 is used and progress stays 0.
            Dim spanTicks As Long = Math.Max(1, .LastHourUtc.Ticks - .FirstHourUtc.Ticks)
            If .RemoveAllItems Then

                Dim progress As ProgressClass = .Progress
                ' The UnScheduling action is added only when the caller's progress has no actions
                ' yet, so an action list the caller already set up is reused as is.
                If progress IsNot Nothing AndAlso progress.Actions.Count = 0 Then
                    progress.AddAction(My.Resources.DatabaseResources.UnSchedulingText)
                End If

                Dim itemWasRemoved As Boolean = False

                ' With restrictions the range is deleted one hour at a time so restricted hours
                ' can be left out; without them the whole range goes in one call.
                If params.HasAnyHourRestrictions() Then
                    Dim hourCandidate = .FirstHourUtc

                    While hourCandidate <= .LastHourUtc

                        ' Example: with FirstHourUtc at 00:00 and LastHourUtc at 04:00, the span
                        ' is four hours of ticks, so the 02:00 hour gives 50. It is reported after
                        ' that hour's delete, so the 04:00 hour reports 100.
                        Dim hourPercentComplete As Double = (100 * (hourCandidate.Ticks - .FirstHourUtc.Ticks) / spanTicks)

                        ' The hour must be advanced before Continue While, or the loop would test
                        ' the same hour forever.
                        If params.IsHourRestricted(hourCandidate) Then
                            DebugMode.Append($"Skipping {hourCandidate.ToLocalTime} due to DayHourRestrictions")
                            hourCandidate += TimeSpan.FromHours(1)
                            Continue While
                        End If
                        ' FirstHourUtc and LastHourUtc are both set to the candidate, so each call
                        ' deletes exactly one hour. SilentMode selects Silent reporting instead of
                        ' Normal.
                        Dim hourWasRemoved As Boolean = Await PlayoutLog.DeleteHoursAsync(New MyriadLog.DeleteHoursParams() With {.CurrentUser = CurrentUser, .FirstHourUtc = hourCandidate, .LastHourUtc = hourCandidate, .Reason = MyriadLog.DeleteHoursParams.DeleteHoursReasonEnum.UserRemoved}, If(.SilentMode, MyriadLog.ImportLogReportingEnum.Silent, MyriadLog.ImportLogReportingEnum.Normal), progress)
                        ' The flag stays True once any single hour reports a removal.
                        If hourWasRemoved Then
                            itemWasRemoved = True
                        End If

                        If .Progress IsNot Nothing Then .Progress.CurrentActionProgress = hourPercentComplete

                        hourCandidate += TimeSpan.FromHours(1)
                    End While

                    DebugMode.ExitMethod()

                    ' Returns here, so the shared return below is reached only from the
                    ' unrestricted branch.
                    Return New UnScheduleResult(itemWasRemoved)
                Else
                    ' Deletes the whole range in one call, passing the same reason, user and
                    ' reporting mode as the per-hour path.
                    Dim hourWasRemoved As Boolean = Await PlayoutLog.DeleteHoursAsync(New MyriadLog.DeleteHoursParams() With {.CurrentUser = CurrentUser, .FirstHourUtc = params.FirstHourUtc, .LastHourUtc = params.LastHourUtc, .Reason = MyriadLog.DeleteHoursParams.DeleteHoursReasonEnum.UserRemoved}, If(.SilentMode, MyriadLog.ImportLogReportingEnum.Silent, MyriadLog.ImportLogReportingEnum.Normal), progress)
                    itemsRemoved = hourWasRemoved

                End If
                DebugMode.ExitMethod()
                Return New UnScheduleResult(itemsRemoved)
            Else
                ' The Try covers both category blanking and advert removal. Any exception is
                ' turned into a failed result, and Finally runs ExitMethod on success as well.
                Try
                    Dim firstHour As DateTime
                    Dim percentComplete As Double

                    ' When neither category list has entries, the log is not read at all and
                    ' control goes straight to the advert step.
                    If (.SongCategoriesToUnSchedule IsNot Nothing AndAlso .SongCategoriesToUnSchedule.Count > 0) OrElse (.LinkCategoriesToUnSchedule IsNot Nothing AndAlso .LinkCategoriesToUnSchedule.Count > 0) Then
                        ' One connection is opened for the whole hour loop and shared by every
                        ' WriteItem call; it is disposed at End Using, even on an exception.
                        Using connection As Data.SqlClient.SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                            firstHour = .FirstHourUtc
                            Do While firstHour <= .LastHourUtc

                                ' Computed before the hour is read, so it reflects the hours
                                ' already started: the first hour reports 0.
                                percentComplete = (100 * (firstHour.Ticks - .FirstHourUtc.Ticks) / spanTicks)

                                If params.IsHourRestricted(firstHour) Then
                                    DebugMode.Append($"Skipping {firstHour.ToLocalTime} due to DayHourRestrictions")
                                    firstHour += TimeSpan.FromHours(1)
                                    Continue Do
                                End If

                                ' Reads every item from the start index to the last index of this
                                ' one hour.
                                Dim items As LogItems = PlayoutLog.ReadItems(MyriadLog.GetSequenceWithHourStartIndex(firstHour), MyriadLog.GetSequenceWithLastIndex(firstHour), 0, Nothing, .SilentMode)
                                If .Progress IsNot Nothing Then .Progress.CurrentActionProgress = percentComplete
                                If items IsNot Nothing Then

                                    For Each item As LogItem In items
                                        With item
                                            ' Only songs and links are considered; items of any
                                            ' other type are left unchanged.
                                            Select Case .ItemType
                                                Case MyriadItemTypes.Song, MyriadItemTypes.Link
                                                    Dim types As List(Of Integer)

                                                    ' The list is chosen by item type, so a song is
                                                    ' never matched against link categories even when
                                                    ' the song list is empty.
                                                    If .ItemType = MyriadItemTypes.Song Then
                                                        types = params.SongCategoriesToUnSchedule
                                                    Else
                                                        types = params.LinkCategoriesToUnSchedule
                                                    End If
                                                    If types IsNot Nothing AndAlso types.Count > 0 Then
                                                        Dim attributes = item.SchedulerSettings.GetScheduledAttributes(AttributeTypeInfo.AttributesTypeEnum.Category)

                                                        If attributes IsNot Nothing AndAlso attributes.Count > 0 Then
                                                            ' Any shared category number is enough to match.
                                                            ' Example: attributes {3, 7} against types {7, 9}
                                                            ' share 7, so the item is blanked.
                                                            If attributes.Intersect(types.Select(Function(i) i)).Any Then
                                                                ' The item keeps its place in the log but is marked
                                                                ' Bad and loses its title, artists, media and
                                                                ' references.
                                                                .ItemStatus = LogItemStatusEnum.Bad
                                                                .ItemTitle = Nothing
                                                                .ItemTitleId = 0
                                                                .ForceItemSubTitle = Nothing
                                                                .Artists.Clear()
                                                                .ForceItemSubTitle = Nothing
                                                                .MediaId = 0
                                                                .MediaExternalReference = Nothing
                                                                .ExtSchedulerReference = Nothing
                                                                .ItemReference = Nothing
                                                                .LegacyReference = Nothing

                                                                ' When the first scheduled category is -101,
                                                                ' information slots 2 to 6 are cleared to Nothing.
                                                                If item.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category) = -101 Then
                                                                    For i = 2 To 6
                                                                        item.Information(i) = 0
                                                                        item.InformationString(i) = Nothing
                                                                    Next
                                                                End If

                                                                ' Slot 1 is cleared for every matched item, whatever
                                                                ' its category or simulcast state.
                                                                .Information(1) = 0
                                                                .InformationString(1) = Nothing
                                                                ' For simulcast items, slots 2 to 6 are cleared to
                                                                ' empty strings, and the first category for
                                                                ' AttributesStationId is set to -2.
                                                                If .SchedulerSettings.IsSimulcastItem Then
                                                                    For i = 2 To 6
                                                                        .Information(i) = 0
                                                                        .InformationString(i) = ""
                                                                    Next

                                                                    .SetFirstScheduledAttribute(AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, -2)
                                                                End If
                                                                ' Timing, volume and trim data are reset, with the
                                                                ' play rate returned to 1, so no setting from the
                                                                ' removed media carries over.
                                                                .StartOffset = Nothing
                                                                .ExtroOffset = Nothing
                                                                .VolumePoints = Nothing
                                                                .AutoTrimMode = LogItem.AutoTrimModeEnum.None
                                                                .AutoTrim = Nothing
                                                                .AutoTrimPlayRate = 1
                                                                .ActualLength = Nothing
                                                                ' The edit time uses local time, while the hours
                                                                ' being walked are UTC.
                                                                .LastModifiedDateTime = DateTime.Now
                                                                .LastEditLocationId = MyriadDatabase.LocationId
                                                                .Notes.Clear()
                                                                .InformationLevel = LogItemAdditionalInfoEnum.None
                                                                ' Marked as needing a save before it is written with
                                                                ' the UnSchedulingItem reason.
                                                                .SaveNeeded = True

                                                                ' Each matched item is written at once over the
                                                                ' shared connection, rather than being batched per
                                                                ' hour.
                                                                PlayoutLog.WriteItem(connection, Nothing, New MyriadLog.WriteItemParams(item, False, params.SilentMode) With {.WriteReason = ILog.ItemChangeTypeEnum.UnSchedulingItem})
                                                            End If
                                                        End If
                                                    End If
                                            End Select
                                        End With
                                    Next
                                End If
                                ' Advances to the next hour; the loop ends after the hour equal to
                                ' LastHourUtc has been handled.
                                firstHour += TimeSpan.FromHours(1)
                            Loop

                        End Using

                        ' Set to 100 only when the category loop ran.
                        If .Progress IsNot Nothing Then .Progress.CurrentActionProgress = 100

                    End If

                    ' Adverts are removed across the full range. Hour restrictions are not checked
                    ' here.
                    If .RemoveAdverts Then
                        Dim deleteAdverts As MyriadLog.RemoveAdvertsParams = New MyriadLog.RemoveAdvertsParams(.FirstHourUtc, .LastHourUtc, True, CurrentUser, params.Reason)
                        ' A separate progress item is created and passed to RemoveAdvertsAsync
                        ' even when params has no Progress to attach it to.
                        Dim progressItem As New ProgressItem(My.Resources.SchedulingResources.RemoveAdvertsText)
                        .Progress?.AddAction(progressItem)
                        Await PlayoutLog.RemoveAdvertsAsync(deleteAdverts, progressItem, .SilentMode)
                    End If

                    ' Returns True whether or not any item matched, unlike the delete path, which
                    ' reports whether anything was removed.
                    Return New UnScheduleResult(True)

                Catch ex As Exception
                    ' The reported error text becomes the failure message, so callers receive the
                    ' same text that DebugMode produced.
                    Dim errorText = DebugMode.ReportError(My.Resources.DatabaseResources.UnschedulingFromLogText, ex, params.SilentMode)
                    Return New UnScheduleResult(False, errorText)
                Finally
                    DebugMode.ExitMethod()
                End Try

            End If

        End With

    End Function



End Class

''' <summary>
''' Holds the options for one scheduling run, with most switches defaulting to True. It also holds
''' ordered category and export lists and optional day-hour restrictions.
''' </summary>
Public Class ScheduleLogSettings
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Pairs a category number with an active flag that starts as True.
    ''' </summary>
    Public Class ScheduleCategorySettings
        Public Sub New()
        End Sub
        <DataMember>
        Public Property CategoryNumber As Integer

        ''' <summary>
        ''' DefaultValue(True) matches the initializer, so tools that read ComponentModel attributes
        ''' treat True as the unchanged value.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        <DefaultValue(True)>
        Public Property IsActive As Boolean = True
    End Class

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property CreateSchedule As Boolean = True

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property RemoveAllItems As Boolean = True

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property ScheduleSongs As Boolean = True

    ''' <summary>
    ''' Carries no DataMember attribute. It starts as an empty list, so a new instance never holds
    ''' Nothing here.
    ''' </summary>
    Public Property SongCategoryOrder As List(Of ScheduleCategorySettings) = New List(Of ScheduleCategorySettings)

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property ScheduleLinks As Boolean = True

    Public Property LinkCategoryOrder As List(Of ScheduleCategorySettings) = New List(Of ScheduleCategorySettings)

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property ScheduleAdverts As Boolean = True
    ''' <summary>
    ''' Unlike its neighbours, this has no EmitDefaultValue:=False, so its value is emitted even
    ''' when False.
    ''' </summary>
    <DataMember()>
    Public Property ShowScheduledLog As Boolean = True

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property RefreshLog As Boolean = True

    <DataMember()>
    Public Property ShowWarnings As Boolean = True

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(True)>
    Public Property SendToStationExports As Boolean = True

    Public Property StationExportsOrder As List(Of StationExportSettings) = New List(Of StationExportSettings)

    ''' <summary>
    ''' Not initialised, so it stays Nothing until it is assigned or deserialised.
    ''' </summary>
    <DataMember()>
    Public Property DayHourRestrictions As Dictionary(Of Integer, GaldeLio.MyriadMediaEngineCore6.DayHourRestriction)

    ''' <summary>
    ''' Pairs an export reference number with an active flag that starts as True.
    ''' </summary>
    Public Class StationExportSettings
        Public Sub New()

        End Sub
        <DataMember()>
        Public Property Reference As Integer
        <DataMember(EmitDefaultValue:=False)>
        <DefaultValue(True)>
        Public Property IsActive As Boolean = True
    End Class

End Class

End Namespace
