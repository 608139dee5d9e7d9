Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.Splits

''' <summary>
''' A tile that plays out: it is handed the station's pad list and the favourites.
''' </summary>
Public Interface IViewTilePlayout
    Inherits IViewTile, IViewTileEngine

    Property FavouritesModel As FavouritesModel
End Interface

''' <summary>
''' A tile that is handed the audio engine of the station it shows.
''' </summary>
Public Interface IViewTileQae
    Inherits IViewTileStation

    Property Qae As QnxtAudioEngine
    Property StationRecentInfo As Stations.StationRecentInformation
End Interface

''' <summary>
''' A tile that is handed the station's hardware manager.
''' </summary>
Public Interface IViewTileHardware
    Inherits IViewTile

    Property HardwareManager As HardwareManager
End Interface

''' <summary>
''' A tile that is handed the mixer whose levels it shows.
''' </summary>
Public Interface IViewTileMixer
    Inherits IViewTile

    Property MixerInterface As MixerInterface
End Interface

''' <summary>
''' A tile that shows the split player of one station.
''' </summary>
Public Interface IViewTileSplitStation
    Inherits IViewTile

    Property LockToStationId As Integer
    Property StationId As Integer
    Property SplitPlayer As SplitPlayerBase
End Interface
