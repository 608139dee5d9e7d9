' Gathers, for each item type, the media packets whose next-item index changed or any of whose
' items changed its play target or times-played count, and passes each batch that HasItems accepts
' to the schedule storage, awaiting one type's write before filtering the next.
Imports System.ComponentModel
Imports GaldeLio.Common6.GeneralUtils
Imports GaldeLio.Common6.SchedulingInfo
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6.DbUtils
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.GeneralUtils
Imports GaldeLio.MyriadCore6.MyriadCategoryEnums
Imports GaldeLio.Common6
Imports GaldeLio.Common6.My.Resources
Imports HardCoreClient = GaldeLio.HardCoreClient6.HardCoreClient
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6.PermissibleValues
Imports GaldeLio.MyriadDatabaseCore6.MyriadLists

Namespace Schedule
    Partial Public Class Scheduler
        Implements INotifyPropertyChanged
#Region "Methods\Schedule Preparation\Write - Any Packet Changes"
        Private Async Function WriteAnyPacketChangesAsync() As Task
            For Each curItemType As MyriadItemTypes In Me.MediaPackets.Keys
                Dim writeItems As List(Of SchedulableMediaPacket) =
                    (From item As SchedulableMediaPacket In Me.MediaPackets(curItemType).Where(
                         Function(curpacket As SchedulableMediaPacket)
                             ' Null entries in a packet list are skipped instead of faulting the
                             ' filter.
                             If curpacket Is Nothing Then
                                 Return False
                             ElseIf curpacket.NextItemToScheduleIndexChanged = True Then
                                 Return True
                             ElseIf HasItems(curpacket.Items) Then
                                 ' A packet with unchanged index qualifies if even one item has
                                 ' either change flag set; packets that HasItems rejects fall
                                 ' through to False.
                                 Return curpacket.Items.Any(Function(info As SchedulingMediaPacketItemInfo) info.MediaPacketItem.PlayTargetCountChanged OrElse info.MediaPacketItem.CurTimesPlayedChanged)
                             End If
                             Return False
                         End Function)
                     Select item).ToList()
                If HasItems(writeItems) Then
                    ' Only flagged packets are sent, so unchanged packets cause no storage write.
                    Await Me._ScheduleStorage.WriteMediaPacketSchedulingChangesAsync(writeItems)
                End If
            Next
        End Function
#End Region
    End Class
End Namespace
