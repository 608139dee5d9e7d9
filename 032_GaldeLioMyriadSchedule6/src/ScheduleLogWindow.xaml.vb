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
        _AppCallback.SetupViewTile(ScheduleLogControl, database, stationId)
        If startHourUtc.HasValue AndAlso endHourUtc.HasValue Then ScheduleLogControl.SetInitialDates(startHourUtc.Value, endHourUtc.Value)
    End Sub

    Public Sub SetMode(mode As ScheduleLogViewModeEnum)
        ScheduleLogControl.ScheduleMode = mode
    End Sub

    Private Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        _AppCallback.TeardownViewTile(ScheduleLogControl)
    End Sub

End Class
