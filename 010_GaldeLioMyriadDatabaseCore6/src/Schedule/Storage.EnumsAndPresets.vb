' Declares the enumerations and the change-notification delegate that the partial Storage class
' uses for reading deck items, writing and naming schedule element kinds. It also declares a small
' type that pairs a preset name with schedule log settings.
Imports System.Data.SqlClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Schedule.Checklist
Imports GaldeLio.MyriadCore6.Schedule.Clocks
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports System.ComponentModel

Namespace Schedule

    Partial Public Class Storage
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Name is an alias of ItemTitle, so both equal 0 and cannot be told apart once stored.
        ''' </summary>
        Public Enum ReadDeckItemsOrderEnum
            ItemTitle
            Position
            Name = ItemTitle
        End Enum

        Public Delegate Sub ScheduleElementChangedEventHandler(ByVal sender As Storage, ByVal elementType As Storage.ScheduleElementTypeEnum, ByVal reference As Integer)

        ''' <summary>
        ''' Values are combined with Or: WriteInfoOnly is 2, InhibitAutoUpdateLastModified is 8 and
        ''' Guids is 16. UpdateLastModifiedTime equals None (0), so it sets no bit and just means
        ''' the inhibit bit is absent.
        ''' </summary>
        <Flags> Public Enum WriteFlags
            None
            WriteInfoOnly = &H1 << 1
            InhibitAutoUpdateLastModified = &H1 << 3
            Guids = &H1 << 4
            ' Writing without InhibitAutoUpdateLastModified updates the last modified time.
            UpdateLastModifiedTime = None
        End Enum

        ''' <summary>
        ''' The four described members take 0 to 3, and most aliases reuse those values, so
        ''' ScheduleEvent equals ClockAssignmentSets (3). ClockTemplate, Clock_SchedulePlus and
        ''' ClockForecast take 4, 6 and 7.
        ''' </summary>
        Public Enum ScheduleElementTypeEnum
            <Description("Station Rules")>
            StationRules
            <Description("Clocks")>
            Clocks
            <Description("Clocks with Station Rules")>
            ClocksWithRules
            <Description("Clock Assignments")>
            ClockAssignmentSets
            Clock = Clocks
            ClockAssignmentSet = ClockAssignmentSets
            ClockTemplate = 4
            DaySchedule = ClockAssignmentSets
            Clock_SchedulePlus = 6
            ClockForecast = 7
            ScheduleTracklist = Clocks
            ScheduleRuleset = ClocksWithRules
            ScheduleEvent = ClockAssignmentSets
            ScheduleTrackEntry = StationRules
        End Enum

    End Class

    ''' <summary>
    ''' Both auto-properties stay Nothing until assigned.
    ''' </summary>
    Public Class SchedulingPreset

        Public Property PresetName As String
        Public Property Settings As Scheduling.ScheduleLogSettings

    End Class

End Namespace
