' Lets a database view tile ask for information to be shown by raising one of two events, each
' with an argument class defined here. DisplayItemInfo carries the station, the item, the audio
' engine and the station's recent information. DisplaySmartInfo carries an engine index, a station
' and an item. SmartInfoEngineId is kept by the implementer.
Imports GaldeLio.MyriadDatabaseCore6
Public Interface IViewTileSmartInfoSource
  Inherits IViewTileDatabase


  Event DisplayItemInfo(sender As IViewTileSmartInfoSource, e As DisplayInfoItemEventArgs)

  Event DisplaySmartInfo(sender As IViewTileSmartInfoSource, e As DisplaySmartInfoItemEventArgs)

  Property SmartInfoEngineId As Integer

  Class DisplayInfoItemEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' The fields are public and writable, so a handler sees whatever the raiser passed and may
    ''' change it.
    ''' </summary>
    Public Sub New(stationId As Integer,
                   item As Object,
                   qae As QnxtAudioEngine,
                   stationRecentInfo As Stations.StationRecentInformation)
      Me.StationId = stationId
      Me.Item = item
      Me.Qae = qae
      Me.StationRecentInfo = stationRecentInfo
    End Sub
    Public StationId As Integer = 0
    Public [Item] As Object
    Public Qae As QnxtAudioEngine
    Public StationRecentInfo As Stations.StationRecentInformation
  End Class

  Class DisplaySmartInfoItemEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' What the information is asked for; the value is passed as the engine index.
    ''' </summary>
    Enum DisplaySmartInfoItemOptionsEnum
      Station
    End Enum
    Public Sub New(engineIndex As Integer, stationId As Integer, item As Object)
      Me.EngineIndex = engineIndex
      Me.StationId = stationId
      Me.Item = item
    End Sub
    Public EngineIndex As Integer = 0
    Public StationId As Integer = -1
    Public [Item] As Object
  End Class

End Interface
