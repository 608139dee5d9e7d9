' Defines the contracts for a view tile. The base IViewTile has a title, ribbon state, shared
' settings and the current user. It also covers saving and restoring its layout as XML, and a
' start, restart and stop lifecycle, and it raises property-change notifications. The derived
' interfaces add what a tile is bound to: a media engine and pad list, a basic or full database
' with an app callback, a directory database, or station Ids. IViewTileNotification stands apart
' from IViewTile and adds an event subscriber and an outgoing notification event.
Option Explicit On
Option Strict On
Option Infer On

Public Interface IViewTile
    Inherits System.ComponentModel.INotifyPropertyChanged

    ReadOnly Property MetricsWatcher As GaldeLio.Common6.Metrics.ViewWatcher
    ReadOnly Property TileTitle As String
    Function SetXml(x As System.Xml.Linq.XElement, layoutBasePath As String) As Boolean
    Function GetXml() As System.Xml.Linq.XElement
    ReadOnly Property HasRibbon As Boolean
    Property IsRibbonMinimised As Boolean
    Property SharedSettings As SharedSettings
    Property CurrentUser As MyriadUser
    Sub StartTile()
    Sub RestartTile()
    Sub StopTile(unloading As Boolean)
    Sub ProcessUserLoggingOut()
End Interface

Public Interface IViewTileNotification
    ReadOnly Property EventSubscriber As EventSubscriber
    Event SendEventNotification(sender As IViewTileNotification, notification As EventNotificationStructure)
End Interface

Public Interface IViewTileEngine
    Inherits IViewTile

    Property MediaEngine As GaldeLio.MyriadMediaEngineCore6.MediaEngine
    Property PadMediaList As GaldeLio.MyriadMediaEngineCore6.MediaList
End Interface

Public Interface IViewTileDatabaseBasic
    Inherits IViewTile

    Property MyriadDatabaseBasic As MyriadDatabaseBase
    Property AppCallback As IAppCallback
End Interface

Public Interface IViewTileDatabase
    Inherits IViewTile

    Property MyriadDatabase As MyriadDatabase
    Property AppCallback As IAppCallback
End Interface

Public Interface IViewTileDirectory
    Inherits IViewTile

    Property DirectoryDatabase As Directory6.DirectoryDatabase
End Interface

''' <summary>
''' AttributesStationId is kept apart from StationId, matching the database lookups that take an
''' attributes-station Id.
''' </summary>
Public Interface IViewTileStation
    Inherits IViewTile

    Property LockToStationId As Integer
    Property StationId As Integer
    Property AttributesStationId As Integer
End Interface
