Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadPlayoutCore6
Imports Prism.Commands
Public Interface IViewTileScheduledLog
  Inherits IViewTile

  ''' <summary>
  ''' Commands without a parameter are settable properties, while the commands below that act on one
  ''' station export or one log hour are read-only and receive that target as their command
  ''' parameter.
  ''' </summary>
  Property FillHourRangeInLogCommand As DelegateCommand
  Property ImportHourIntoLogCommand As DelegateCommand
  Property ImportEntireLogFileIntoLogCommand As DelegateCommand
  Property ScheduleAdvertsIntoLogCommand As DelegateCommand
  Property RemoveAdvertsFromLogCommand As DelegateCommand
  Property MixdownHourToFileCommand As DelegateCommand
  Property MixdownHourToMediaItemCommand As DelegateCommand
  Property ExportHourToFileCommand As DelegateCommand
  Property CopyHourCommand As DelegateCommand
  Property RemoveHoursFromLogCommand As DelegateCommand
  Property PrintLogCommand As DelegateCommand
  ''' <summary>
  ''' Each entry here can be passed as the parameter of SendToStationExportCommand.
  ''' </summary>
  Property StationExports As List(Of IStationExportSettings)
  ReadOnly Property SendToStationExportCommand As DelegateCommand(Of IStationExportSettings)
  ReadOnly Property PrintSelectedHourCommand As DelegateCommand(Of QaeLogItemViewModel)
  ReadOnly Property RefreshHourTimingCommand As DelegateCommand(Of QaeLogItemViewModel)
  ReadOnly Property RemoveHourPlayedInformationCommand As DelegateCommand(Of QaeLogItemViewModel)
  ReadOnly Property PreCalculateHourTimingCommand As DelegateCommand(Of QaeLogItemViewModel)


  ''' <summary>
  ''' Carries a view mode and a UTC hour range; either bound may be Nothing, and the constructor
  ''' stores them without checking their order.
  ''' </summary>
  Event ScheduleHours As ScheduleHoursEventHandler

  ''' <summary>
  ''' Handlers receive the tile as a typed sender rather than Object, so they can reach its commands
  ''' without a cast.
  ''' </summary>
  Delegate Sub ScheduleHoursEventHandler(sender As IViewTileScheduledLog, e As ScheduleHoursEventArgs)

  Class ScheduleHoursEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Copies each argument into the matching public field without validation, so a null database
    ''' or an empty hour range is passed on unchanged.
    ''' </summary>
    Public Sub New(mode As GaldeLio.MyriadDatabaseCore6.UI.Scheduling.ScheduleLogViewModeEnum,
                   database As MyriadDatabaseBase,
                   stationId As Integer,
                   startHourUtc As Date?,
                   endHourUtc As Date?)
      Me.Mode = mode
      Me.Database = database
      Me.StationId = stationId
      Me.StartHourUtc = startHourUtc
      Me.EndHourUtc = endHourUtc
    End Sub
    Public Database As MyriadDatabaseBase
    Public StationId As Integer
    Public StartHourUtc As Date?
    Public EndHourUtc As Date?
    Public Mode As GaldeLio.MyriadDatabaseCore6.UI.Scheduling.ScheduleLogViewModeEnum
  End Class


  ''' <summary>
  ''' Raised with a log item and its related log items, using the same typed-sender pattern as
  ''' ScheduleHours.
  ''' </summary>
  Event SegEditItem As SegEditItemEventHandler

  Delegate Sub SegEditItemEventHandler(sender As IViewTileScheduledLog, e As SegEditLogItemEventArgs)

  ''' <summary>
  ''' Fields are public and writable, so one handler can change the values that later handlers of
  ''' the event receive.
  ''' </summary>
  Class SegEditLogItemEventArgs
    Inherits EventArgs
    Public Sub New(database As MyriadDatabaseBase,
                   stationId As Integer,
                   item As LogItem,
                   relatedItems As IEnumerable(Of LogItem))
      Me.Database = database
      Me.StationId = stationId
      Me.Item = item
      ' The sequence is stored as given rather than copied into a list, so a deferred query runs
      ' again whenever a handler iterates it.
      Me.RelatedItems = relatedItems
    End Sub
    Public Database As MyriadDatabaseBase
    Public StationId As Integer
    Public Item As LogItem
    Public RelatedItems As IEnumerable(Of LogItem)
  End Class

End Interface
