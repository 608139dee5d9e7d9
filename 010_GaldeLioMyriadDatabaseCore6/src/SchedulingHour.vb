' Holds the working state for one hour being scheduled: its clock, log items and flags. It also
' holds a simulcast source whose items load lazily on first read and can be filtered by item type.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Friend Class SchedulingHour

#Region "Public Fields"

    Public HourDateTimeUtc As DateTime
    Public Clock As Schedule.Clock
    Public LogItems As LogItemsList
    Public SelectedAskedYear As Short?
    Public NeedsWork As Boolean
    Public IsNew As Boolean
    Public SimulcastLogFilesLocation As LogFilesLocation
    Public SimulcastLogFilename As String
    Public SimulcastLogFileHourDateTime As DateTime

#End Region

    Private _SimulcastLogItems As List(Of LogItem)

    Public Property SimulcastLogItems As List(Of LogItem)
        Get
            ' The import runs only while the cache is Nothing and a location is set; if it returns
            ' Nothing, the next read tries again, and assigning Nothing forces a reload.
            If _SimulcastLogItems Is Nothing AndAlso SimulcastLogFilesLocation IsNot Nothing Then _SimulcastLogItems = SimulcastLogFilesLocation.GetSimulcastImport(SimulcastLogFileHourDateTime)
            Return _SimulcastLogItems
        End Get
        Set(value As List(Of LogItem))
            _SimulcastLogItems = value
        End Set
    End Property

    Public Function GetSimulcastItemsByType(itemType As MyriadItemTypes) As List(Of LogItem)
        If SimulcastLogItems Is Nothing Then
            Return Nothing
        Else
            Return SimulcastLogItems.Where(Function(x As LogItem) x.ItemType = itemType).ToList()
        End If
    End Function

    ''' <summary>
    ''' itemNumber is a zero-based index among the items of that type; a missing source or too high
    ''' an index yields Nothing.
    ''' </summary>
    Public Function GetSimulcastItemByType(itemType As MyriadItemTypes, itemNumber As Integer) As LogItem
        Dim items As List(Of LogItem) = GetSimulcastItemsByType(itemType)
        If items Is Nothing OrElse itemNumber >= items.Count Then
            Return Nothing
        Else
            Return items(itemNumber)
        End If
    End Function

End Class
