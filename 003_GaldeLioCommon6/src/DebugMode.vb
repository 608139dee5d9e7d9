''' <summary>
''' Enumeration of the modes of debugging
''' </summary>
Public Enum DebugMode
    ''' <summary>
    ''' No debug output
    ''' </summary>
    Off = 0

    ''' <summary>
    ''' Normal debugging output
    ''' </summary>
    Normal = 5

    ''' <summary>
    ''' Maximum debugging output
    ''' </summary>
    Maximum = 10

    ''' <summary>
    ''' Special global disable for ad-hoc, not normally used - should Be filtered out.
    ''' </summary>
    AdHocDisable = 1000

    ' Levels named by callers across the suite: each sits at or between the levels above, so
    ' that filtering against the current mode treats it as its name says (1000 is never logged).
    None = 0
    D0Order5Warning = 0
    Critical = 1
    [Error] = 1
    Exception = 1
    ErrorDetail = 1
    Production = 1
    Release = 1
    Minimum = 1
    BareEssence = 1
    D2Order5Error = 2
    Warning = 2
    WarningContinue = 2
    Summary = 2
    MajorStep = 2
    Low = 2
    User = 5
    DeviceOnly = 5
    Standard = 5
    [Default] = 5
    Info = 5
    Information = 5
    Enabled = 5
    Visible = 5
    Display = 5
    Log = 5
    LogAndDisplay = 5
    PrintConsole = 5
    WriteToDebugFileOnly = 5
    Debug = 5
    DebugMessage = 5
    Level5 = 5
    D5 = 5
    Main = 5
    System = 5
    Configuration = 5
    Medium = 5
    Notifications = 5
    UserInterface = 5
    Logon = 5
    Login = 5
    Remote = 5
    News = 5
    Import = 5
    Importer = 5
    Directory = 5
    Directory6UI = 5
    Dropbox = 5
    Download = 5
    FileCopy = 5
    History = 5
    Scheduling = 5
    Replication = 5
    AudioMonitor = 5
    LogView = 5
    SegueEditor = 5
    Progress = 5
    Tasks = 5
    Engine = 5
    Media = 5
    MediaEng = 5
    MediaEngine = 5
    Recorder = 5
    Connections = 5
    Timing = 5
    Experimental = 5
    Event_In = 5
    DropItems = 5
    ReadMedia = 5
    SplitBreakActions = 5
    SplitBreakRequests = 5
    EnteringMediaLayer = 5
    Qae = 5
    Detail = 7
    Detailed = 7
    DetailedApplication = 7
    DatabaseDetail = 7
    Database = 7
    Method = 7
    Methods = 7
    MethodTrace = 7
    MethodTracking = 7
    [Function] = 7
    Functions = 7
    FunctionEntryExit = 7
    Calls = 7
    CallTrace = 7
    Entrance = 7
    [Exit] = 7
    ExitOnly = 7
    EnterExit = 7
    Enter_and_Exit = 7
    EntryExit = 7
    StartEnd = 7
    TraceLevel1_MethodEntryExit = 7
    Trace = 7
    TraceInfoMode = 7
    Flow = 7
    FlowDetail = 7
    InfoAdvanced = 7
    Extra = 7
    Enanched = 7
    Verbose = 8
    MethodAndVerbose = 8
    EntryExitVerbose = 8
    QaeVerbose = 8
    VerboseLevel5 = 8
    Trivial = 8
    Trivia = 8
    High = 9
    Max = 10
    All = 10
    AllLevel = 10
    Full = 10
    FullDebug = 10
    FullDebugging = 10
    UltraVerbose = 10
    ExtremeDebug = 10
    FINEST = 10
    Super = 10
    Debug_Message__Highest = 10
    NoConstraints = 10
    Ignore = 1000
End Enum
