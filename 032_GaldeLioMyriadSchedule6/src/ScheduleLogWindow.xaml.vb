Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling

''' <summary>
''' A window holding one station's schedule log view, to schedule or unschedule the hours given.
''' The view is joined up as a tile of the program while the window is open.
''' </summary>
Public Class ScheduleLogWindow

    Private ReadOnly _AppCallback As IAppCallback

    Public Sub New(database As MyriadDatabaseBase, stationId As Integer, mode As ScheduleLogViewModeEnum, displayShowScheduledLogOption As Boolean, startHourUtc As Date?, endHourUtc As Date?, appCallback As IAppCallback)
        InitializeComponent()
        _AppCallback = appCallback
        ScheduleLogControl.DisplayShowScheduledLogOption = displayShowScheduledLogOption
        ScheduleLogControl.ScheduleMode = mode
        ' The view starts only once it has its station's information, as the log view gets it.
        ScheduleLogControl.StationInfoViewModel = TryCast(database, MyriadDatabase)?.GetStationInfoViewModel(stationId)
        _AppCallback.SetupViewTile(ScheduleLogControl, database, stationId)
        ' SetInitialDates waits for the view's startup, which goes on on this thread, so the wait
        ' is made on another.
        If startHourUtc.HasValue AndAlso endHourUtc.HasValue Then Task.Run(Sub() ScheduleLogControl.SetInitialDates(startHourUtc.Value, endHourUtc.Value))
    End Sub

    Public Sub SetMode(mode As ScheduleLogViewModeEnum)
        ScheduleLogControl.ScheduleMode = mode
    End Sub

    Private Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        _AppCallback.TeardownViewTile(ScheduleLogControl)
    End Sub

End Class
