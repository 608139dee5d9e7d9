' Declares a tile contract that raises DisplayLogView to ask a host to show a log view. The
' arguments carry the database and station plus one target: a log item, a UTC time or an item
' sequence. Each constructor sets only one target and leaves the others at their default values,
' so the handler must work out which one was supplied.
Imports System.Windows

Public Interface IViewTileLogEditable
    Inherits IViewTile

    Event DisplayLogView(sender As FrameworkElement, e As DisplayLogViewEventArgs)
    Class DisplayLogViewEventArgs
        Public Database As MyriadDatabaseBase
        Public StationId As Integer
        Public Item As LogItem
        Public SpecificDateTimeUtc As DateTime
        Public SpecificItemSequence As LogItemSequence
        ''' <summary>
        ''' No constructor sets this, so it stays False unless the raiser changes it afterwards.
        ''' </summary>
        Public OpenAsAdditionalWindow As Boolean = False
        Public Sub New(database As MyriadDatabaseBase, stationId As Integer, item As LogItem)
            Me.Database = database
            Me.StationId = stationId
            Me.Item = item
        End Sub
        Public Sub New(database As MyriadDatabaseBase, stationId As Integer, specificDateTimeUtc As DateTime)
            Me.Database = database
            Me.StationId = stationId
            Me.SpecificDateTimeUtc = specificDateTimeUtc
        End Sub
        Public Sub New(database As MyriadDatabaseBase, stationId As Integer, specificItemSequence As LogItemSequence)
            Me.Database = database
            Me.StationId = stationId
            Me.SpecificItemSequence = specificItemSequence
        End Sub
    End Class

End Interface
