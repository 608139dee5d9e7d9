Public Enum ScheduleReasonEnum
    ''' <summary>
    ''' StartingEmptyLog is 0, so an unset reason reads as StartingEmptyLog.
    ''' </summary>
    StartingEmptyLog = 0
    EmergencyEndOfLog = 1
    UserAskedToFill = 2
    RemoteUserAskedToFill = 3
    CommandLineUtility = 4
    [Command] = 5
    ScheduleAhead = 6
    MyriadTask = 7
End Enum
