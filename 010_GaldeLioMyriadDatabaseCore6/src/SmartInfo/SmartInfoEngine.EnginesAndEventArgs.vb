' Keeps one SmartInfoEngine per engine id and adds the engine's event types, its custom tab timer
' handler and its disposal. GetEngine checks the cache first; on a miss it calls the overridable
' GetNewEngine and stores the result, so later calls with that id get the same instance. Each new
' engine gets the collection's database, settings and download flag as they are at that moment. On
' the engine side, the custom tab timer reads the latest report and then restarts itself. Dispose
' stops the internet service timers before it cancels display work, and runs that cleanup only
' once.
Imports System.ComponentModel

Namespace SmartInfo

    Public Class SmartInfoEngines

        Public Shared RemoteEditServerMode As Boolean

        Private _MyriadDatabaseBasic As MyriadDatabaseBase
        Private _DownloadItemInformation As Boolean
        Private _Settings As DatabaseSettings.SmartInfoSettings
        ''' <summary>
        ''' Keyed by engine id and filled only by GetEngine. It is created in the constructor, so
        ''' lookups never need a null check.
        ''' </summary>
        Private _Engines As Dictionary(Of Integer, SmartInfoEngine)

        Public Property MyriadDatabaseBasic As MyriadDatabaseBase
            Get
                Return _MyriadDatabaseBasic
            End Get
            Set(value As MyriadDatabaseBase)
                _MyriadDatabaseBasic = value
            End Set
        End Property

        Public Property DownloadItemInformation As Boolean
            Get
                Return _DownloadItemInformation
            End Get
            Set(value As Boolean)
                _DownloadItemInformation = value
            End Set
        End Property

        Public Property Settings As DatabaseSettings.SmartInfoSettings
            Get
                Return _Settings
            End Get
            Set(value As DatabaseSettings.SmartInfoSettings)
                _Settings = value
            End Set
        End Property

        Public ReadOnly Property Engines As Dictionary(Of Integer, SmartInfoEngine)
            Get
                Return _Engines
            End Get
        End Property

        Public Sub New(database As MyriadDatabaseBase, settings As DatabaseSettings.SmartInfoSettings, downloadInformation As Boolean)
            _Engines = New Dictionary(Of Integer, SmartInfoEngine)()
            MyriadDatabaseBasic = database
            Me.Settings = settings
            DownloadItemInformation = downloadInformation
        End Sub

        ''' <summary>
        ''' stationId and silentMode only matter when the id is not cached yet. For example,
        ''' GetEngine(3, 10, False) followed by GetEngine(3, 20, True) returns the engine first
        ''' built for station 10, unchanged.
        ''' </summary>
        Public Function GetEngine(engineId As Integer, stationId As Integer, silentMode As Boolean) As SmartInfoEngine
            Dim engineList As Dictionary(Of Integer, SmartInfoEngine) = Engines
            Dim engine As SmartInfoEngine = Nothing
            If Not engineList.TryGetValue(engineId, engine) Then
                engine = GetNewEngine(engineId, MyriadDatabaseBasic, stationId, Settings, DownloadItemInformation, silentMode)
                ' Storing the new engine under its id is what makes the next call for the same id
                ' a cache hit instead of building another engine.
                Engines(engineId) = engine
            End If
            Return engine
        End Function

        ''' <summary>
        ''' Subclasses can override this factory to build a different SmartInfoEngine while keeping
        ''' GetEngine's caching.
        ''' </summary>
        Protected Overridable Function GetNewEngine(engineId As Integer, database As MyriadDatabaseBase, stationId As Integer, settings As DatabaseSettings.SmartInfoSettings, downloadInformation As Boolean, silentMode As Boolean) As SmartInfoEngine
            Return New SmartInfoEngine(engineId, MyriadDatabaseBasic, stationId, Me.Settings, DownloadItemInformation, silentMode)
        End Function

        Public Enum SpecialEngineIdsEnum
            ''' <summary>
            ''' Can be passed to GetEngine as an engine id like any other key.
            ''' </summary>
            ResearchEngine = -1001
        End Enum

    End Class

    Partial Public Class SmartInfoEngine
        Implements INotifyPropertyChanged, IDisposable

        Public Delegate Sub CustomTabReportUpdatedEventHandler(sender As SmartInfoEngine, e As SmartInfoEngine.CustomTabReportUpdatedEventArgs)

        Public Delegate Sub SmartInfoChangedEventHandler(sender As SmartInfoEngine, e As SmartInfoEngine.SmartInfoChangedEventArgs)

        Public Delegate Sub SmartInfoTrafficChangedEventHandler(sender As SmartInfoEngine, e As SmartInfoEngine.SmartInfoTrafficChangedEventArgs)

        ''' <summary>
        ''' Reuses the changed-event arguments, so handlers receive the same SmartInfoItem payload
        ''' for updates and changes.
        ''' </summary>
        Public Delegate Sub SmartInfoUpdatedEventHandler(sender As SmartInfoEngine, e As SmartInfoEngine.SmartInfoChangedEventArgs)

        Public Delegate Sub SmartInfoWeatherChangedEventHandler(sender As SmartInfoEngine, e As SmartInfoEngine.SmartInfoWeatherChangedEventArgs)

        ''' <summary>
        ''' Carries no data, so handlers must read the station from the sender.
        ''' </summary>
        Public Delegate Sub StationChangedEventHandler(sender As SmartInfoEngine, e As System.EventArgs)

        Public Class SmartInfoChangedEventArgs
            Inherits EventArgs
            Public SmartInfo As SmartInfoItem

            Public Sub New(info As SmartInfoItem)
                SmartInfo = info
            End Sub
        End Class

        Public Class SmartInfoWeatherChangedEventArgs
            Inherits EventArgs
            Public SmartInfoWeatherReport As Weather.WeatherReport

            Public Sub New(info As Weather.WeatherReport)
                SmartInfoWeatherReport = info
            End Sub
        End Class

        Public Class SmartInfoTrafficChangedEventArgs
            Inherits EventArgs
            Public TrafficReport As Traffic.TrafficReport

            Public Sub New(info As Traffic.TrafficReport)
                TrafficReport = info
            End Sub
        End Class

        ''' <summary>
        ''' Event data carrying a custom tab's number and its latest report.
        ''' </summary>
        Public Class CustomTabReportUpdatedEventArgs
            Inherits EventArgs
            Public Property TabNumber As Integer
            Public Property Report As Custom.CustomTabReport

            Public Sub New(tabNumber As Integer, report As Custom.CustomTabReport)
                Me.TabNumber = tabNumber
                Me.Report = report
            End Sub
        End Class

        ''' <summary>
        ''' This is an Async Sub, so an exception escaping it could not be awaited by the timer. The
        ''' catch swallows read failures so that the restart step below still runs.
        ''' </summary>
        Private Async Sub _CustomTab1Timer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles _CustomTab1Timer.Elapsed
            Try
                Await ReadLatestCustomTab1Async(True)
            Catch ex As Exception
            End Try
            Try
                ' As for traffic, the timer is restarted only after the read completes, failed or not.
                If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices IsNot Nothing Then _CustomTab1Timer?.Start()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' disposedValue makes repeated calls do nothing. When disposing is False, the method only
        ''' marks the object as disposed and touches no other objects.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    ' The timers stop first, so no weather, traffic or custom tab reads start later.
                    StopInternetServiceTimers()
                    ' Cancelling the token source signals any display work that watches its token.
                    ' The ?. skips this when no source exists.
                    _DisplayCancellationSource?.Cancel()
                End If
                disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Cleanup has already run, so finalization is suppressed and will not call Dispose a
            ' second time.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

    ''' <summary>
    ''' What to read for an item from the internet: the kind of facts and the artist chosen.
    ''' </summary>
    Public Class ReadSmartInfoParams
        ''' <summary>
        ''' Stays Unassigned until the caller picks a kind of facts.
        ''' </summary>
        Public Property SongfactsType As Songfacts.FactsTypeEnum = Songfacts.FactsTypeEnum.Unassigned
        Public Property ArtistIndex As Integer
    End Class
End Namespace
