Imports GaldeLio.MyriadCore6

Public Interface IQae
    ''' <summary>
    ''' Change mode
    ''' </summary>
    Function ChangeModeAsync(params As ChangeModeParams) As Task(Of Boolean)
    Sub ChangeToStandbyMode(reason As ChangeModeReasonEnum, clearNonRunningItems As Boolean)
    Function CheckOverridePlayerCommand(playerNo As Integer, ByRef playerMode As GaldeLio.MyriadMediaEngineCore6.MediaPlayerState.StatusEnum) As Boolean
    Property SharedSettings As SharedSettings
    Property AppCallback As IAppCallback
    ''' <summary>
    ''' The keyboard's commands: toggle between automated and manual, switch the current item's
    ''' chain type, pre-cue, and go (its parameter says why).
    ''' </summary>
    ReadOnly Property ToggleModeCommand As Prism.Commands.DelegateCommand
    ReadOnly Property ToggleCurrentItemChainTypeCommand As Prism.Commands.DelegateCommand
    ReadOnly Property PreCueCommand As Prism.Commands.DelegateCommand
    ReadOnly Property GoCommand As System.Windows.Input.ICommand
    ''' <summary>
    ''' Ends the engine's work when its station closes.
    ''' </summary>
    Sub TerminateQae()

    ''' <summary>
    ''' Reasons are given explicit numbers. A new reason should take a new number rather than reuse
    ''' one.
    ''' </summary>
    Enum ChangeModeReasonEnum
        NotChanged = 0  'not changed
        AutoRestart = 1 'changed following auto-restart
        Command = 2 'changed via COMMAND file
        RemoteSvcCall = 3   'back to manual/restart changed via remote service call (skype)
        Toggle = 4  'toggled
        Menu = 5    'changed via menu interface
        Buttons = 6 'changed via "buttons"
        HourStartLogItem = 7    'via log item at start of hour (start sequence determined by last start sequence)
        HourStartMouse = 8      'via right-click mouse generated start seq option menu at start of hour (start sequence determined by log item)
        Hardware = 9            'changed by hardware "take control" buttons
        Exiting = 10            'changed during shutdown
        OnAirControlChanged = 11    'on air control from this station changed
        DatabaseClosed = 12         'stopped because database was closed
        LogEnd = 13                 'stopped because end of log reached
        StationClosed = 14          'stopped because station was closed (log player closing)
        TransferringToComputer = 15     'mode changed because control is transferring to another computer
        Cue = 16
        NoItemsAvailable = 17
        Play = 18
        QaeError = 19
        ScheduleSwitch = 20
        ' The segue editor's preview engine: stopped by its stop button, when a recording
        ' stopped, when the recording played to its end, or when an item failed to play.
        StopButton = 21
        RecordingStopped = 22
        RECPLAYEND = 23
        CliFailedToPlay = 24
        SegueEditor_SegueReset = 25
        JumpToLiveNotRunning = 26
        OldChangeModeMessage = 27
        ' The Schedule program's name for a station being closed.
        CloseStation = StationClosed
    End Enum

    Class ChangeModeParams
        Public Sub New()
        End Sub
        Public StartSequence As LogItemSequence
        Public NewMode As DbCoreShared.QaeModeEnum
        Public Reason As ChangeModeReasonEnum
        ''' <summary>
        ''' A plain New() prompts to start after the current item and adopts QAE items that are
        ''' already running. It does not force a takeover of on-air control.
        ''' </summary>
        Public PromptStartAfterCurrent As Boolean = True
        ''' <summary>
        ''' Zero is the default here.
        ''' </summary>
        Public StartAfterItemInPlayer As Integer = 0
        Public AdoptExistingRunningQaeItems As Boolean = True
        Public ForceTakeOnAirControl As Boolean = False
        Public SilentMode As Boolean = False
        Public ActualHourStartItem As ILog.HourStartItem 'important exception. On startSeq change, or item not found changeMode method calculates what the actual start sequence was and uses it for the sequence steps lookup. To prevent double search (for live and preload log) it returns the found HourStartItem in this property. 
        ''' <summary>
        ''' This is left as Nothing unless the caller supplies one.
        ''' </summary>
        Public TimeTaken As Stopwatch   'Optional will add performance time to stopwatch
        ''' <summary>
        ''' This is created with the object, so callers can add or read entries without a null
        ''' check.
        ''' </summary>
        Public MetricsProps As New Dictionary(Of String, String) 'Optional dictionary that returns metrics data
        Public Overrides Function ToString() As String
            ' The text for logging leaves out AdoptExistingRunningQaeItems, SilentMode and
            ' ActualHourStartItem.
            Return $"StartSequence:{StartSequence.ToString},NewMode:{NewMode},Reason:{Reason},StartAfterPlayer:{StartAfterItemInPlayer}/PromptStartAfterCurrent:{PromptStartAfterCurrent},ForceTakeOnAirControl:{ForceTakeOnAirControl}"
        End Function
    End Class
End Interface
