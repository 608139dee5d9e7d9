' Exposes station rules, clocks and clock assignment sets from the local database's schedule
' storage to replication through the partner interface. Read methods await the asynchronous
' storage calls, passing True as a final argument, and wrap the returned data in an ObjectResult.
' Write methods call the synchronous storage writers and turn the storage's BooleanResult into an
' IntegerResult. On success that result carries the written object's reference; on failure it
' carries the failure.
Imports System.Security.Cryptography

Imports GaldeLio.Common6
Imports GaldeLio.Common6.BasicFunctions
Imports GaldeLio.Common6.DateTimeFunctions
Imports GaldeLio.Common6.IO
Imports GaldeLio.Common6.Serialization
Imports GaldeLio.Common6.Text
Imports GaldeLio.Dropbox
Imports GaldeLio.ILM.Client
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Replication
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6

Namespace Replication

  Partial Public Class MyriadDatabaseReplicationPartner
    Implements IReplicationPartner

#Region "IReplicationPartner members"

#Region "rules"


    ''' <summary>
    ''' Writes the rules synchronously behind an async signature. The reference is read from the
    ''' rules object after the write, so the caller gets whatever RulesReference holds once storage
    ''' returns.
    ''' </summary>
    Public Async Function WriteStationRulesAsync(ByVal rules As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.StationRules, ByVal flags As GaldeLio.MyriadDatabaseCore6.Schedule.Storage.WriteFlags) As System.Threading.Tasks.Task(Of GaldeLio.Common6.IntegerResult) Implements IReplicationPartner.WriteStationRulesAsync

      ' Awaiting an already completed task gives this Async function an Await without yielding, so
      ' the whole body still runs on the caller's thread.
      Await Task.CompletedTask

      Dim result As BooleanResult

      result = Me.MyriadDatabase.ScheduleStorage.WriteStationRules(rules, flags)

      If (result.Result) Then
        Return New IntegerResult(rules.RulesReference)
      Else
        ' On failure the IntegerResult is built from the BooleanResult, so the caller sees that
        ' failure instead of a reference.
        Return New IntegerResult(result)
      End If

    End Function

    ''' <summary>
    ''' Storage reports only a plain Boolean here, so the result is wrapped without any further
    ''' detail.
    ''' </summary>
    Public Async Function SetStationRulesAsDefaultAsync(ByVal stationId As Integer, ByVal rulesReference As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.SetStationRulesAsDefaultAsync

      Dim result As Boolean

      result = Await MyriadDatabase.ScheduleStorage.SetStationRulesAsDefaultAsync(stationId, rulesReference, True)

      Return New BooleanResult(result)

    End Function

#End Region

#Region "clocks"

    ''' <summary>
    ''' includeDeleted is passed straight through, so filtering of deleted clocks is left to
    ''' storage.
    ''' </summary>
    Public Async Function ReadClockInfosAsync(ByVal stationId As Integer, ByVal includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockInfo))) Implements IReplicationPartner.ReadClockInfosAsync

      Dim clockInfos As List(Of ClockInfo)

      clockInfos = Await MyriadDatabase.ScheduleStorage.ReadClockInfosAsync(stationId, includeDeleted, True)

      Return New ObjectResult(Of List(Of ClockInfo))(clockInfos)

    End Function

    Public Async Function ReadClockAsync(ByVal clockReference As Integer, ByVal attributesStationId As Integer, ByVal expandClockInClock As Boolean) As Task(Of ObjectResult(Of Clock)) Implements IReplicationPartner.ReadClockAsync

      Dim clock As Clock

      ' The second storage argument is left as Nothing; the attribute station and clock-in-clock
      ' expansion come from the caller.
      clock = Await MyriadDatabase.ScheduleStorage.ReadClockAsync(clockReference, Nothing, attributesStationId, expandClockInClock, True)

      Return New ObjectResult(Of Clock)(clock)

    End Function

    ''' <summary>
    ''' Uses the same pattern as WriteStationRulesAsync: a synchronous write, then ClockReference on
    ''' success or the failed BooleanResult otherwise.
    ''' </summary>
    Public Async Function WriteClockAsync(ByVal clock As GaldeLio.MyriadDatabaseCore6.Schedule.Clock, ByVal flags As GaldeLio.MyriadDatabaseCore6.Schedule.Storage.WriteFlags) As System.Threading.Tasks.Task(Of GaldeLio.Common6.IntegerResult) Implements IReplicationPartner.WriteClockAsync

      Await Task.CompletedTask

      Dim result As BooleanResult

      result = Me.MyriadDatabase.ScheduleStorage.WriteClock(clock, flags)

      If (result.Result) Then
        Return New IntegerResult(clock.ClockReference)
      Else
        Return New IntegerResult(result)
      End If

    End Function

#End Region

#Region "clock assignment sets"

    ''' <summary>
    ''' Returns the storage list unchanged inside an ObjectResult, with includeDeleted passed
    ''' through.
    ''' </summary>
    Public Async Function ReadClockAssignmentSetInfosAsync(ByVal stationId As Integer, ByVal includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockAssignmentSetInfo))) Implements IReplicationPartner.ReadClockAssignmentSetInfosAsync

      Dim clockAssignmentSetInfos As List(Of ClockAssignmentSetInfo)

      clockAssignmentSetInfos = Await Me.MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetInfosAsync(stationId, includeDeleted, True)

      Return New ObjectResult(Of List(Of ClockAssignmentSetInfo))(clockAssignmentSetInfos)

    End Function


    ''' <summary>
    ''' Reads a single set by its reference for the given station and wraps it unchanged.
    ''' </summary>
    Public Async Function ReadClockAssignmentSetAsync(ByVal setReference As Integer, ByVal stationId As Integer) As Task(Of ObjectResult(Of ClockAssignmentSet)) Implements IReplicationPartner.ReadClockAssignmentSetAsync

      Dim clockAssignmentSet As ClockAssignmentSet

      clockAssignmentSet = Await MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(setReference, stationId, True)

      Return New ObjectResult(Of ClockAssignmentSet)(clockAssignmentSet)

    End Function

#End Region


#End Region

  End Class


End Namespace
