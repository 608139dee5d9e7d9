' Declares a tile contract that raises PreviewMediaItem. The arguments name the item either by id
' or by an already-loaded MediaItem, and whichever one the chosen constructor skips stays 0 or
' Nothing.
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface IViewTileMediaPreviewSource
    Inherits IViewTile

    Event PreviewMediaItem(sender As IViewTileMediaPreviewSource, e As PreviewMediaItemEventArgs)
    Class PreviewMediaItemEventArgs : Inherits EventArgs
        Public StationId As Integer = 0
        Public MediaId As Integer
        Public MediaItem As MediaItem
        ''' <summary>
        ''' No constructor sets this, so it stays False unless the raiser changes it.
        ''' </summary>
        Public ForcePopupWindow As Boolean = False
        Public Sub New(stationId As Integer, mediaId As Integer)
            Me.StationId = stationId
            Me.MediaId = mediaId
        End Sub
        Public Sub New(stationId As Integer, mediaItem As MediaItem)
            Me.StationId = stationId
            Me.MediaItem = mediaItem
        End Sub
    End Class

End Interface
