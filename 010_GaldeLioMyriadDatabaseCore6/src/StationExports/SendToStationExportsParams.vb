Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling

Namespace StationExports

''' <summary>
''' What StationExporter.SendToStationExportsAsync sends: the log range, the exports to send it to,
''' and the progress items it reports to.
''' </summary>
Public Class SendToStationExportsParams

  Public Property StartDateUtc As Date
  Public Property EndDateUtc As Date

  Public Property Stations As List(Of ScheduleLogParams.StationExportsDisplayTask)

  Public Property ReadLogProgress As ProgressItem
  Public Property SendLogProgress As ProgressItem

  ''' <summary>
  ''' The log items read for the range, set by SendToStationExportsAsync.
  ''' </summary>
  Public Property AllItems As LogItems

End Class
End Namespace
