''' <summary>
''' Which parts of the media engine settings a host is asked to load again; the names are those of
''' the parts MediaEngineSettings holds, and the request carries them as text.
''' </summary>
<Flags> Public Enum ReloadSettingsFlags
    None = 0
    Players = &H1
    MediaDevices = &H2
    SmoothStream = &H4
    NewMedia = &H8
    PlayerOrders = &H10
    All = Players Or MediaDevices Or SmoothStream Or NewMedia Or PlayerOrders
End Enum
