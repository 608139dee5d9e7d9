Imports GaldeLio.Common6

Partial Public Class MyriadDatabase

    ''' <summary>
    ''' Which locations ReadLocationInfosAsync returns. No software types means every type.
    ''' </summary>
    Public Class ReadLocationParams
        Public Property SoftwareTypes As List(Of LocationInfo.SoftwareTypeEnum)
        Public Property SmartTransferMode As LocationInfo.SmartTransferModeFlags?
        Public Property IncludeHiddenStations As Boolean
        ''' <summary>Only the locations marked to show in remote control.</summary>
        Public Property ShowInRemoteOnly As Boolean
        Public Property SilentMode As Boolean
    End Class

    Public Class CreateStationParams
        Public Property StationInfo As StationInfo
        ''' <summary>The new station's settings; Nothing takes them from the station's own id.</summary>
        Public Property StationSettings As StationSettings
        ''' <summary>A station whose attributes the new station starts with, if any.</summary>
        Public Property CopyAttributesFromStationId As Integer?
        ''' <summary>Copies the media's attributes of that station too, not only the station's attribute types.</summary>
        Public Property CopyMediaAttributes As Boolean
    End Class

End Class

''' <summary>
''' What changed, handed to MyriadDatabase.SettingsChanged handlers.
''' </summary>
Public Class SettingsChangedBaseEventArgs
    Inherits EventArgs
End Class

Partial Public Class MyriadDatabase

    Public Event SettingsChanged As SettingsChangedEventHandler

    ''' <summary>
    ''' Tells this process's handlers that the settings written were changed.
    ''' </summary>
    Public Sub TriggerSettingsChanged(e As SettingsChangedBaseEventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Public Class DatabaseSettingsChanged
        Inherits SettingsChangedBaseEventArgs
    End Class

    Public Class DatabaseConnectionsChanged
        Inherits SettingsChangedBaseEventArgs
    End Class

    Public Class StationSettingsChanged
        Inherits SettingsChangedBaseEventArgs
        Public ReadOnly Property StationId As Integer
        Public ReadOnly Property Settings As StationSettings
        Public Sub New(stationId As Integer, settings As StationSettings)
            Me.StationId = stationId
            Me.Settings = settings
        End Sub
    End Class

    Public Class StationConnectionsChanged
        Inherits SettingsChangedBaseEventArgs
        Public ReadOnly Property StationId As Integer
        Public Sub New(stationId As Integer)
            Me.StationId = stationId
        End Sub
    End Class

End Class
