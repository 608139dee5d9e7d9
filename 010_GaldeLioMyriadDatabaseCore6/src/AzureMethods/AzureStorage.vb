' The suite's link to its cloud station store (station keys, settings and secrets held online for
' stations hosted in the cloud). That service can't be reached from here: a station key can be set,
' but every read of a secret, settings or enabler code fails, so no cloud settings are ever loaded
' and IsConnected stays False. Stations then run from their local settings and database.
Imports GaldeLio.MyriadDatabaseCore6.Stations

Namespace AzureMethods

    Public Class AzureStorage

        Private Const SERVICE_UNAVAILABLE As String = "The cloud station store can't be reached."

        ''' <summary>
        ''' The settings a cloud-hosted station reads from the store: its storage, its databases,
        ''' its shared settings and the API keys of its playout.
        ''' </summary>
        Public Class AzureSettings
            Public Enum StorageTypeEnum
                Standard = 0
                Premium = 1
            End Enum

            Public Property StorageType As StorageTypeEnum = StorageTypeEnum.Standard
            Public Property MaxMediaStorageDuration As TimeSpan
            Public Property DatabasesLocationSettings As AzureDatabasesLocationSettings
            Public Property SharedSettings As SharedSettings
            Public Property PlayoutAPIKeys As ApiKeyInformation
        End Class

        ''' <summary>
        ''' Writes cloud diagnostics to the trace as well.
        ''' </summary>
        Public Shared Property CloudDiagnosticMode As Boolean

        ''' <summary>
        ''' The settings read from the store for this station; Nothing until a read succeeds.
        ''' </summary>
        Public Shared Property CurrentSettings As AzureSettings

        Public Shared ReadOnly Property IsConnected As Boolean
            Get
                Return CurrentSettings IsNot Nothing
            End Get
        End Property

        Public Shared ReadOnly Property StationSetKey As String
        Public Shared Property StationId As Integer
        Public Shared Property StationName As String

        ''' <summary>
        ''' Sets the key of the station whose settings are read. A blank key means no cloud
        ''' station: it is accepted, and the start goes on from the local settings.
        ''' </summary>
        Public Shared Function SetStationKey(key As String) As Boolean
            _StationSetKey = If(key, "").Trim
            Return True
        End Function

        Public Shared Function ReadSecretAsync(name As String) As Task(Of StringResult)
            Return Task.FromResult(New StringResult(Nothing, SERVICE_UNAVAILABLE))
        End Function

        Public Shared Function ReadStationSecretAsync(name As String) As Task(Of StringResult)
            Return Task.FromResult(New StringResult(Nothing, SERVICE_UNAVAILABLE))
        End Function

        Public Shared Function ReadStationEnablerAsync(stationId As Integer) As Task(Of ObjectResult(Of StationEnablerCodeInfo))
            Return Task.FromResult(New ObjectResult(Of StationEnablerCodeInfo)(Nothing, SERVICE_UNAVAILABLE))
        End Function

        ''' <summary>
        ''' The machine name a location registers under.
        ''' </summary>
        Public Shared Function GetEffectiveMachineName() As String
            Return Environment.MachineName
        End Function

        ''' <summary>
        ''' The location name the store gives the application on a cloud station; empty when there
        ''' are no cloud settings, so the caller names the location itself.
        ''' </summary>
        Public Shared Function GetDefaultLocationName(applicationName As String) As String
            If Not IsConnected OrElse String.IsNullOrWhiteSpace(StationName) Then Return ""
            Return $"{applicationName} - {StationName}"
        End Function

    End Class

End Namespace
