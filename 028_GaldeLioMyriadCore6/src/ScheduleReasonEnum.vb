''' <summary>
''' Records why a schedule run happened, such as an empty or ending log, a user request, a command
''' or a task. The values run in one sequence from 0 to 24, with no aliases.
''' </summary>
Public Enum ScheduleReasonEnum
    StartingEmptyLog = 0
    EmergencyEndOfLog = 1
    UserAskedToFill = 2
    RemoteUserAskedToFill = 3
    CommandLineUtility = 4
    [Command] = 5
    ScheduleAhead = 6
    MyriadTask = 7

    ' Members the callers use, numbered on from the ones above.
    AdvertLogImport = 8
    AdvertSchedule = 9
    Analyse = 10
    AutoPlay = 11
    CallingGive = 12
    DailyBot = 13
    EmergencySchedule = 14
    LogImport = 15
    Music = 16
    None = 17
    ProgrammeManagerAction = 18
    ScheduleChange = 19
    ScheduleQuery = 20
    ScheduleUpdateClocks = 21
    SpecialRequest = 22
    StartUp = 23
    Unspecified = 24

End Enum
