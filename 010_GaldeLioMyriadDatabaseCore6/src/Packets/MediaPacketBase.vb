' Data and view-model types for media packets. MediaPacketInfo and MediaPacketItem hold database
' fields and raise PropertyChanged on each real change, MediaPacket adds a plain item list, and
' two view models wrap these types for binding. MediaPacketViewModel listens to its wrapped
' MediaPacketInfo through WithEvents, so any change to the packet marks the view model edited, and
' a Flags change also refreshes IsPacketDiggable. MediaPacketItemViewModel forwards PlayTarget to
' its MediaPacketItem, which clamps the value to at least 1.
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace Packets

    Public Class MediaPacket
        Inherits MediaPacketInfo

        Private _Items As List(Of MediaPacketItem) = New List(Of MediaPacketItem)
        Public Property Items As List(Of MediaPacketItem)
            Get
                Return _Items
            End Get
            Set(value As List(Of MediaPacketItem))
                ' List Equals compares references, so assigning a different list with the same
                ' contents still replaces the list and notifies. When this packet is wrapped by a
                ' MediaPacketViewModel, the "Items" notification marks that view model edited.
                If (_Items Is Nothing) OrElse (Not _Items.Equals(value)) Then
                    _Items = value
                    NotifyPropertyChanged("Items")
                End If
            End Set
        End Property

    End Class

    '--- packet viewmodel

    Public Class MediaPacketViewModel
        Implements ComponentModel.INotifyPropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' just an Edit flag, data changed - Only going to be used for the edit Logging of the save
        ''' </summary>
        Private _IsEdited As Boolean
        Public Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
            Set(value As Boolean)
                If Not _IsEdited.Equals(value) Then
                    _IsEdited = value
                    NotifyPropertyChanged("IsEdited")
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' With initItems False, Items stays Nothing, and ItemCount then reports the stored count
        ''' instead of a collection size.
        ''' </summary>
        Public Sub New(packet As MediaPacketInfo, initItems As Boolean)
            Me.MediaPacket = packet ' Me, wires up the property changed notify
            If initItems Then Items = New ObjectModel.ObservableCollection(Of MediaPacketItemViewModel)()
        End Sub

        ''' <summary>
        ''' Every property change on the wrapped packet sets IsEdited, including changes made
        ''' through IsPacketDiggable. Flags additionally needs an IsPacketDiggable refresh because
        ''' that getter is derived from Flags. Replacing the packet itself does not mark the view
        ''' model edited, since that raises this view model's own events and not the packet's.
        ''' </summary>
        Private Sub _MediaPacket_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _MediaPacket.PropertyChanged
            Select Case e.PropertyName
                Case "Flags"
                    NotifyPropertyChanged("IsPacketDiggable")
                    IsEdited = True
                Case Else
                    IsEdited = True
            End Select
        End Sub

        ''' <summary>
        ''' Because the field is WithEvents, each reassignment unsubscribes the handler from the old
        ''' packet and subscribes it to the new one.
        ''' </summary>
        Private WithEvents _MediaPacket As MediaPacketInfo

        Public Property MediaPacket As MediaPacketInfo
            Get
                Return _MediaPacket
            End Get
            Set(value As MediaPacketInfo)
                ' MediaPacketInfo does not override Equals, so this compares references. Assigning
                ' Nothing while the field is already Nothing still notifies.
                If (_MediaPacket Is Nothing) OrElse (Not _MediaPacket.Equals(value)) Then
                    _MediaPacket = value
                    NotifyPropertyChanged("MediaPacket")
                    NotifyPropertyChanged("IsPacketDiggable")
                End If
            End Set
        End Property

        Public Property IsPacketDiggable As Boolean
            Get
                ' With no packet, the view reports False instead of throwing.
                Return If(_MediaPacket Is Nothing, False, _MediaPacket.Flags.HasFlag(MediaPacketInfo.PacketFlags.Diggable))
                'NB: We call _MediaPacket_PropertyChanged above
            End Get
            Set(value As Boolean)
                ' This setter raises nothing itself: writing Flags on the packet raises "Flags",
                ' which the handler turns into IsPacketDiggable and IsEdited. For example, Flags
                ' None (0) with value True gives 0 Or 1 = 1, and value False then gives 1 And Not
                ' 1 = 0, clearing only that bit. If the bit already matches, Flags does not
                ' change, so no event fires. With no packet, the value is dropped.
                If _MediaPacket IsNot Nothing Then
                    If value Then
                        _MediaPacket.Flags = _MediaPacket.Flags Or MediaPacketInfo.PacketFlags.Diggable
                    Else
                        _MediaPacket.Flags = _MediaPacket.Flags And (Not MediaPacketInfo.PacketFlags.Diggable)
                    End If
                End If
            End Set
        End Property

        Private _Items As ObjectModel.ObservableCollection(Of MediaPacketItemViewModel)
        Public Property Items As ObjectModel.ObservableCollection(Of MediaPacketItemViewModel)
            Get
                Return _Items
            End Get
            Set(value As ObjectModel.ObservableCollection(Of MediaPacketItemViewModel))
                If (_Items Is Nothing) OrElse (Not _Items.Equals(value)) Then
                    ' The old collection is cleared before it is replaced, so anyone still holding
                    ' it sees it emptied. ItemCount is also raised because its getter reads
                    ' _Items.Count.
                    _Items?.Clear()
                    _Items = value
                    NotifyPropertyChanged("Items")
                    NotifyPropertyChanged("ItemCount")
                End If
            End Set
        End Property

        Private _ItemCount As Integer
        Public Property ItemCount As Integer
            Get
                ' The stored count matters only when no collection exists. With a collection of 3
                ' items, the getter returns 3 whatever _ItemCount holds, even though the setter
                ' still stores a value and notifies.
                Return If(_Items IsNot Nothing, _Items.Count, _ItemCount)
            End Get
            Set(value As Integer)
                If Not _ItemCount.Equals(value) Then
                    _ItemCount = value
                    NotifyPropertyChanged("ItemCount")
                End If
            End Set
        End Property

        Private _Category As MyriadMediaEngineCore6.StationAttribute
        Public Property Category As MyriadMediaEngineCore6.StationAttribute
            Get
                Return _Category
            End Get
            Set(value As MyriadMediaEngineCore6.StationAttribute)
                If (_Category Is Nothing) OrElse (Not _Category.Equals(value)) Then
                    _Category = value
                    NotifyPropertyChanged("Category")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Represents a DB Media Packet
    ''' </summary>
    Public Class MediaPacketInfo
        Implements ComponentModel.INotifyPropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private _PacketReference As Integer
        Public Property PacketReference As Integer
            Get
                Return _PacketReference
            End Get
            Set(value As Integer)
                If _PacketReference <> value Then
                    _PacketReference = value
                    NotifyPropertyChanged("PacketReference")
                End If
            End Set
        End Property

        Private _StationId As Integer
        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                If _StationId <> value Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _PacketName As String
        Public Property PacketName As String
            Get
                Return _PacketName
            End Get
            Set(value As String)
                ' VB string <> treats Nothing and "" as equal, so switching between them raises no
                ' notification.
                If _PacketName <> value Then
                    _PacketName = value
                    NotifyPropertyChanged("PacketName")
                End If
            End Set
        End Property

        Private _ItemType As MediaItemTypes
        Public Property ItemType As MediaItemTypes
            Get
                Return _ItemType
            End Get
            Set(value As MediaItemTypes)
                If _ItemType <> value Then
                    _ItemType = value
                    NotifyPropertyChanged("ItemType")
                End If
            End Set
        End Property

        Private _CategoryNumber As Integer
        Public Property CategoryNumber As Integer
            Get
                Return _CategoryNumber
            End Get
            Set(value As Integer)
                If _CategoryNumber <> value Then
                    _CategoryNumber = value
                    NotifyPropertyChanged("CategoryNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Marked Flags so that values combine bitwise; IsPacketDiggable sets and clears Diggable
        ''' without touching any other bit.
        ''' </summary>
        <Flags> Public Enum PacketFlags
            None = 0
            Diggable = 1    'Whether its considered for use in the playlist engine as a random source
        End Enum

        Private _Flags As PacketFlags
        Public Property Flags As PacketFlags
            Get
                Return _Flags
            End Get
            Set(value As PacketFlags)
                If _Flags <> value Then
                    _Flags = value
                    NotifyPropertyChanged("Flags")
                End If
            End Set
        End Property

        Private _NextItemToScheduleIndex As Integer?
        Public Property NextItemToScheduleIndex As Integer?
            Get
                Return _NextItemToScheduleIndex
            End Get
            Set(value As Integer?)
                ' While the field is Nothing, every assignment notifies, even assigning Nothing
                ' again. Once the field has a value, Equals compares values: assigning 2 over 2 is
                ' skipped, while assigning Nothing over 2 stores Nothing and notifies.
                If Not _NextItemToScheduleIndex.HasValue OrElse (Not _NextItemToScheduleIndex.Equals(value)) Then
                    _NextItemToScheduleIndex = value
                    NotifyPropertyChanged("NextItemToScheduleIndex")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Excluded from both DataContract and Json.NET serialization, so the value lives only in
        ''' memory and is lost on any serialize round trip.
        ''' </summary>
        <IgnoreDataMember><JsonIgnore()> Public AdditionalDragInformation As Object

    End Class

    ''' <summary>
    ''' Represents a DB Packet Item
    ''' </summary>
    Public Class MediaPacketItem
        Implements ComponentModel.INotifyPropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private _Reference As Integer
        Public Property Reference As Integer
            Get
                Return _Reference
            End Get
            Set(value As Integer)
                If _Reference <> value Then
                    _Reference = value
                    NotifyPropertyChanged("Reference")
                End If
            End Set
        End Property

        Private _PacketReference As Integer
        Public Property PacketReference As Integer
            Get
                Return _PacketReference
            End Get
            Set(value As Integer)
                If _PacketReference <> value Then
                    _PacketReference = value
                    NotifyPropertyChanged("PacketReference")
                End If
            End Set
        End Property

        Private _MediaId As Integer
        Public Property MediaId As Integer
            Get
                Return _MediaId
            End Get
            Set(value As Integer)
                If _MediaId <> value Then
                    _MediaId = value
                    NotifyPropertyChanged("MediaId")
                End If
            End Set
        End Property

        Private _PlayTarget As Integer
        Public Property PlayTarget As Integer
            Get
                Return _PlayTarget
            End Get
            Set(value As Integer)
                ' Values below 1 are raised to 1 before the comparison, so 0 or -5 both store 1. A
                ' new item still starts with _PlayTarget at 0 until this setter is first called.
                If value < 1 Then value = 1
                If _PlayTarget <> value Then
                    _PlayTarget = value
                    NotifyPropertyChanged("PlayTarget")
                End If
            End Set
        End Property

        Private _PlayTargetCount As Integer
        Public Property PlayTargetCount As Integer
            Get
                Return _PlayTargetCount
            End Get
            Set(value As Integer)
                If _PlayTargetCount <> value Then
                    _PlayTargetCount = value
                    NotifyPropertyChanged("PlayTargetCount")
                End If
            End Set
        End Property

        Private _CurTimesPlayed As Integer
        Public Property CurTimesPlayed As Integer
            Get
                Return _CurTimesPlayed
            End Get
            Set(value As Integer)
                If Not _CurTimesPlayed.Equals(value) Then
                    _CurTimesPlayed = value
                    NotifyPropertyChanged("CurTimesPlayed")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Excluded from both serializers. The PlayTargetCount and CurTimesPlayed setters leave
        ''' these flags untouched, so they change only where they are assigned directly.
        ''' </summary>
        <IgnoreDataMember()> <JsonIgnore()> Friend PlayTargetCountChanged As Boolean
        <IgnoreDataMember()> <JsonIgnore()> Friend CurTimesPlayedChanged As Boolean
    End Class

    Public Class MediaPacketItemViewModel
        Implements ComponentModel.INotifyPropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(packetItem As MediaPacketItem)
            Me.MediaPacketItem = packetItem
        End Sub

        Private _PacketItem As MediaPacketItem
        Public Property MediaPacketItem As MediaPacketItem
            Get
                Return _PacketItem
            End Get
            Set(value As MediaPacketItem)
                ' ReferenceEquals means an equal but distinct item still counts as a change.
                ' PlayTarget is raised too because its getter reads from the item.
                If Not ReferenceEquals(_PacketItem, value) Then
                    _PacketItem = value
                    NotifyPropertyChanged("MediaPacketItem")
                    NotifyPropertyChanged("PlayTarget")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This view model does not subscribe to the item's PropertyChanged, so PlayTarget changes
        ''' made directly on the MediaPacketItem are not relayed. With no item, the getter reports 0
        ''' and the setter drops the value.
        ''' </summary>
        Public Property PlayTarget As Integer
            Get
                Return If(Me.MediaPacketItem Is Nothing, 0, Me.MediaPacketItem.PlayTarget)
            End Get
            Set(value As Integer)
                If Me.MediaPacketItem IsNot Nothing Then
                    ' The comparison uses the raw value while the item clamps it. Setting 0 on an
                    ' item holding 3 stores 1 and raises PlayTarget here, so a binding re-reads
                    ' the clamped 1 rather than keeping 0.
                    If Not Me.MediaPacketItem.PlayTarget.Equals(value) Then
                        Me.MediaPacketItem.PlayTarget = value
                        NotifyPropertyChanged("PlayTarget")
                    End If
                End If
            End Set
        End Property

        Private _ItemTitle As String
        Public Property ItemTitle As String
            Get
                Return _ItemTitle
            End Get
            Set(value As String)
                ' A Nothing field always accepts the new value and notifies, even when that value
                ' is also Nothing.
                If (_ItemTitle Is Nothing) OrElse (Not _ItemTitle.Equals(value)) Then
                    _ItemTitle = value
                    NotifyPropertyChanged("ItemTitle")
                End If
            End Set
        End Property

        Private _ItemSubTitle As String
        Public Property ItemSubTitle As String
            Get
                Return _ItemSubTitle
            End Get
            Set(value As String)
                If (_ItemSubTitle Is Nothing) OrElse (Not _ItemSubTitle.Equals(value)) Then
                    _ItemSubTitle = value
                    NotifyPropertyChanged("ItemSubTitle")
                End If
            End Set
        End Property

    End Class

End Namespace
