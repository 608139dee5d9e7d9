Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Splits

''' <summary>
''' A tile that shows the split manager of one station. When the station closes, its split
''' manager is taken away from the tile.
''' </summary>
Public Interface IViewTileSplitManager
    Inherits IViewTile

    Property StationId As Integer
    Property SplitManager As SplitManager
End Interface
