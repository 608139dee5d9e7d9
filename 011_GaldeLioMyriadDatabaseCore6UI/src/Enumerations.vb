' Declares the shared enumerations and interfaces used across the UI. They cover task parameter
' views, scheduling and report date choices, media import wizard pages and sources, row reorder
' drag-and-drop handlers, Mixcloud publish timing, time trimming flags and the kinds of control
' that start a command. Some enum members carry System.ComponentModel Description attributes as
' display text. TrimTimeParts is a bit-flag set whose named combinations are sums of single bits.
Imports System.ComponentModel


''' <summary>
''' Every member is read-write, so a host can assign the database, user, directory and parameter
''' object to a view; isNew is passed to InitialiseViewAsync.
''' </summary>
Public Interface IMyriadTaskView

  Property MyriadDatabase As MyriadDatabase
  Property CurrentUser As MyriadUser
  Property DirectoryDatabase As GaldeLio.Directory6.DirectoryDatabase
  Property TaskParams As MyriadTasks.MyriadTaskParamsBase

  Function InitialiseViewAsync(isNew As Boolean) As Threading.Tasks.Task
  Sub ValidateTaskParams()

End Interface


Namespace Scheduling

  Public Enum ScheduleLogViewDateTimeSelectionEnum
    Today
    Tomorrow
    ThisWeek
    NextWeek
    Next2Weeks
  End Enum

  Public Enum ScheduleLogViewModeEnum
    Schedule
    UnSchedule
    Refresh
    ScheduleAdverts
    RemoveAdverts
    SendToPlayout
    ''' <summary>
    ''' MergeHour, RemoveHours and Import reuse the values of ScheduleAdverts, UnSchedule and
    ''' Schedule. A Select Case cannot tell them apart, and ToString may return either name.
    ''' </summary>
    MergeHour = ScheduleAdverts
    RemoveHours = UnSchedule
    Import = Schedule
  End Enum

End Namespace

Namespace Reports

  Public Enum LogAnalysisDateTimeSelectionEnum
    LastWeek
    ThisWeek
    NextWeek
    Today
    Tomorrow
  End Enum

End Namespace

Namespace Adverts
  Public Enum ViewTypeEnum
    ''' <summary>
    ''' The Description text is read through reflection for display, while the member name stays the
    ''' code identifier.
    ''' </summary>
    <Description("Advert Report")>
    Adverts
    <Description("Log Report")>
    Log
  End Enum
End Namespace

Namespace Research

  Public Enum SelectedPeriodEnum
    Last24Hours
    Last30Days
    Last3Months
    Total
  End Enum


End Namespace

Namespace MediaImportWizard

  Public Enum MediaImportWizardPageEnum
    Unknown
    EntryPage
    ImportMediaFilesPage
    AudioOptionsPage
    MediaDestinationPage
    FindDuplicatesPage
    SummaryPage
    ImportingPage
    ImportResultsPage
  End Enum

  Public Enum MediaImportWizardSourceTypeEnum

    ''' <summary>
    ''' None is zero, the value an unset field of this type holds.
    ''' </summary>
    None

    <Description("Metadata from a Music 1 database")>
    Music1Database

    <Description("Metadata from a IxdeLin database")>
    IxdeLinDatabase

    <Description("Metadata from an RCS Selector v15 database")>
    RcsSelectorv15Database

  End Enum

End Namespace

Public Interface IRowReorderBehaviorDropHandler

  Function RowReorderCanStartDrag(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As IList, e As Telerik.Windows.DragDrop.DragInitializeEventArgs) As Boolean
  Sub RowReorderCompleteDrop(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As IList, e As Telerik.Windows.DragDrop.DragEventArgs)
  Sub RowReorderDragOverHandler(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As IList, e As Telerik.Windows.DragDrop.DragEventArgs)
  Sub AgnosticDragOverHandler(dropInfo As AgnosticDragDropData)
  Function AgnosticDropHandler(dropInfo As AgnosticDragDropData) As Threading.Tasks.Task

End Interface

''' <summary>
''' Enumeration of the publishing times
''' available on the Mixcloud website
''' </summary>
Public Enum MixcloudPublishTimeTypeEnum
  ''' <summary>
  ''' Immediately is zero, so it is the default value.
  ''' </summary>
  Immediately = 0

  ''' <summary>
  ''' Upload now to share at a specific time
  ''' </summary>
  Scheduled = 1

  ''' <summary>
  ''' Keeps uploaded Links unlisted
  ''' </summary>
  KeepUnlisted = 2

End Enum

<Flags>
Public Enum TrimTimeParts As Integer
  ''' <summary>
  ''' Each unit is one bit: Hundredths 1, Secs 2, Mins 4, Hours 8 and Milliseconds 16. For example,
  ''' HoursMinsSecsMilliseconds = 8 + 4 + 2 + 16 = 30, with no Hundredths bit.
  ''' </summary>
  Milliseconds = 16
  Hundredths = 1
  Secs = 2
  Mins = 4
  Hours = 8
  MinsSecs = 6
  MinutesAndSeconds = MinsSecs
  MinsSecsHundredths = 7
  HoursMins = 12
  HoursMinsSecs = 14
  HoursMinsSecsHundredths = 15
  HoursMinsSecsMilliseconds = 30
  ''' <summary>
  ''' The L members add this bit to the matching combination, for example LMinsSecs = 4096 + 6 =
  ''' 4102.
  ''' </summary>
  LeadingZeroes = 4096
  LHundredths = 4097
  LSecs = 4098
  LMinsSecs = 4102
  LMinsSecsHundredths = 4103
  LHoursMins = 4108
  LHoursMinsSecs = 4110
  LHoursMinsSecsHundredths = 4111
  LHoursMinsSecsMilliseconds = 4126
End Enum

''' <summary>
''' What kind of control started a DelegateCommand, as DbCoreUIShared.GetDelegateCommandCallerType
''' finds it on the stack. NotSet is zero, the value a missing trace gives.
''' </summary>
Public Enum DelegateCommandCallerTypeEnum
  NotSet = 0
  ''' <summary>
  ''' Members after NotSet count up by one, so Unknown is 1 and DragOver is 8.
  ''' </summary>
  Unknown
  Button
  RibbonButton
  RadButton
  PanelBarItem
  MenuItem
  RadMenuItem
  DragOver
End Enum
