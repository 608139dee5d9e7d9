' Joins the station, database and directory tile contracts and adds a replication event plus one
' Prism command for each direction. ReplicateItemEventArgs reuses the Item field to hold either a
' media item view model or a sequence of log items, so handlers must type-test Item.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections

Public Interface IViewTileReplication
    Inherits IViewTileStation, IViewTileDatabase, IViewTileDirectory

    Event ReplicateItem(sender As IViewTileReplication, e As ReplicateItemEventArgs)
    Property ReplicateToRemoteCommand As Prism.Commands.DelegateCommand
    Property ReplicateFromRemoteCommand As Prism.Commands.DelegateCommand
    Class ReplicateItemEventArgs : Inherits IViewTileEditable.EditItemEventArgs
        ''' <summary>
        ''' No constructor sets this, so it keeps the enum's default value unless the raiser assigns
        ''' it.
        ''' </summary>
        Public Property Direction As ReplicationDirectionEnum
        Public Sub New(ByVal itemViewModel As MediaItemViewModel)
            MyBase.New(itemViewModel)
        End Sub
        Public Sub New(ByVal logItems As IEnumerable(Of LogItem))
            MyBase.New(logItems)
        End Sub

    End Class
End Interface
