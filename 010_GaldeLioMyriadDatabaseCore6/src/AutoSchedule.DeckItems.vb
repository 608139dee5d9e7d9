Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPublicData

Partial Public Class AutoSchedule

#Region "Fields"

#End Region

#Region "Public Events"

#End Region

#Region "Constructors"

#End Region

#Region "Properties"

#End Region

#Region "Public Methods"

#End Region

#Region "Methods"

#Region "Creating the Log"

#Region "Helper Methods"

    Private Async Function ReadAndPopulateDeckItemsAsync(ByVal params As AutoScheduleParams, ByVal thisStation As StationInfo,
                                                         ByVal thisScheduler As Schedule.Scheduler,
                                                         ByVal itemType As GaldeLio.MyriadCore6.MyriadItemTypes,
                                                         ByVal categoryNumber As Int32,
                                                         ByVal generator As Random) As Task(Of List(Of Schedule.Scheduler.CategoryItem))

        'We need to read the deck items and then "prepare" them for schedule.

        'First, fill the deck with all the available tracks.
        Dim updateItemList As List(Of Schedule.Scheduler.CategoryItem)
        ' Only positive category numbers are read from storage; -101 and all other non-positive
        ' numbers start with an empty deck.
        If categoryNumber > 0 Then
            updateItemList = Await thisScheduler.ReadDeckItemsAsync(CType(itemType, MediaItemTypes), categoryNumber, thisStation.StationId, Nothing, generator,
                                                                    params.SilentMode)
        Else
            'In this case, there are unplaced items in this category.
            If categoryNumber = -101 Then 'Unplaced Items in Rotation Categories
                updateItemList = New List(Of Schedule.Scheduler.CategoryItem)
            Else 'Unplaced and Push Items for the Category
                updateItemList = New List(Of Schedule.Scheduler.CategoryItem)
            End If
        End If
        ' ReadDeckItemsAsync can return Nothing, so this guarantees the caller always gets a list,
        ' possibly empty.
        If updateItemList Is Nothing Then updateItemList = New List(Of Schedule.Scheduler.CategoryItem)

        'Now, if there are some entries in the deck, check to see if any are new (did not come from the history).
        If updateItemList.Any(Function(categoryItem) categoryItem.MediaInfo.MediaId < 0) Then
            'Get any media packets stored with the Scheduler object to see if any match.
            If thisScheduler.MediaPackets.ContainsKey(itemType) Then
                'There are media packets stored for this itemType.
                Dim mpList = thisScheduler.MediaPackets(itemType).Where(Function(mp) mp.CategoryNumber = categoryNumber).Select(Function(mp) mp).ToList

                'let's hope for 1 item.
                If mpList IsNot Nothing Then
                    ' Only new items, with a negative MediaId, are linked, and only to packets
                    ' whose CatNum equals categoryNumber, so non-positive categories end up with
                    ' nothing to link.
                    For Each thisCatItem In (From categoryItem In updateItemList Where categoryItem.MediaInfo.MediaId < 0)
                        ' A packet sits in the deck as minus its PacketReference. If several packets share this MediaId, the first one wins; with no
                        ' match, the item's MediaPacket is left as it was.
                        Dim mp = (From p In mpList Where -p.PacketReference = thisCatItem.MediaInfo.MediaId).FirstOrDefault
                        If mp IsNot Nothing Then
                            thisCatItem.MediaPacket = mp
                        End If
                    Next
                End If
            End If
        End If

        Return updateItemList

    End Function

    Private Async Function WriteAnyDeckChangesAsync(ByVal itemsInCat As List(Of Schedule.Scheduler.CategoryItem), ByVal silentMode As Boolean) As Task

        ' Entries that are Nothing or have no deck item are skipped; only deck items flagged
        ' SaveNeeded are written, and the list is passed even when it is empty.
        Dim mdList = (From deckItem In itemsInCat Where deckItem?.MediaDeckItem IsNot Nothing AndAlso deckItem.MediaDeckItem.SaveNeeded Select deckItem.MediaDeckItem).ToList
        Await MyriadDatabase.ScheduleStorage.WriteDeckItemSchedulingChangesAsync(mdList, silentMode)

        'We need to write out any media Packet changes...
        Dim changedPackets = (From catItem In itemsInCat
                              Where catItem?.MediaPacket IsNot Nothing AndAlso (catItem.MediaPacket.NextItemToScheduleIndexChanged OrElse (HasItems(catItem.MediaPacket.Items) AndAlso
                                 (From info In catItem.MediaPacket.Items Where info.MediaPacketItem.PlayTargetCountChanged OrElse info.MediaPacketItem.CurTimesPlayedChanged).Any)) Select catItem.MediaPacket).ToList
        ' A packet is written when its next-item index changed or any of its items had its play
        ' target or times-played count changed.
        If HasItems(changedPackets) Then
            Dim rslt = Await MyriadDatabase.ScheduleStorage.WriteMediaPacketSchedulingChangesAsync(changedPackets)
        End If

    End Function

#End Region

#End Region

#End Region

End Class
