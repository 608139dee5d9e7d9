' Declares a tile contract that raises DisplayMediaGridView carrying the database, station and
' media id, all of which are set by the single constructor.
Imports System.Windows

Public Interface IViewTileMediaEditable
    Inherits IViewTile

    Event DisplayMediaGridView(sender As FrameworkElement, e As DisplayMediaGridViewEventArgs)
    Class DisplayMediaGridViewEventArgs
        Public Database As MyriadDatabaseBase
        Public StationId As Integer
        Public MediaId As Integer
        Public Sub New(database As MyriadDatabaseBase, stationId As Integer, mediaId As Integer)
            Me.Database = database
            Me.StationId = stationId
            Me.MediaId = mediaId
        End Sub
    End Class

End Interface
