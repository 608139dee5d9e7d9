' Holds one entry of a broadcast log: its place in the running order, its timing, its link to a
' media record, its status and flags, and its artists, notes and scheduler settings. Most setters
' raise PropertyChanged only when the value really changes, and they also raise it for each
' derived property that reads the changed value. The timing members combine the linked MediaItem's
' length and extro with the item's own overrides (forced length, scheduler length, extro offset,
' auto-trim mode and play rate). The item can be written out as DataContract/Json, through the Xml
' property and SetXml, from an older XML shape via SetLegacyXml, or as a flat key=value string.
' The constructors and the deserialization callbacks run CheckDefaults, so the arrays and
' collections that other members index into exist.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ModGeneral
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

''' <summary>
''' DataContract makes serialization opt-in: only members marked DataMember are written. This is why
''' the collections and the Information arrays are written through private serializer properties,
''' which return Nothing when empty so that EmitDefaultValue:=False leaves them out.
''' </summary>
<DataContract()> Public Class LogItem
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Public, so that callers that change data the item cannot see (titles inside the media item,
    ''' for example) can raise the event for a derived name themselves. It raises unconditionally,
    ''' with this item as sender, and does no change check of its own.
    ''' </summary>
    Public Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Limits how many artists GetLegacySerialisation writes (AName1 to AName3 and ANo1 to ANo3).
    ''' The Xml property and the DataContract members write every artist in the list.
    ''' </summary>
    Public Const ARTIST_ARRAY_SIZE As Integer = 3

    ''' <summary>
    ''' Written into the legacy key=value string as the SerVer field, using invariant formatting.
    ''' </summary>
    Private Const SERIALISATION_VERSION_LOG As Single = 4.000002F

    ''' <summary>
    ''' Type of LastMajorEditAction. Several names share a value, so converting a stored value back
    ''' to text yields only one name of each pair.
    ''' </summary>
    Public Enum LastMajorEditActionEnum
        Other = 0
        Added = 1
        Moved = 2
        SoftDeleted = 3
        Restored = 4
        Replaced = 5
        SegEdited = 6
        ' The segue editor changed the item's volume points.
        PointsChangedSegueEditor = SegEdited
        ''' <summary>
        ''' ItemReplaced is another name for Replaced (5), just as PointsChangedSegueEditor is for
        ''' SegEdited (6). Code that switches on these values cannot tell the two names in a pair
        ''' apart.
        ''' </summary>
        ItemReplaced = Replaced
    End Enum

    ''' <summary>Used to link individual voice items with scheduled requests</summary>
    Public Property [Reference] As Integer
        Get
            ' Reference is not stored in a field of its own. It lives inside _ItemSequence and is
            ' serialized only as part of the "Sequence" member.
            Return _ItemSequence.Reference
        End Get
        Set(value As Integer)
            ' ItemSequence is notified as well, because its contents change together with
            ' Reference.
            If _ItemSequence.Reference.CompareTo(value) <> 0 Then
                _ItemSequence.Reference = value
                NotifyPropertyChanged("Reference")
                NotifyPropertyChanged("ItemSequence")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Serialized carrier for Reference, SequenceBase and SequenceIndex. Those three properties
    ''' read and write through this one object, so replacing it changes all three at once.
    ''' </summary>
    <DataMember(Name:="Sequence", EmitDefaultValue:=False)>
    Public Property ItemSequence As LogItemSequence
        Get
            Return _ItemSequence
        End Get
        Set(value As LogItemSequence)
            ' Replacing the whole sequence recomputes the cached SequenceBaseDateTimeUtc from the
            ' new base. It then notifies every property that reads from the sequence, not just
            ' ItemSequence.
            If Not _ItemSequence.Equals(value) Then
                _ItemSequence = value
                SequenceBaseDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(value.SequenceBase)
                NotifyPropertyChanged("Reference")
                NotifyPropertyChanged("SequenceBase")
                NotifyPropertyChanged("SequenceIndex")
                NotifyPropertyChanged("ItemSequence")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Initialised here so that Reference, SequenceBase and SequenceIndex have an object to read
    ''' from on a newly constructed item.
    ''' </summary>
    Private _ItemSequence As LogItemSequence = New LogItemSequence()

    ''' <summary>internal represenation of overall inter-item ordering</summary>
    Public Property SequenceBase As Integer
        Get
            Return _ItemSequence.SequenceBase
        End Get
        Set(value As Integer)
            If Not _ItemSequence.SequenceBase.Equals(value) Then
                _ItemSequence.SequenceBase = value
                ' Keeps the cached UTC date in step with the base. Reference and SequenceIndex do
                ' not affect the date, so their setters leave it alone.
                SequenceBaseDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(SequenceBase)
                NotifyPropertyChanged("SequenceBase")
                NotifyPropertyChanged("ItemSequence")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cached conversion of SequenceBase to a UTC date. It carries no DataMember, and only the
    ''' ItemSequence and SequenceBase setters write it, through the private setter.
    ''' </summary>
    Private _SequenceBaseDateTimeUtc As DateTime
    Public Property SequenceBaseDateTimeUtc As DateTime
        Get
            Return _SequenceBaseDateTimeUtc
        End Get
        Private Set(value As DateTime)
            ' The test compares both sides as UTC instants, so the same moment given in a
            ' different DateTimeKind is not treated as a change. The stored value keeps the kind
            ' it was given in. The other DateTime setters in this class use the same test.
            If Not _SequenceBaseDateTimeUtc.ToUniversalTime.Equals(value.ToUniversalTime) Then
                _SequenceBaseDateTimeUtc = value
                NotifyPropertyChanged("SequenceBaseDateTimeUtc")
            End If
        End Set
    End Property
    ''' <summary>Used to force relative ordering of items when absolute start times are equal</summary>
    Public Property SequenceIndex As Integer
        Get
            Return _ItemSequence.SequenceIndex
        End Get
        Set(value As Integer)
            If Not _ItemSequence.SequenceIndex.Equals(value) Then
                _ItemSequence.SequenceIndex = value
                NotifyPropertyChanged("SequenceIndex")
                NotifyPropertyChanged("ItemSequence")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Blank values are turned into Nothing by OnSerializingHandler before serialization, so an
    ''' empty reference is omitted rather than written as "".
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ItemReference As String
        Get
            Return _ItemReference
        End Get
        Set(value As String)
            ' While the field is still Nothing, any assignment stores and notifies, even an
            ' assignment of Nothing. After that, only a value that differs by String.Equals does.
            ' Every reference-typed property in this class that uses the "Is Nothing OrElse Not
            ' Equals" test follows this rule.
            If _ItemReference Is Nothing OrElse Not _ItemReference.Equals(value) Then
                _ItemReference = value
                NotifyPropertyChanged("ItemReference")
            End If
        End Set
    End Property
    Private _ItemReference As String

    ''' <summary>Internal scheduler reference. Used to match a reimported item to its original, so replacement is done cleanly</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ExtSchedulerReference As String
        Get
            Return _ExtSchedulerReference
        End Get
        Set(value As String)
            If _ExtSchedulerReference Is Nothing OrElse Not _ExtSchedulerReference.Equals(value) Then
                _ExtSchedulerReference = value
                NotifyPropertyChanged("ExtSchedulerReference")
            End If
        End Set
    End Property
    Private _ExtSchedulerReference As String

    <DataMember(EmitDefaultValue:=False)>
    Public Property LegacyReference As String
        Get
            Return _LegacyReference
        End Get
        Set(value As String)
            If _LegacyReference Is Nothing OrElse Not _LegacyReference.Equals(value) Then
                _LegacyReference = value
                NotifyPropertyChanged("LegacyReference")
            End If
        End Set
    End Property
    Private _LegacyReference As String

    ''' <summary>for node items, indicates a scheduled start time</summary>
    <DataMember(EmitDefaultValue:=False, Name:="RefDateTime")>
    Public Property ReferenceDateTimeUtc As DateTime
        Get
            Return _ReferenceDateTimeUtc
        End Get
        Set(value As DateTime)
            ' Year-1 values, such as the DateTime default, are compared and stored exactly as
            ' given, with no UTC conversion. This keeps an unset date from being shifted by the
            ' local offset. All other values are compared as UTC instants.
            If value.Year = 1 Then
                If Not _ReferenceDateTimeUtc.Equals(value) Then
                    _ReferenceDateTimeUtc = value
                    NotifyPropertyChanged("ReferenceDateTimeUtc")
                End If
            ElseIf Not _ReferenceDateTimeUtc.ToUniversalTime.Equals(value.ToUniversalTime) Then
                _ReferenceDateTimeUtc = value
                NotifyPropertyChanged("ReferenceDateTimeUtc")
            End If
        End Set
    End Property
    Private _ReferenceDateTimeUtc As DateTime

    ''' <summary>Indicates that an external source has updated this item via the grid, and save action is pending, to avoid overwriting remote data</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property SaveNeeded As Boolean
        Get
            Return _SaveNeeded
        End Get
        Set(value As Boolean)
            If Not _SaveNeeded.Equals(value) Then
                _SaveNeeded = value
                NotifyPropertyChanged("SaveNeeded")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Also written as the saveNeeded attribute of Xml (only when True) and as TmpTag=1 in
    ''' GetLegacySerialisation.
    ''' </summary>
    Private _SaveNeeded As Boolean

    ''' <summary>Temporary flag until properly posted to database</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsBeingCreated As Boolean
        Get
            Return _IsBeingCreated
        End Get
        Set(value As Boolean)
            If Not _IsBeingCreated.Equals(value) Then
                _IsBeingCreated = value
                NotifyPropertyChanged("IsBeingCreated")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as the isBeingCreated attribute of Xml only when True, and read back by SetXml from
    ''' the same attribute.
    ''' </summary>
    Private _IsBeingCreated As Boolean

    ''' <summary>Allows editing by remote applications</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsEditableByRemoteUser As Boolean
        Get
            Return _IsEditableByRemoteUser
        End Get
        Set(value As Boolean)
            If Not _IsEditableByRemoteUser.Equals(value) Then
                _IsEditableByRemoteUser = value
                NotifyPropertyChanged("IsEditableByRemoteUser")
            End If
        End Set
    End Property
    Private _IsEditableByRemoteUser As Boolean

    <DataMember(EmitDefaultValue:=False)>
    Public Property CreatedDateTime As DateTime
        Get
            Return _CreatedDateTime
        End Get
        Set(value As DateTime)
            ' Compared as a UTC instant, like the other date setters. SetXml marks an Unspecified
            ' value as Local before assigning it here.
            If Not _CreatedDateTime.ToUniversalTime.Equals(value.ToUniversalTime) Then
                _CreatedDateTime = value
                NotifyPropertyChanged("CreatedDateTime")
            End If
        End Set
    End Property
    Private _CreatedDateTime As DateTime

    <DataMember(EmitDefaultValue:=False, Name:="LastModDateTime")>
    Public Property LastModifiedDateTime As DateTime
        Get
            Return _LastModifiedDateTime
        End Get
        Set(value As DateTime)
            If Not _LastModifiedDateTime.ToUniversalTime.Equals(value.ToUniversalTime) Then
                _LastModifiedDateTime = value
                NotifyPropertyChanged("LastModifiedDateTime")
            End If
        End Set
    End Property
    Private _LastModifiedDateTime As DateTime

    <DataMember(EmitDefaultValue:=False, Name:="LastEditLoc")>
    Public Property LastEditLocationId As Integer?
        Get
            Return _LastEditLocationId
        End Get
        Set(value As Integer?)
            ' While the nullable is empty, any assignment stores and notifies, including assigning
            ' empty again. Once it holds a value, only a different value or empty counts. The
            ' other nullable setters that use this test (SpecificLength, StartOffset,
            ' LastMajorEditAction) behave the same way.
            If Not _LastEditLocationId.HasValue OrElse Not (_LastEditLocationId.Equals(value)) Then
                _LastEditLocationId = value
                NotifyPropertyChanged("LastEditLocationId")
            End If
        End Set
    End Property
    Private _LastEditLocationId As Integer?

    <DataMember(EmitDefaultValue:=False)>
    Public Property LastMajorEditAction As LastMajorEditActionEnum?
        Get
            Return _LastMajorEditAction
        End Get
        Set(value As LastMajorEditActionEnum?)
            If Not _LastMajorEditAction.HasValue OrElse Not (_LastMajorEditAction.Equals(value)) Then
                _LastMajorEditAction = value
                NotifyPropertyChanged("LastMajorEditAction")
            End If
        End Set
    End Property
    Private _LastMajorEditAction As LastMajorEditActionEnum?

    <DataMember(EmitDefaultValue:=False, Name:="Type")>
    Public Property ItemType As MyriadItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MyriadItemTypes)
            ' The type decides several derived answers: EffectiveItemType, the voice-link tests,
            ' and the three request flags, which read False for any type other than Countdown and
            ' AppSpecific. So all of them are notified together.
            If value <> _ItemType Then
                _ItemType = value
                NotifyPropertyChanged("ItemType")
                NotifyPropertyChanged("IsAiVoiceLink")
                NotifyPropertyChanged("EffectiveItemType")
                NotifyPropertyChanged("IsRequestPosition")
                NotifyPropertyChanged("IsRequestFulfilled")
                NotifyPropertyChanged("IsRequestUnmatched")
            End If
        End Set
    End Property
    Private _ItemType As MyriadItemTypes

    Public ReadOnly Property IsAiVoiceLink As Boolean
        Get
            ' Voice links are told apart by slot 3 of Information. A value of exactly 1 makes this
            ' True, 101 makes IsVoiceLinkPlaceholder True, and any other value leaves both False.
            Return ItemType = MyriadItemTypes.VoiceLink AndAlso Information(3) = 1
        End Get
    End Property

    Public ReadOnly Property IsVoiceLinkPlaceholder As Boolean
        Get
            Return ItemType = MyriadItemTypes.VoiceLink AndAlso Information(3) = 101
        End Get
    End Property

    Public ReadOnly Property IsLiveAutoHook As Boolean
        Get
            ' Any non-zero slot 3 value counts here. The non-short-circuit And reads
            ' Information(3) for every item type, so the Information array must exist, which
            ' CheckDefaults ensures.
            Return ItemType = MyriadItemTypes.LiveAutoHook And Information(3) <> 0
        End Get
    End Property

    Public ReadOnly Property ItemTypeDescription(Optional descriptionType As ItemDescriptionTypeEnum = ItemDescriptionTypeEnum.Description) As String
        Get
            ' The name comes from the shared media-engine lookup. Xml uses the Xml description
            ' type of this text for both the type attribute and the itemType element.
            Return GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared.GetItemTypeName(_ItemType, descriptionType)
        End Get
    End Property

    Public ReadOnly Property EffectiveItemType As MyriadItemTypes
        Get
            ' A Link item with no media record (MediaId 0) that is not marked Bad is reported as
            ' another type. If it has an ItemReference it counts as Text, otherwise as
            ' AppSpecific. Every other combination returns the stored type unchanged. For example,
            ' a Link with MediaId 0, status Good and ItemReference "X" reads as Text, while the
            ' same item with MediaId 42 stays Link.
            If _ItemType = MyriadItemTypes.Link AndAlso _MediaId = 0 AndAlso ItemStatus <> LogItemStatusEnum.Bad Then
                ' VB string comparison treats Nothing as "", so an item whose ItemReference is
                ' Nothing takes the AppSpecific branch.
                If _ItemReference > "" Then
                    Return MyriadItemTypes.Text
                Else
                    Return MyriadItemTypes.AppSpecific
                End If
            Else
                Return _ItemType
            End If
        End Get
    End Property

    <DataMember(EmitDefaultValue:=False)>
    Public Property ItemNumber As Integer
        Get
            Return _ItemNumber
        End Get
        Set(value As Integer)
            If Not _ItemNumber.Equals(value) Then
                _ItemNumber = value
                NotifyPropertyChanged("ItemNumber")
            End If
        End Set
    End Property
    Private _ItemNumber As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property PlayingLocation As Integer
        Get
            Return _PlayingLocation
        End Get
        Set(value As Integer)
            If value <> _PlayingLocation Then
                _PlayingLocation = value
                NotifyPropertyChanged("PlayingLocation")
            End If
        End Set
    End Property
    Private _PlayingLocation As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property PlayingState As LogItemPlayingStateEnum
        Get
            Return _PlayingState
        End Get
        Set(value As LogItemPlayingStateEnum)
            If Not _PlayingState.Equals(value) Then
                _PlayingState = value
                NotifyPropertyChanged("PlayingState")
            End If
        End Set
    End Property
    Private _PlayingState As LogItemPlayingStateEnum

    <DataMember(EmitDefaultValue:=False)>
    Public Property PlayedDateTime As DateTime
        Get
            Return _PlayedDateTime
        End Get
        Set(value As DateTime)
            ' HasPlayed depends on this date, so it is notified too.
            If Not _PlayedDateTime.ToUniversalTime.Equals(value.ToUniversalTime) Then
                _PlayedDateTime = value
                NotifyPropertyChanged("PlayedDateTime")
                NotifyPropertyChanged("HasPlayed")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as DateTime.MinValue with Unspecified kind, which HasPlayed treats as not played. The
    ''' Xml property omits the played element while the value is still MinValue.
    ''' </summary>
    Private _PlayedDateTime As DateTime = DateTime.MinValue

    <DataMember(EmitDefaultValue:=False)>
    Public Property PlayedLength As TimeSpan
        Get
            Return _PlayedLength
        End Get
        Set(value As TimeSpan)
            If Not _PlayedLength.Equals(value) Then
                _PlayedLength = value
                NotifyPropertyChanged("PlayedLength")
            End If
        End Set
    End Property
    Private _PlayedLength As TimeSpan

    <DataMember(EmitDefaultValue:=False)>
    Public Property PlayedLocation As Integer
        Get
            Return _PlayedLocation
        End Get
        Set(value As Integer)
            If Not _PlayedLocation.Equals(value) Then
                _PlayedLocation = value
                NotifyPropertyChanged("PlayedLocation")
                NotifyPropertyChanged("HasPlayed")
            End If
        End Set
    End Property
    Private _PlayedLocation As Integer

    Public ReadOnly Property HasPlayed As Boolean
        Get
            ' A non-zero PlayedLocation alone is enough. A play time counts only when its Kind is
            ' Local or Utc and it lies after MinValue, so a real time with Unspecified kind is
            ' ignored. For example, PlayedLocation 0 with a Local 10:00 time gives True, and the
            ' same time with Unspecified kind gives False.
            If _PlayedLocation <> 0 OrElse (_PlayedDateTime.Kind <> DateTimeKind.Unspecified AndAlso _PlayedDateTime.ToUniversalTime > DateTime.MinValue) Then
                Return True
            End If
            Return False
        End Get
    End Property

    <DataMember(EmitDefaultValue:=False, Name:="Status")>
    Public Property ItemStatus As LogItemStatusEnum
        Get
            Return _ItemStatus
        End Get
        Set(value As LogItemStatusEnum)
            ' HasLength tests the Good bit of the status, so it is notified along with ItemStatus.
            If value <> _ItemStatus Then
                _ItemStatus = value
                NotifyPropertyChanged("ItemStatus")
                NotifyPropertyChanged("HasLength")
            End If
        End Set
    End Property
    Private _ItemStatus As LogItemStatusEnum

    ' Identifies this item in memory; an item inserted in place of another gets a new one.
    Public Property LogItemId As Guid = Guid.NewGuid

    <DataMember(EmitDefaultValue:=False, Name:="Flags")>
    Public Property ItemFlags As LogItemFlagsEnum
        Get
            Return _ItemFlags
        End Get
        Set(value As LogItemFlagsEnum)
            ' IsTrimmable, IsDroppable, IsLocked and the request flags are all views onto this one
            ' bitfield, so a change notifies each of them. Their setters go through this property
            ' so that these notifications fire.
            If Not _ItemFlags.Equals(value) Then
                _ItemFlags = value
                NotifyPropertyChanged("ItemFlags")
                NotifyPropertyChanged("IsTrimmable")
                NotifyPropertyChanged("IsDroppable")
                NotifyPropertyChanged("IsRequestPosition")
                NotifyPropertyChanged("IsRequestFulfilled")
                NotifyPropertyChanged("IsLocked")
            End If
        End Set
    End Property
    Private _ItemFlags As LogItemFlagsEnum

    Public Property IsTrimmable As Boolean
        Get
            ' The stored bit is negative: NotTrimmable set means not trimmable. So a new item with
            ' no flags is trimmable and droppable by default. IIf returns Object, which is
            ' converted back to Boolean here.
            Return IIf((_ItemFlags And LogItemFlagsEnum.NotTrimmable) <> 0, False, True)
        End Get
        Set(value As Boolean)
            If value <> IsTrimmable Then
                If value Then
                    ' Clearing NotTrimmable makes the item trimmable again and leaves every other
                    ' flag bit untouched.
                    ItemFlags = _ItemFlags And Not LogItemFlagsEnum.NotTrimmable
                Else
                    ItemFlags = _ItemFlags Or LogItemFlagsEnum.NotTrimmable
                End If
                NotifyPropertyChanged("IsTrimmable")
            End If
        End Set
    End Property

    Public Property IsDroppable As Boolean
        Get
            Return IIf((_ItemFlags And LogItemFlagsEnum.NotDroppable) <> 0, False, True)
        End Get
        Set(value As Boolean)
            If value <> IsDroppable Then
                If value Then
                    ItemFlags = _ItemFlags And Not LogItemFlagsEnum.NotDroppable
                Else
                    ItemFlags = _ItemFlags Or LogItemFlagsEnum.NotDroppable
                End If
                NotifyPropertyChanged("IsDroppable")
            End If
        End Set
    End Property

    Public Property IsLocked As Boolean
        Get
            ' Unlike Trimmable and Droppable, the Locked bit is positive: set means locked.
            Return (_ItemFlags And LogItemFlagsEnum.Locked) <> 0
        End Get
        Set(value As Boolean)
            If value <> IsLocked Then
                If value Then
                    ItemFlags = _ItemFlags Or LogItemFlagsEnum.Locked
                Else
                    ItemFlags = _ItemFlags And Not LogItemFlagsEnum.Locked
                End If
                NotifyPropertyChanged("IsLocked")
            End If
        End Set
    End Property


    <IgnoreDataMember()>
    Public Property IsRequestPosition As Boolean
        Get
            ' The request flags apply only to Countdown and AppSpecific items. For any other type
            ' the getter reads False whatever the bit holds.
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                Return (_ItemFlags And LogItemFlagsEnum.RequestPosition) <> 0
            End If
            Return False
        End Get
        Set(value As Boolean)
            ' The setter ignores the assignment for other types, so ItemType must be set before
            ' these flags when an item is built up. Otherwise the request bit is silently not
            ' stored.
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                If value <> IsRequestPosition Then
                    If value Then
                        ItemFlags = _ItemFlags Or LogItemFlagsEnum.RequestPosition
                    Else
                        ItemFlags = _ItemFlags And Not LogItemFlagsEnum.RequestPosition
                    End If
                    NotifyPropertyChanged("IsRequestPosition")
                End If
            End If
        End Set
    End Property

    <IgnoreDataMember()>
    Public Property IsRequestFulfilled As Boolean
        Get
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                Return (_ItemFlags And LogItemFlagsEnum.RequestFulfilled) <> 0
            End If
            Return False
        End Get
        Set(value As Boolean)
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                If value <> IsRequestFulfilled Then
                    If value Then
                        ItemFlags = _ItemFlags Or LogItemFlagsEnum.RequestFulfilled
                    Else
                        ItemFlags = _ItemFlags And Not LogItemFlagsEnum.RequestFulfilled
                    End If
                    NotifyPropertyChanged("IsRequestFulfilled")
                End If
            End If
        End Set
    End Property

    <IgnoreDataMember()>
    Public Property IsRequestUnmatched As Boolean
        Get
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                Return (_ItemFlags And LogItemFlagsEnum.RequestUnmatched) <> 0
            End If
            Return False
        End Get
        Set(value As Boolean)
            If ItemType = MyriadItemTypes.Countdown OrElse ItemType = MyriadItemTypes.AppSpecific Then
                If value <> IsRequestUnmatched Then
                    If value Then
                        ItemFlags = _ItemFlags Or LogItemFlagsEnum.RequestUnmatched
                    Else
                        ItemFlags = _ItemFlags And Not LogItemFlagsEnum.RequestUnmatched
                    End If
                    NotifyPropertyChanged("IsRequestUnmatched")
                End If
            End If
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False, Name:="FailureCode")>
    Public Property FailureCode As LogItemFailureCodeFlags
        Get
            Return _FailureCode
        End Get
        Set(value As LogItemFailureCodeFlags)
            If Not _FailureCode.Equals(value) Then
                _FailureCode = value
                NotifyPropertyChanged("FailureCode")
            End If
        End Set
    End Property
    Private _FailureCode As LogItemFailureCodeFlags

    ''' <summary>derived start time for this item calculted by the scheduler</summary> 
    <DataMember(EmitDefaultValue:=False, Name:="EstStartDateTime")>
    Public Property EstimatedStartDateTimeUtc As DateTime
        Get
            Return _EstimatedStartDateTimeUtc
        End Get
        Set(value As DateTime)
            ' The start time is compared as a UTC instant. EstimatedEndUtc is derived from it, so
            ' that property is notified too.
            If value.ToUniversalTime <> _EstimatedStartDateTimeUtc.ToUniversalTime Then
                _EstimatedStartDateTimeUtc = value
                NotifyPropertyChanged("EstimatedStartDateTimeUtc")
                NotifyPropertyChanged("EstimatedEndUtc")
            End If
        End Set
    End Property
    Private _EstimatedStartDateTimeUtc As DateTime

    ''' <summary>derived actual length for this item</summary> 
    <DataMember(EmitDefaultValue:=False)>
    Public Property ActualLength As TimeSpan
        Get
            Return _ActualLength
        End Get
        Set(value As TimeSpan)
            ' ActualLength is the length used when no MediaItem is attached. TotalLength,
            ' GetEffectiveAbsoluteExtro and the main-length calculations fall back to it, and
            ' HasLength tests it for non-media types.
            If value <> _ActualLength Then
                _ActualLength = value
                NotifyPropertyChanged("ActualLength")
                NotifyPropertyChanged("EstimatedEndUtc")
                NotifyPropertyChanged("HasLength")
            End If
        End Set
    End Property
    Private _ActualLength As TimeSpan

    Public ReadOnly Property TotalLength As TimeSpan
        Get
            ' With a media item, the media's full length is used and ActualLength is ignored. For
            ' example, with no media and ActualLength 3:10, TotalLength is 3:10.
            If _MediaItem Is Nothing Then
                Return _ActualLength
            Else
                Return _MediaItem.MediaLength.Length
            End If
        End Get
    End Property


    ''' <summary>derived end time for this item calculted by the scheduler</summary>
    Public ReadOnly Property EstimatedEndUtc As DateTime
        Get
            ' Recomputed on each read from the start time plus EffectiveMainLength, which includes
            ' the extro offset and any play-rate adjustment. For example, a start of 10:00:00 with
            ' a main length of 3:20 ends at 10:03:20.
            Return _EstimatedStartDateTimeUtc + EffectiveMainLength
        End Get
    End Property

    ''' <summary>Used to cache original ref. length for a scheduled item where it is reinserted with a different length</summary> 
    <DataMember(EmitDefaultValue:=False)>
    Public Property ReferenceLength As TimeSpan
        Get
            Return _ReferenceLength
        End Get
        Set(value As TimeSpan)
            If value <> _ReferenceLength Then
                _ReferenceLength = value
                NotifyPropertyChanged("ReferenceLength")
            End If
        End Set
    End Property
    Private _ReferenceLength As TimeSpan

    ''' <summary>Derived length from scheduler with specific extro</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property SpecificLength As TimeSpan?
        Get
            Return _SpecificLength
        End Get
        Set(value As TimeSpan?)
            If Not _SpecificLength.HasValue OrElse Not _SpecificLength.Equals(value) Then
                _SpecificLength = value
                NotifyPropertyChanged("SpecificLength")
            End If
        End Set
    End Property
    Private _SpecificLength As TimeSpan?

    ''' <summary>alternative start point to actual media item, passed by scheduler for censor </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property StartOffset As TimeSpan?
        Get
            Return _StartOffset
        End Get
        Set(value As TimeSpan?)
            If Not _StartOffset.HasValue OrElse Not _StartOffset.Equals(value) Then
                _StartOffset = value
                NotifyPropertyChanged("StartOffset")
            End If
        End Set
    End Property
    Private _StartOffset As TimeSpan?

    ''' <summary>Exo start point to actual media item offset from media extro, passed by scheduler for generic extro change </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ExtroOffset As TimeSpan
        Get
            Return _ExtroOffset
        End Get
        Set(value As TimeSpan)
            ' Moving the extro point changes the effective extro, the main length, the extro
            ' length and the end time, so all of them are notified.
            If Not _ExtroOffset.Equals(value) Then
                _ExtroOffset = value
                NotifyPropertyChanged("ExtroOffset")
                NotifyPropertyChanged("EffectiveAbsoluteExtro")
                NotifyPropertyChanged("EffectiveMainLength")
                NotifyPropertyChanged("ExtroLength")
                NotifyPropertyChanged("HasExtroOffset")
                NotifyPropertyChanged("EstimatedEndUtc")
            End If
        End Set
    End Property
    Private _ExtroOffset As TimeSpan

    Public ReadOnly Property EffectiveAbsoluteExtro As TimeSpan
        Get
            ' Evaluated against the item's own media item. Callers that need to measure against
            ' another media item use GetEffectiveAbsoluteExtro directly.
            Return GetEffectiveAbsoluteExtro(Me._MediaItem)
        End Get
    End Property

    ''' <summary>
    ''' Returns the point in the media, measured from the media's own zero, where the extro begins.
    ''' A Fade auto-trim wins and returns AutoTrim. With no media, ActualLength stands in. Otherwise
    ''' the media extro is used, shifted by ExtroOffset when one is set.
    ''' </summary>
    Public Function GetEffectiveAbsoluteExtro(specificMediaItem As MediaItem) As TimeSpan
        If HasAutoTrimFade Then
            Return Me.AutoTrim
        ElseIf specificMediaItem Is Nothing Then
            Return Me._ActualLength
        Else
            ' The shifted point is passed through ModGeneral.ToRange with the media's start and
            ' end as its limits. For example, an extro at 3:02 with an offset of -0:10 gives 2:52,
            ' which lies inside a 0:02 to 3:15 media.
            If Me._ExtroOffset <> TimeSpan.Zero Then
                Return ModGeneral.ToRange(specificMediaItem.Extro.Start + Me._ExtroOffset, specificMediaItem.MediaLength.Start, specificMediaItem.MediaLength.End)
            Else
                Return specificMediaItem.Extro.Start
            End If
        End If
    End Function

    ''' <summary>
    ''' Convenience overload that measures against the item's own MediaItem and always crops to the
    ''' media duration.
    ''' </summary>
    Public Function GetEffectiveMainLength(includeExtroOffset As Boolean, includePlayRate As Boolean) As TimeSpan
        Return GetEffectiveMainLength(Me.MediaItem, includeExtroOffset, True, includePlayRate)
    End Function

    ''' <summary>
    ''' Works out how long the item plays before its extro, measured from the media start. The first
    ''' rule that applies wins: a forced length, then the scheduler's SpecificLength, then a length
    ''' derived from the auto-trim point, from ActualLength, or from the media extro plus any
    ''' offset. The play rate divides the result only in Stretch mode.
    ''' </summary>
    Public Function GetEffectiveMainLength(specificMediaItem As MediaItem, includeExtroOffset As Boolean, cropToMediaDuration As Boolean, includePlayRate As Boolean) As TimeSpan
        Dim effectLength, mediaStart As TimeSpan
        ' ForceMainLength overrides everything, including the play rate, so it is returned exactly
        ' as set.
        If Me.ForceMainLength IsNot Nothing Then
            effectLength = Me.ForceMainLength.Value
        ElseIf _SpecificLength.HasValue Then
            effectLength = _SpecificLength.Value
            ' For example, a SpecificLength of 200 s in Stretch mode with play rate 1.25 becomes
            ' 160 s, and with rate 0.8 it becomes 250 s.
            If includePlayRate AndAlso HasAutoTrimStretch AndAlso HasAutoTrimPlayRate() Then
                effectLength = TimeSpan.FromTicks(effectLength.Ticks / AutoTrimPlayRate)
            End If
        Else
            ' Passing Nothing means "use my own media item", so both overloads agree when no
            ' specific item is given.
            If specificMediaItem Is Nothing Then
                specificMediaItem = Me.MediaItem
            End If
            ' mediaStart stays zero when there is no media or no MediaLength, so in that case the
            ' lengths below are measured from zero.
            If specificMediaItem?.MediaLength IsNot Nothing Then
                mediaStart = specificMediaItem.MediaLength.Start
            End If

            ' In Fade mode AutoTrim is an absolute media position, so the media start is
            ' subtracted to turn it into a length.
            If HasAutoTrimFade Then
                effectLength = Me._AutoTrim - mediaStart
            ElseIf specificMediaItem Is Nothing Then
                ' No media at all: mediaStart is zero here, so the result is simply ActualLength.
                effectLength = Me._ActualLength - mediaStart
            Else
                ' For example, with a media start of 0:02, an extro at 3:02 and an offset of
                ' -0:10, the extro point becomes 2:52, is kept within the media bounds, and
                ' becomes 2:50 once the start is subtracted.
                If includeExtroOffset AndAlso Me._ExtroOffset <> TimeSpan.Zero Then
                    effectLength = specificMediaItem.Extro.Start + _ExtroOffset
                    If cropToMediaDuration Then
                        effectLength = ModGeneral.ToRange(effectLength, specificMediaItem.MediaLength.Start, specificMediaItem.MediaLength.End)
                    End If
                    effectLength -= mediaStart
                Else
                    effectLength = specificMediaItem.Extro.Start - mediaStart
                End If
            End If
            ' The play rate applies only when the Stretch bit is set and the rate is neither 0 nor
            ' 1. Both 0 and 1 mean no adjustment.
            If includePlayRate AndAlso HasAutoTrimStretch AndAlso HasAutoTrimPlayRate() Then
                effectLength = TimeSpan.FromTicks(effectLength.Ticks / AutoTrimPlayRate)
            End If
        End If
        Return effectLength
    End Function

    ''' <summary>safety - force item to run for specific length</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ForceMainLength As TimeSpan?
        Get
            Return _ForceMainLength
        End Get
        Set(value As TimeSpan?)
            ' Nullable Equals compares the value, or emptiness on both sides. So, unlike the other
            ' nullable setters, this one notifies only on a real change.
            If Not _ForceMainLength.Equals(value) Then
                _ForceMainLength = value
                NotifyPropertyChanged("ForceMainLength")
            End If
        End Set
    End Property
    Private _ForceMainLength As TimeSpan?


    'end time for most recent EXO point for faders or previous media extro - used when entire item needs to be played and summed for timing purposes 
    Public ReadOnly Property EffectiveMainLength As TimeSpan
        Get
            ' Includes the extro offset and the play rate. EstimatedEndUtc adds this to the start
            ' time.
            Return GetEffectiveMainLength(True, True)
        End Get
    End Property

    Public ReadOnly Property OriginalEffectiveMainLength As TimeSpan
        Get
            ' The unadjusted main length. It ignores ForceMainLength, SpecificLength, ExtroOffset
            ' and the play rate, and keeps only the Fade auto-trim rule.
            Dim mediaStart As TimeSpan
            If MediaItem?.MediaLength IsNot Nothing Then mediaStart = MediaItem.MediaLength.Start
            ' The same priority as GetEffectiveAbsoluteExtro: a Fade trim first, then ActualLength
            ' when there is no media, then the media extro. Here the result is made relative to
            ' the media start.
            If HasAutoTrimFade Then
                Return _AutoTrim - mediaStart
            ElseIf _MediaItem Is Nothing Then
                Return _ActualLength - mediaStart
            Else
                Return _MediaItem.Extro.Start - mediaStart
            End If
        End Get
    End Property

    ''' <summary>
    ''' The same choice as OriginalEffectiveMainLength but left absolute, with no media start
    ''' subtracted, and without the extro offset that EffectiveAbsoluteExtro applies.
    ''' </summary>
    Public ReadOnly Property OriginalAbsoluteExtro As TimeSpan
        Get
            If HasAutoTrimFade Then
                Return Me._AutoTrim
            ElseIf Me._MediaItem Is Nothing Then
                Return Me._ActualLength
            Else
                Return Me._MediaItem.Extro.Start
            End If
        End Get
    End Property

    ''' <summary>absolute to original time in media representing the start of the extro</summary> 
    Public ReadOnly Property OriginalRelativeExtro As TimeSpan
        Get
            Return GetOriginalRelativeExtro(MediaItem)
        End Get
    End Property

    ''' <summary>
    ''' The same result as OriginalEffectiveMainLength, but measured against a chosen media item.
    ''' Passing Nothing falls back to the item's own media.
    ''' </summary>
    Public Function GetOriginalRelativeExtro(specificMediaItem As MediaItem) As TimeSpan
        Dim mediaStart As TimeSpan
        If specificMediaItem Is Nothing Then specificMediaItem = Me.MediaItem
        If specificMediaItem?.MediaLength IsNot Nothing Then mediaStart = specificMediaItem.MediaLength.Start
        If HasAutoTrimFade Then
            Return Me._AutoTrim - mediaStart
        ElseIf specificMediaItem Is Nothing Then
            Return Me._ActualLength - mediaStart
        Else
            Return specificMediaItem.Extro.Start - mediaStart
        End If
    End Function

    ''' <summary>length from effective extro to out point</summary> 
    Public ReadOnly Property ExtroLength As TimeSpan
        Get
            ' The tail after the effective extro. For example, a media end of 3:15 with the
            ' effective extro at 3:02 gives 0:13. Without media the result is zero.
            If Me._MediaItem Is Nothing Then
                Return TimeSpan.Zero
            Else
                Return Me._MediaItem.MediaLength.End - Me.EffectiveAbsoluteExtro
            End If
        End Get
    End Property

    Public ReadOnly Property EffectiveAbsoluteMediaStart As TimeSpan
        Get
            ' Zero when there is no media or no MediaLength, so callers can add these values
            ' without null checks.
            If _MediaItem?.MediaLength Is Nothing Then
                Return TimeSpan.Zero
            Else
                Return _MediaItem.MediaLength.Start
            End If
        End Get
    End Property

    Public ReadOnly Property EffectiveAbsoluteMediaEnd As TimeSpan
        Get
            If _MediaItem?.MediaLength Is Nothing Then
                Return TimeSpan.Zero
            Else
                Return _MediaItem.MediaLength.End
            End If
        End Get
    End Property


    Public Property VolumePoints As List(Of MediaVolumePoint)
        Get
            ' The getter creates the list on first read, so it never returns Nothing and callers
            ' such as SetXml can add to it directly.
            If _VolumePoints Is Nothing Then _VolumePoints = New List(Of MediaVolumePoint)
            Return _VolumePoints
        End Get
        Set(value As List(Of MediaVolumePoint))
            ' List.Equals is reference equality. Assigning the same list instance does not notify,
            ' and changes made inside the list never notify.
            If _VolumePoints Is Nothing OrElse Not (_VolumePoints.Equals(value)) Then
                _VolumePoints = value
                NotifyPropertyChanged("VolumePoints")
                NotifyPropertyChanged("HasFadeOut")
            End If
        End Set
    End Property
    Private _VolumePoints As List(Of MediaVolumePoint)

    ''' <summary>
    ''' Returns Nothing for an empty list so that EmitDefaultValue:=False leaves the member out. The
    ''' setter stores whatever it is given, including Nothing, and the public getter later replaces
    ''' Nothing with a new empty list.
    ''' </summary>
    <DataMember(Name:="VolumePoints", EmitDefaultValue:=False)> Private Property VolumePointsSerializer As List(Of MediaVolumePoint)
        Get
            If _VolumePoints Is Nothing OrElse _VolumePoints.Count = 0 Then
                Return Nothing
            Else
                Return _VolumePoints
            End If
        End Get
        Set(value As List(Of MediaVolumePoint))
            _VolumePoints = value
        End Set
    End Property
    ''' <summary>
    ''' Text form read back by SetVolumePoints. An absent or empty list gives "".
    ''' </summary>
    Public Function GetVolumePointsAsString() As String
        If _VolumePoints Is Nothing OrElse _VolumePoints.Count = 0 Then
            Return ""
        Else
            ' Points are sorted by Position before they are joined with "|", so points at 0:10 and
            ' 0:05 are written as the 0:05 point first. The text for each point comes from its
            ' GetSettingsString.
            Return String.Join("|", (From p As MediaVolumePoint In _VolumePoints Order By p.Position Select p.GetSettingsString).ToArray)

        End If
    End Function

    ''' <summary>
    ''' Rebuilds the list from GetVolumePointsAsString text. Each part is handed TotalLength, so the
    ''' media item or ActualLength should be in place before calling. Blank input returns False and
    ''' keeps the current list.
    ''' </summary>
    Public Function SetVolumePoints(value As String) As Boolean
        If String.IsNullOrWhiteSpace(value) Then
            Return False
        End If
        ' Split always returns at least one part, so text with no "|" is parsed as a single point.
        Dim parts As String() = Split(value, "|")
        If parts.Count < 0 Then
            Return False
        End If
        Dim newVolumePoints As New List(Of MediaVolumePoint)
        For Each part As String In parts
            Dim vol As New MediaVolumePoint
            ' Parts that SetFromString rejects are dropped without comment.
            If vol.SetFromString(part, Me.TotalLength) Then
                newVolumePoints.Add(vol)
            End If
        Next
        ' The old list is replaced even if no part parsed. The method then reports True, with an
        ' empty list as the result.
        Me.VolumePoints = newVolumePoints
        Return True
    End Function

    <DataMember(EmitDefaultValue:=False)>
    Public Property AutoTrimMode As AutoTrimModeEnum
        Get
            Return _AutoTrimMode
        End Get
        Set(value As AutoTrimModeEnum)
            If Not _AutoTrimMode.Equals(value) Then
                _AutoTrimMode = value
                NotifyPropertyChanged("AutoTrimMode")
                NotifyPropertyChanged("EffectiveAbsoluteExtro")
                NotifyPropertyChanged("EffectiveMainLength")
                NotifyPropertyChanged("HasAutoTrim")
                NotifyPropertyChanged("HasAutoTrimFade")
                NotifyPropertyChanged("HasAutoTrimStretch")
                NotifyPropertyChanged("HasAutoTrimStretchAndFade")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bit flags. Trim (17) is Fade (1) plus Stretch (16), so an item in Trim mode answers True to
    ''' HasAutoTrimFade, HasAutoTrimStretch and HasAutoTrimStretchAndFade.
    ''' </summary>
    <Flags()>
    Public Enum AutoTrimModeEnum
        None = 0
        Fade = 1
        Stretch = 16
        Trim = 17
        NotTrimmed = None
    End Enum
    ''' <summary>
    ''' None is also NotTrimmed, so a new item uses the media extro and its plain length.
    ''' </summary>
    Private _AutoTrimMode As AutoTrimModeEnum = AutoTrimModeEnum.None

    <DataMember(EmitDefaultValue:=False)>
    Public Property AutoTrim As TimeSpan
        Get
            Return _AutoTrim
        End Get
        Set(value As TimeSpan)
            ' In Fade mode this absolute media position replaces the media extro as the point
            ' where the main part ends. In modes without the Fade bit it is stored but not used by
            ' the timing members.
            If Not _AutoTrim.Equals(value) Then
                _AutoTrim = value
                NotifyPropertyChanged("AutoTrim")
                NotifyPropertyChanged("HasAutoTrim")
                NotifyPropertyChanged("EffectiveAbsoluteExtro")
                NotifyPropertyChanged("EffectiveMainLength")
            End If
        End Set
    End Property
    Private _AutoTrim As TimeSpan

    ''' <summary>set to 1 explicitly to indicated processed times; 0 means times are not processed </summary>
    <DataMember>
    Public Property AutoTrimPlayRate As Double
        Get
            Return _AutoTrimPlayRate
        End Get
        Set(value As Double)
            ' Every length and flag that depends on the rate is notified. CheckDefaults replaces a
            ' rate of 0 with 1.
            If Not _AutoTrimPlayRate.Equals(value) Then
                _AutoTrimPlayRate = value
                NotifyPropertyChanged("AutoTrim")
                NotifyPropertyChanged("HasAutoTrim")
                NotifyPropertyChanged("EffectiveAbsoluteExtro")
                NotifyPropertyChanged("IsAutoTrimShrink")
                NotifyPropertyChanged("EffectiveMainLength")
                NotifyPropertyChanged("AutoTrimPlayRate")
            End If
        End Set
    End Property
    Private _AutoTrimPlayRate As Double = 1

    Public ReadOnly Property HasFadeOut As Boolean
        Get
            ' Counts as a fade-out when any volume point below 50 lies at or after half of the
            ' effective extro. For example, with the extro at 3:00 the threshold is 1:30: a point
            ' at 2:50 with volume 20 counts, while one at 1:00 does not.
            If _VolumePoints Is Nothing OrElse _VolumePoints.Count = 0 Then
                Return False
            End If
            Dim fadeOuts As IEnumerable(Of MediaVolumePoint)
            Try
                ' Works on a snapshot copy of the list. The non-short-circuit And evaluates both
                ' tests for every point.
                fadeOuts = From v As MediaVolumePoint In _VolumePoints.ToList
                           Where v.Volume < 50 And v.Position.Ticks >= Me.EffectiveAbsoluteExtro.Ticks / 2
                If fadeOuts.HasItems Then Return True
                Return False 'note - fade ins dont have effect on trim for now
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public ReadOnly Property HasExtroOffset As Boolean
        Get
            Return (Me.ExtroOffset <> TimeSpan.Zero)
        End Get
    End Property

    Public ReadOnly Property HasAutoTrim As Boolean
        Get
            Return (Me.AutoTrimMode <> AutoTrimModeEnum.None)
        End Get
    End Property

    Public ReadOnly Property HasAutoTrimFade As Boolean
        Get
            ' Tests only the Fade bit, so both Fade and Trim modes qualify.
            Return (_AutoTrimMode And AutoTrimModeEnum.Fade) = AutoTrimModeEnum.Fade
        End Get
    End Property

    Public ReadOnly Property HasAutoTrimStretch As Boolean
        Get
            ' Tests only the Stretch bit, so both Stretch and Trim modes qualify. The play-rate
            ' division in GetEffectiveMainLength depends on this.
            Return (Me.AutoTrimMode And AutoTrimModeEnum.Stretch) = AutoTrimModeEnum.Stretch
        End Get
    End Property

    Public ReadOnly Property IsAutoTrimShrink As Boolean
        Get
            ' A rate above 1 makes the lengths shorter, because lengths are divided by the rate.
            ' For example, 1.25 turns 200 s into 160 s.
            Return _AutoTrimPlayRate > 1.0
        End Get
    End Property


    Public ReadOnly Property HasAutoTrimStretchAndFade As Boolean
        Get
            ' True only when both bits are set and nothing else, which is the Trim value.
            Return (_AutoTrimMode = (AutoTrimModeEnum.Fade Or AutoTrimModeEnum.Stretch))
        End Get
    End Property

    Public Function HasAutoTrimPlayRate() As Boolean
        ' Both 0 (not yet processed) and 1 count as "no rate". Only other values change the
        ' computed lengths.
        Return (Me.AutoTrimPlayRate <> 0 AndAlso Me.AutoTrimPlayRate <> 1)
    End Function

    Public ReadOnly Property HasLength As Boolean
        Get
            ' AppSpecific and RunToTimeHold items never have a length.
            Select Case _ItemType
                Case MyriadItemTypes.AppSpecific, MyriadItemTypes.RunToTimeHold
                    Return False
                Case Else
                    ' Media-type items need only the Good status bit, because their length comes
                    ' from the media.
                    If GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeMediaItem(_ItemType, False) Then
                        Return (_ItemStatus And LogItemStatusEnum.Good) = LogItemStatusEnum.Good
                    Else
                        ' Other types also need a positive ActualLength, since that is their only
                        ' source of length.
                        Return (Me._ActualLength > TimeSpan.Zero AndAlso (_ItemStatus And LogItemStatusEnum.Good) = LogItemStatusEnum.Good)
                    End If
            End Select
        End Get
    End Property


    <DataMember(EmitDefaultValue:=False, Name:="Title")>
    Public Property ItemTitle As String
        Get
            Return _ItemTitle
        End Get
        Set(value As String)
            If _ItemTitle Is Nothing OrElse Not (_ItemTitle.Equals(value)) Then
                _ItemTitle = value
                NotifyPropertyChanged("ItemTitle")
            End If
        End Set
    End Property
    Private _ItemTitle As String

    <DataMember(EmitDefaultValue:=False, Name:="TitleId")>
    Public Property ItemTitleId As Integer
        Get
            Return _ItemTitleId
        End Get
        Set(value As Integer)
            If Not _ItemTitleId.Equals(value) Then
                _ItemTitleId = value
                NotifyPropertyChanged("ItemTitleId")
            End If
        End Set
    End Property
    Private _ItemTitleId As Integer

    ''' <summary>array representation of artist name. Item is typically a song, but might be used in IDs and links</summary>
    Public Property Artists As ObservableCollection(Of ArtistInfo)
        Get
            ' Creates the collection through the property setter rather than the field, so
            ' subscribers are told that Artists and ItemSubTitle changed the first time the list
            ' is read.
            If _Artists Is Nothing Then Artists = New ObservableCollection(Of ArtistInfo)
            Return _Artists
        End Get
        Set(value As ObservableCollection(Of ArtistInfo))
            ' A collection is equal only to itself. Adding or removing artists inside it does not
            ' pass through here, which is why AddArtist raises ItemSubTitle itself.
            If _Artists Is Nothing OrElse Not (_Artists.Equals(value)) Then
                _Artists = value
                NotifyPropertyChanged("Artists")
                NotifyPropertyChanged("ItemSubTitle")
            End If
        End Set
    End Property
    Private _Artists As ObservableCollection(Of ArtistInfo)

    ''' <summary>
    ''' Returns Nothing for an empty list so that EmitDefaultValue:=False leaves it out. The setter
    ''' takes the incoming collection as it is.
    ''' </summary>
    <DataMember(Name:="Artists", EmitDefaultValue:=False)> Private Property ArtistsSerializer As ObservableCollection(Of ArtistInfo)
        Get
            If _Artists Is Nothing OrElse _Artists.Count = 0 Then
                Return Nothing
            Else
                Return _Artists
            End If
        End Get
        Set(value As ObservableCollection(Of ArtistInfo))
            _Artists = value
        End Set
    End Property

    ''' <summary>
    ''' With no artist list at all this returns False without asking the media item; the media
    ''' item is only checked when the own list lacks the id.
    ''' </summary>
    ''' <summary>
    ''' The ids of the item's own artists (none without an artist list).
    ''' </summary>
    Public ReadOnly Property ArtistIds As List(Of Integer)
        Get
            ' Builds a new list on each read, so changes made to the returned list do not affect
            ' the artists.
            If _Artists Is Nothing Then Return New List(Of Integer)
            Return _Artists.Select(Function(info) info.ArtistId).ToList()
        End Get
    End Property

    ''' <summary>
    ''' True when a split group item names this group: its group id is held in Information(1).
    ''' </summary>
    Public Function LogItemMatchesSplitGroupPredicate(group As Splits.SplitGroup) As Boolean
        ' CInt rounds the Single slot to the nearest whole number before comparing it with the
        ' group's id.
        Return group IsNot Nothing AndAlso CInt(Information(1)) = group.GroupId
    End Function

    ''' <summary>
    ''' Checks the item's own artist ids first, then asks the media item. An item with no artist
    ''' list returns False at once.
    ''' </summary>
    Public Function HasArtist(artistId As Integer) As Boolean
        If _Artists Is Nothing Then
            Return False
        ElseIf _Artists.Any(Function(info) info.ArtistId.Equals(artistId)) Then
            Return True
        ElseIf _MediaItem Is Nothing Then
            Return False
        Else
            ' Reached only when the own list exists but lacks the id, so an item with an empty
            ' list can still match through its media.
            Return _MediaItem.HasArtist(artistId)
        End If
    End Function

    Public Sub AddArtist(id As Integer, name As String)
        AddArtist(New ArtistInfo(id, name))
    End Sub

    Public Sub AddArtist(newArtist As ArtistInfo)
        If newArtist IsNot Nothing Then
            ' An artist is skipped when an existing named artist has the same name, compared
            ' case-insensitively in the current culture. Nameless artists never match, so several
            ' id-only artists can be added, and an artist with a duplicate name is dropped even if
            ' its id differs.
            If Not Artists.Where(Function(a) a?.ArtistName > "" AndAlso a.ArtistName.Equals(newArtist.ArtistName, StringComparison.CurrentCultureIgnoreCase)).Select(Function(a) a).Any Then
                Artists.Add(newArtist)
                NotifyPropertyChanged("ItemSubTitle")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears the title id and every artist id but keeps the names, so the titles still read the
    ''' same.
    ''' </summary>
    Public Sub ClearTitleAndArtistIds(clearMediaItemIds As Boolean)
        ItemTitleId = 0
        If _Artists IsNot Nothing Then
            For Each artist In _Artists
                artist.ArtistId = 0
            Next
        End If
        ' The media item's own ids are cleared only on request, and only when a media item is
        ' attached.
        If clearMediaItemIds Then _MediaItem?.ClearTitleAndArtistIds()
    End Sub


    ''' <summary>overrides all computer generated text</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ForceItemSubTitle As String
        Get
            Return _ForceItemSubTitle
        End Get
        Set(value As String)
            If _ForceItemSubTitle Is Nothing OrElse Not (_ForceItemSubTitle.Equals(value)) Then
                _ForceItemSubTitle = value
                NotifyPropertyChanged("ForceItemSubTitle")
                NotifyPropertyChanged("ItemSubTitle")
            End If
        End Set
    End Property
    Private _ForceItemSubTitle As String
    ''' <summary>normal text lines for grids to avoid startup of property evaluator and re-renderer cycle on grid db events</summary>
    Public Overridable ReadOnly Property ItemSubTitle As String
        Get
            ' A non-empty ForceItemSubTitle wins outright. Otherwise the artist names are joined
            ' with ", ", so artists "A" and "B" give "A, B". With no artist list the result is "".
            If _ForceItemSubTitle > "" Then
                Return _ForceItemSubTitle
            Else
                Dim typ As MyriadItemTypes = ItemType
                If _Artists IsNot Nothing Then
                    ' Names that are Nothing or empty still take a place in the join, which leaves
                    ' doubled separators.
                    Return String.Join(", ", (From a As ArtistInfo In _Artists Select a.ArtistName).ToArray)
                End If
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' For callers that changed title data the setters did not see, such as the linked media item,
    ''' so bound views refresh all three.
    ''' </summary>
    Public Sub NotifyTitlesUpdated()
        NotifyPropertyChanged("ItemTitle")
        NotifyPropertyChanged("ItemSubTitle")
        NotifyPropertyChanged("ForceItemSubTitle")
    End Sub

    ''' <summary>Indictes that there are notes that will be pulled on save</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property HasNotes As Boolean
        Get
            Return _HasNotes
        End Get
        Set(value As Boolean)
            If value <> _HasNotes Then
                _HasNotes = value
                NotifyPropertyChanged("HasNotes")
            End If
        End Set
    End Property
    Private _HasNotes As Boolean


    ''' <summary>
    ''' A WithEvents field moves its CollectionChanged subscription whenever it is assigned. So
    ''' NotesPropertyChanged follows whichever collection is current, including one set by
    ''' NotesSerializer during deserialization.
    ''' </summary>
    Private WithEvents _Notes As ObservableCollection(Of ItemNote)

    Public Property Notes As ObservableCollection(Of ItemNote)
        Get
            ' The getter creates the collection on first read, so the CollectionChanged handler is
            ' attached from then on.
            If _Notes Is Nothing Then _Notes = New ObservableCollection(Of ItemNote)
            Return _Notes
        End Get
        Set(value As ObservableCollection(Of ItemNote))
            ' Reference equality, as for the other collections. Adding or removing notes raises
            ' NotesPropertyChanged, not PropertyChanged.
            If _Notes Is Nothing OrElse Not (_Notes.Equals(value)) Then
                _Notes = value
                NotifyPropertyChanged("Notes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty collection so that EmitDefaultValue:=False leaves it out.
    ''' </summary>
    <DataMember(Name:="Notes", EmitDefaultValue:=False)> Private Property NotesSerializer As ObservableCollection(Of ItemNote)
        Get
            If _Notes Is Nothing OrElse _Notes.Count = 0 Then
                Return Nothing
            Else
                Return _Notes
            End If
        End Get
        Set(value As ObservableCollection(Of ItemNote))
            _Notes = value
        End Set
    End Property

    ''' <summary>
    ''' With a type given, returns the first note of that type. Without one, returns the first note
    ''' of any type. Returns Nothing when nothing matches.
    ''' </summary>
    Public Function GetFirstAvailableNote(noteType As NoteType.NotesTypeEnum?) As ItemNote
        If noteType.HasValue Then
            Return Notes.FirstOrDefault(Function(n) n.NoteType = noteType.Value)
        Else
            Return Notes.FirstOrDefault
        End If
    End Function

    Public Event NotesPropertyChanged As NotesPropertyChangedEventHandler
    ''' <summary>
    ''' Passes on only additions, removals and replacements within the collection. Edits to the text
    ''' of a note already in the list do not arrive here.
    ''' </summary>
    Private Sub _Notes_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _Notes.CollectionChanged
        RaiseEvent NotesPropertyChanged(sender, e)
    End Sub
    Public Shadows Delegate Sub NotesPropertyChangedEventHandler(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

    <DataMember(EmitDefaultValue:=False)>
    Public Property Settings As String
        Get
            Return _Settings
        End Get
        Set(value As String)
            If _Settings Is Nothing OrElse Not (_Settings.Equals(value)) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property
    Private _Settings As String

    <DataMember(EmitDefaultValue:=False)>
    Public Property CharacteristicPercentages As ItemCharacteristicPercentages
        Get
            Return _CharacteristicPercentages
        End Get
        Set(value As ItemCharacteristicPercentages)
            If _CharacteristicPercentages Is Nothing OrElse Not (_CharacteristicPercentages.Equals(value)) Then
                _CharacteristicPercentages = value
                NotifyPropertyChanged("CharacteristicPercentages")
            End If
        End Set
    End Property
    Private _CharacteristicPercentages As ItemCharacteristicPercentages

    <DataMember(EmitDefaultValue:=False)>
    Public Property SchedulerSettings As LogItemSchedulerSettings
        Get
            ' The getter creates the settings on first read, so the Set... methods below can work
            ' on them directly.
            If _SchedulerSettings Is Nothing Then _SchedulerSettings = New LogItemSchedulerSettings
            Return _SchedulerSettings
        End Get
        Set(value As LogItemSchedulerSettings)
            If _SchedulerSettings Is Nothing OrElse Not (_SchedulerSettings.Equals(value)) Then
                _SchedulerSettings = value
                NotifyPropertyChanged("SchedulerSettings")
            End If
        End Set
    End Property
    Private _SchedulerSettings As LogItemSchedulerSettings

    ''' <summary>
    ''' Upserts the first-ranked (index 1) scheduled attribute of a given type and, for some item
    ''' types, copies the number into an Information slot as well.
    ''' </summary>
    Public Sub SetFirstScheduledAttribute(attributesStationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer)
        If _SchedulerSettings Is Nothing Then SchedulerSettings = New LogItemSchedulerSettings
        With _SchedulerSettings
            If .ItemAttributes Is Nothing Then .ItemAttributes = New List(Of ItemAttribute)()
            ' At most one index-1 entry per attribute type is kept. An existing entry has only its
            ' number changed and keeps its station id.
            Dim attrib As ItemAttribute = .ItemAttributes.Where(Function(a) a.AttributeType = attributeType AndAlso a.AttributeIndex = 1).FirstOrDefault()
            If attrib Is Nothing Then
                attrib = New ItemAttribute(attributesStationId, attributeType, 1, attributeNumber)
                .ItemAttributes.Add(attrib)
            Else
                attrib.AttributeNumber = attributeNumber
            End If
            Select Case ItemType
                Case MyriadItemTypes.Link, MyriadItemTypes.Media, MyriadItemTypes.Countdown, MyriadItemTypes.PlayList, MyriadItemTypes.AutoHookSong
                    ' The slot is one past the attribute type. For example, attribute type 1
                    ' writes Information(2).
                    Dim nOffset As Integer = 1 + attributeType '1=category attribute
                    ' Only slots 2 to 6 are written, so attribute types 1 to 5 reach Information.
                    ' Other types are stored in the settings only.
                    If IsInRange(nOffset, 2, 6) Then
                        Information(nOffset) = attributeNumber 'preload preferred first, if user re-orders attribute order, this will be overridden
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The same upsert rule for prevented attributes. Unlike the scheduled version, it does not
    ''' touch Information.
    ''' </summary>
    Public Sub SetFirstPreventedAttribute(attributesStationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer)
        If _SchedulerSettings Is Nothing Then SchedulerSettings = New LogItemSchedulerSettings
        With _SchedulerSettings
            If .PreventedAttributes Is Nothing Then .PreventedAttributes = New List(Of ItemAttribute)()
            Dim attrib As ItemAttribute = .PreventedAttributes.Where(Function(a) a.AttributeType = attributeType AndAlso a.AttributeIndex = 1).FirstOrDefault()
            If attrib Is Nothing Then
                attrib = New ItemAttribute(attributesStationId, attributeType, 1, attributeNumber)
                .PreventedAttributes.Add(attrib)
            Else
                attrib.AttributeNumber = attributeNumber
            End If
        End With
    End Sub

    <DataMember(Name:="RejectedItems", EmitDefaultValue:=False)>
    Public Property RejectedItems As List(Of Schedule.RejectedItem)
        Get
            Return _RejectedItems
        End Get
        Set(value As List(Of Schedule.RejectedItem))
            If _RejectedItems Is Nothing OrElse Not (_RejectedItems.Equals(value)) Then
                _RejectedItems = value
                NotifyPropertyChanged("RejectedItems")
            End If
        End Set
    End Property
    Private _RejectedItems As List(Of Schedule.RejectedItem)

    ''' <summary>
    ''' A Nothing item is ignored.
    ''' </summary>
    Public Sub AddRejectedItem(item As Schedule.RejectedItem)
        If item IsNot Nothing Then
            If _RejectedItems Is Nothing Then
                ' The first rejection creates the list through the property, which raises
                ' RejectedItems.
                RejectedItems = New List(Of Schedule.RejectedItem)(New Schedule.RejectedItem() {item})
            Else
                ' Later additions go straight into the list and raise no notification.
                _RejectedItems.Add(item)
            End If
        End If
    End Sub

    ''' <summary>id for persist.Media record</summary> 
    <DataMember(EmitDefaultValue:=False)>
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            If value <> _MediaId Then
                _MediaId = value
                NotifyPropertyChanged("MediaId")
            End If
        End Set
    End Property
    Private _MediaId As Integer

    ''' <summary>reference ext system - used for v.3 integration</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property MediaExternalReference As String
        Get
            Return _MediaExternalReference
        End Get
        Set(value As String)
            If _MediaExternalReference Is Nothing OrElse Not (_MediaExternalReference.Equals(value)) Then
                _MediaExternalReference = value
                NotifyPropertyChanged("MediaExternalReference")
            End If
        End Set
    End Property
    Private _MediaExternalReference As String

    <DataMember(EmitDefaultValue:=False)>
    Public Property MediaItem As MediaItem
        Get
            Return _MediaItem
        End Get
        Set(value As MediaItem)
            ' The media start and end views read from the media item, so they are notified with
            ' it. The timing properties are not notified here.
            If _MediaItem Is Nothing OrElse Not (_MediaItem.Equals(value)) Then
                _MediaItem = value
                NotifyPropertyChanged("MediaItem")
                NotifyPropertyChanged("EffectiveAbsoluteMediaStart")
                NotifyPropertyChanged("EffectiveAbsoluteMediaEnd")
            End If
        End Set
    End Property
    Private _MediaItem As MediaItem

    <DataMember(EmitDefaultValue:=False)>
    Public Property MediaList As MediaList
        Get
            Return _MediaList
        End Get
        Set(value As MediaList)
            If _MediaList Is Nothing OrElse Not (_MediaList.Equals(value)) Then
                _MediaList = value
                NotifyPropertyChanged("MediaList")
            End If
        End Set
    End Property
    Private _MediaList As MediaList

    ''' <summary>
    ''' Code form gives the single characters "X", "-" and "+". Xml form gives lower-case words and
    ''' other forms give capitalised words. An unknown value gives "".
    ''' </summary>
    Public Shared Function GetChainTypeAsString(chainType As LogItemChainTypeEnum, descriptionType As ItemDescriptionTypeEnum) As String
        'This function receives an chainType to be returned as string
        Select Case chainType
            Case LogItemChainTypeEnum.Auto
                If descriptionType = ItemDescriptionTypeEnum.Code Then
                    Return "X"
                Else
                    Return IIf(descriptionType = ItemDescriptionTypeEnum.Xml, "auto", "Auto")
                End If
            Case LogItemChainTypeEnum.Stop
                If descriptionType = ItemDescriptionTypeEnum.Code Then
                    Return "-"
                Else
                    Return IIf(descriptionType = ItemDescriptionTypeEnum.Xml, "stop", "Stop")
                End If
            Case LogItemChainTypeEnum.Sweep
                If descriptionType = ItemDescriptionTypeEnum.Code Then
                    Return "+"
                Else
                    Return IIf(descriptionType = ItemDescriptionTypeEnum.Xml, "sweep", "Sweep")
                End If
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Accepts either the word or the code character, trimmed and in any case, whatever
    ''' descriptionType is passed. The argument must not be Nothing, since it is trimmed directly.
    ''' </summary>
    Public Shared Function GetChainTypeFromString(ByVal chainType As String, descriptionType As ItemDescriptionTypeEnum) As LogItemChainTypeEnum
        'This function receives a chainType as string to be returned as chainType enum
        Dim value As String = chainType.Trim.ToLower
        ' For example, " STOP " and "-" both give Stop.
        Select Case value
            Case "auto", "x"
                Return LogItemChainTypeEnum.Auto
            Case "stop", "-"
                Return LogItemChainTypeEnum.Stop
            Case "sweep", "+"
                Return LogItemChainTypeEnum.Sweep
            Case Else
                ' Unrecognised text falls back to Auto, not to the class default of Stop.
                Return LogItemChainTypeEnum.Auto
        End Select
    End Function

    ''' <summary>indicates end transition to next item at 100% playout prior to stream loss</summary>
    <DataMember(EmitDefaultValue:=True)>
    Public Property ChainType As LogItemChainTypeEnum
        Get
            Return _ChainType
        End Get
        Set(value As LogItemChainTypeEnum)
            ' EmitDefaultValue:=True on this member means the chain type is written even when it
            ' holds the enum's default value.
            If value <> _ChainType Then
                _ChainType = value
                NotifyPropertyChanged("ChainType")
            End If
        End Set
    End Property
    ''' <summary>
    ''' New items stop at their end unless they are told to chain. SetXml, however, defaults to Auto
    ''' when the element is missing.
    ''' </summary>
    Private _ChainType As LogItemChainTypeEnum = LogItemChainTypeEnum.Stop

    ''' <summary>
    ''' The same word and code forms as the two shared helpers, so ChainTypeDescription(Code) gives
    ''' "X", "-" or "+".
    ''' </summary>
    Public Property ChainTypeDescription(Optional descriptionType As ItemDescriptionTypeEnum = ItemDescriptionTypeEnum.Description) As String
        'This function receives an chainType as enum to be returned as string
        Get
            ' The setter writes the field directly and raises no PropertyChanged for ChainType.
            Return GetChainTypeAsString(_ChainType, descriptionType)
        End Get
        Set(value As String)
            'This function receives a chainType as string to be returned as chainType enum
            _ChainType = GetChainTypeFromString(value, descriptionType)
        End Set
    End Property

    ''' <summary>maintained from parent section in hour to acccodate item remaps for continous hour segments</summary>
    <DataMember(Name:="HourMode")>
    Public Property ParentSectionHourMode As DbCoreShared.QaeModeEnum
        Get
            ' No EmitDefaultValue is given, so HourMode is always written, even at its default.
            Return _ParentSectionHourMode
        End Get
        Set(value As DbCoreShared.QaeModeEnum)
            If Not _ParentSectionHourMode.Equals(value) Then
                _ParentSectionHourMode = value
                NotifyPropertyChanged("ParentSectionHourMode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as LiveAssist until the parent section assigns its mode.
    ''' </summary>
    Private _ParentSectionHourMode As DbCoreShared.QaeModeEnum = DbCoreShared.QaeModeEnum.LiveAssist

    <DataMember(EmitDefaultValue:=False)>
    Public Property InformationLevel As LogItemAdditionalInfoEnum
        Get
            Return _InformationLevel
        End Get
        Set(value As LogItemAdditionalInfoEnum)
            If Not _InformationLevel.Equals(value) Then
                _InformationLevel = value
                NotifyPropertyChanged("InformationLevel")
            End If
        End Set
    End Property
    Private _InformationLevel As LogItemAdditionalInfoEnum

    ''' <summary>setting only - indicates item was cloned as not movable, for front end user visibility</summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsDisplayItemOnly As Boolean
        Get
            Return _IsDisplayItemOnly
        End Get
        Set(value As Boolean)
            If Not _IsDisplayItemOnly.Equals(value) Then
                _IsDisplayItemOnly = value
                NotifyPropertyChanged("IsDisplayItemOnly")
            End If
        End Set
    End Property
    Private _IsDisplayItemOnly As Boolean

    ''' <summary>
    ''' A condition that ends an item's play. The only kind shown is a hardware line reaching a
    ''' given state. Stored in EndTriggers and written as endTrigger elements in Xml.
    ''' </summary>
    Public Class EndTrigger

        Public Enum TriggerTypeEnum
            None = 0
            Hardware = 1
        End Enum

        ''' <summary>
        ''' DefaultValue(0) together with EmitDefaultValue:=False keeps None out of the output, and
        ''' the string enum converter writes the name rather than the number in Json.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False), DefaultValue(0), JsonConverter(GetType(StringEnumConverter))>
        Public Property TriggerType As TriggerTypeEnum = TriggerTypeEnum.None

        ''' <summary>
        ''' Written by name in Json through EnumNameJsonConverter, and by EnumName in the Xml
        ''' property.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False), DefaultValue(0), JsonConverter(GetType(EnumNameJsonConverter))>
        Public Property HWLineState As HardwareLineStateEnum

        <DataMember(EmitDefaultValue:=False), DefaultValue(0)>
        Public Property HWLineNumber As Integer

        ''' <summary>
        ''' Sets all three fields together, so a trigger never has the Hardware type without its
        ''' line settings.
        ''' </summary>
        Public Sub SetToHardware(lineState As HardwareLineStateEnum, lineNumber As Integer)
            TriggerType = TriggerTypeEnum.Hardware
            HWLineState = lineState
            HWLineNumber = lineNumber
        End Sub

        ''' <summary>
        ''' Builds a hardware trigger in one step. The empty constructor leaves the type as None.
        ''' </summary>
        Public Sub New(hardwareState As HardwareLineStateEnum, hardwareLine As Integer)
            SetToHardware(hardwareState, hardwareLine)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills the trigger from an endTrigger element. If SetXml rejects the element, the
        ''' defaults stay in place.
        ''' </summary>
        Public Sub New(xml As XElement)
            SetXml(xml)
        End Sub


        <JsonIgnore>
        Public ReadOnly Property Xml As XElement
            Get
                ' Writes type, hwLineState and hwLineNumber as child elements, which SetXml reads
                ' back by the same names.
                Dim endTriggerX As XElement = <endTrigger>
                                                      <type><%= _TriggerType %></type>
                                                      <hwLineState><%= _HWLineState.EnumName %></hwLineState>
                                                      <hwLineNumber><%= _HWLineNumber %></hwLineNumber>
                                                  </endTrigger>
                Return endTriggerX
            End Get
        End Property

        ''' <summary>
        ''' Returns False for Nothing or for an element without children, leaving the trigger
        ''' unchanged. Missing children keep their current values because those values are passed in
        ''' as the read defaults.
        ''' </summary>
        Public Function SetXml(endTriggerX As XElement) As Boolean
            If endTriggerX Is Nothing Then Return False
            If Not endTriggerX.HasElements Then Return False
            Me.TriggerType = XmlFn.ReadSettingFromXml(Of TriggerTypeEnum)(endTriggerX, "type", Me._TriggerType)
            Me.HWLineState = XmlFn.ReadSettingFromXml(Of HardwareLineStateEnum)(endTriggerX, "hwLineState", Me._HWLineState)
            Me.HWLineNumber = XmlFn.ReadSettingFromXml(Of Integer)(endTriggerX, "hwLineNumber", Me._HWLineNumber)

            Return True
        End Function
    End Class

    Public Property EndTriggers As List(Of EndTrigger)
        Get
            ' The getter creates the list on first read, so callers can add to it directly.
            If _EndTriggers Is Nothing Then _EndTriggers = New List(Of EndTrigger)
            Return _EndTriggers
        End Get
        Set(value As List(Of EndTrigger))
            If _EndTriggers Is Nothing OrElse Not (_EndTriggers.Equals(value)) Then
                _EndTriggers = value
                NotifyPropertyChanged("EndTriggers")
            End If
        End Set
    End Property
    Private _EndTriggers As List(Of EndTrigger)

    ''' <summary>
    ''' Returns Nothing for an empty list so that EmitDefaultValue:=False leaves it out.
    ''' </summary>
    <DataMember(Name:="EndTriggers", EmitDefaultValue:=False)> Private Property EndTriggersSerializer As List(Of EndTrigger)
        Get
            If _EndTriggers Is Nothing OrElse _EndTriggers.Count = 0 Then
                Return Nothing
            Else
                Return _EndTriggers
            End If
        End Get
        Set(value As List(Of EndTrigger))
            _EndTriggers = value
        End Set
    End Property

#Region "information array"
    ''' <summary>
    ''' Used as a VB upper bound, so each array below has 7 elements, indexes 0 to 6. The Xml,
    ''' SetXml and legacy formats use indexes 1 to 6 only.
    ''' </summary>
    Public Const INFORMATION_ARRAYSIZE As Integer = 6
    ''' <summary>
    ''' General-purpose numeric slots whose meaning depends on the item type. Slot 1 holds a split
    ''' group id, slot 3 tells voice links apart, and slots 2 to 6 can hold scheduled attribute
    ''' numbers.
    ''' </summary>
    Public Information(INFORMATION_ARRAYSIZE) As Single
    ''' <summary>
    ''' Text slots that run parallel to Information. SetLegacyXml stores auto-hook parameters as
    ''' Json in slot 1.
    ''' </summary>
    Public InformationString(INFORMATION_ARRAYSIZE) As String


    ''' <summary>
    ''' An array of all zeros is written as Nothing and so left out. Otherwise the whole array is
    ''' written, index 0 included.
    ''' </summary>
    <DataMember(Name:="Information", EmitDefaultValue:=False)> Private Property InformationSerializer As Single()
        Get
            If Information Is Nothing OrElse Not (Information.Any(Function(s) Not (s.Equals(0)))) Then
                Return Nothing
            Else
                Return Information
            End If
        End Get
        Set(value As Single())
            ' A missing or empty array is replaced by a fresh 7-element array of zeros. A
            ' non-empty array is taken as it is, whatever its length.
            If value Is Nothing OrElse value.Count = 0 Then
                ReDim Information(INFORMATION_ARRAYSIZE)
            Else
                Information = value
            End If
        End Set
    End Property

    <DataMember(Name:="InformationString", EmitDefaultValue:=False)> Private Property InformationStringSerializer As String()
        Get
            ' Left out when every entry is blank, in the same way as the numeric array.
            If InformationString Is Nothing OrElse Not (InformationString.Any(Function(s) Not (String.IsNullOrWhiteSpace(s)))) Then
                Return Nothing
            Else
                Return InformationString
            End If
        End Get
        Set(value As String())
            ' A missing or empty array is replaced by 7 empty strings, the same state
            ' CheckDefaults creates.
            If value Is Nothing OrElse value.Count = 0 Then
                ReDim InformationString(INFORMATION_ARRAYSIZE)
                For n As Integer = 0 To InformationString.Count - 1
                    InformationString(n) = ""
                Next
            Else
                InformationString = value
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Appends the sequence reference to the short summary, for example "Song : Title (Artist)
    ''' (Media:42) (Ref:7)". The exact prefix comes from the type description.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim summary As String
        summary = SimpleSummary
        Return String.Format("{0} (Ref:{1})", summary, ToInvariantString(_ItemSequence.Reference))
    End Function

    Public ReadOnly Property Summary As String
        Get
            Return ToString()
        End Get
    End Property

    Public ReadOnly Property SimpleSummary As String
        Get
            ' The layout depends on the type. Media items with a record show the artists and the
            ' media id. Gap items show only the scheduled length. LiveAutoHook shows "? items" in
            ' place of a count.
            Select Case ItemType
                Case MyriadItemTypes.LiveAutoHook
                    Return String.Format("{0} : ? items", Me.ItemTypeDescription())
                Case MyriadItemTypes.AudioFile, MyriadItemTypes.PlayList, MyriadItemTypes.Segue, MyriadItemTypes.VirtualScheduled
                    Return String.Format("{0} : {1} ({2})", Me.ItemTypeDescription(), Me.ItemTitle, ReferenceDateTimeUtc.ToLocalTime.ToString("o"), Me.MediaId)
                Case MyriadItemTypes.Countdown 'song
                    Return String.Format("{0} : {1} by {2} (Media:{3})", Me.ItemTypeDescription(), Me.ItemTitle, Me.ItemSubTitle, Me.MediaId)
                Case MyriadItemTypes.Media 'song
                    ' A song with no media record shows the reference time in place of the media
                    ' id.
                    If MediaId > 0 Then
                        Return String.Format("{0} : {1} ({2}) (Media:{3})", Me.ItemTypeDescription(), Me.ItemTitle, Me.ItemSubTitle, Me.MediaId)
                    Else
                        Return String.Format("{0} : {1} ({2})", Me.ItemTypeDescription(), Me.ItemTitle, Me.ReferenceDateTimeUtc.ToLocalTime.ToString("o"), Me.MediaId)
                    End If
                Case MyriadItemTypes.Gap
                    ' Uses the constant TimeSpan format, so a 30-second gap reads "Gap: +
                    ' 00:00:30".
                    Return "Gap: + " & Me.ReferenceLength.ToString("c")
                Case Else
                    Return String.Format("{0} : {1} ({2}) (Media:{3})", Me.ItemTypeDescription(), Me.ItemTitle, Me.ItemSubTitle, Me.MediaId)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Sets a Stop chain and a zero reference, then creates the arrays and collections through
    ''' CheckDefaults. The other constructors run this one first.
    ''' </summary>
    Public Sub New()
        Reference = 0
        ChainType = LogItemChainTypeEnum.Stop
        CheckDefaults()
    End Sub

    ''' <summary>
    ''' Places the item in the hour derived from baseDate. Index -1 marks it as not yet ordered
    ''' within that base.
    ''' </summary>
    Public Sub New(ByVal baseDate As DateTime)
        Me.New()
        SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(baseDate)
        ' Setting SequenceBase above has already refreshed the cached base date, so only the index
        ' is left to set.
        SequenceIndex = -1
    End Sub

    Public Sub New(sequenceBase As Integer)
        Me.New()
        Me.SequenceBase = sequenceBase
        Me.SequenceIndex = -1
    End Sub

    ''' <summary>
    ''' Builds a space-separated string of key=value fields with AddStringSection2. Most fields are
    ''' written only when they differ from their defaults, so a bare item produces little more than
    ''' Ref, AppVer, SerVer and IType.
    ''' </summary>
    Public Function GetLegacySerialisation(includeMediaInformation As Boolean) As String
        Dim sLog = ""
        sLog = AddStringSection2(sLog, "Ref", LegacyHelper.CnvDoubleToString(Me.Reference), "=", False, " ")
        Dim RefDate As DateTime
        ' The base date is converted to local clock time. It is written only when its year is
        ' after 2000, which skips unset dates.
        RefDate = Me.SequenceBaseDateTimeUtc.ToLocalTime
        If RefDate.Year > 2000 Then
            ' The local clock value is then marked as UTC, so SchHour is computed from the local
            ' wall-clock hour rather than the UTC one.
            RefDate = System.DateTime.SpecifyKind(RefDate, DateTimeKind.Utc)
            Dim baseHHMMSS As Long = LogItemSequence.GetSequenceBaseFromUtcDateTime(RefDate)
            If baseHHMMSS <> 0 Then
                sLog = AddStringSection2(sLog, "SchHour", baseHHMMSS.ToString, "=", False, " ")
            End If
        End If

        ' The version of the executing assembly, cut to three parts and prefixed with "v".
        With System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
            sLog = AddStringSection2(sLog, "AppVer", "v" & .ToString(3), "=", False, " ")
        End With

        ' Invariant formatting keeps the decimal point the same whatever the machine's culture is.
        sLog = AddStringSection2(sLog, "SerVer", ToInvariantString(SERIALISATION_VERSION_LOG), "=", False, " ")
        sLog = AddStringSection2(sLog, "IType", ToInvariantString(Me.ItemType), "=", False, " ")
        ' A failure code of 0 means no failure and is left out.
        If Me.FailureCode <> 0 Then
            sLog = AddStringSection2(sLog, "FailureCode", ToInvariantString(Me.FailureCode), "=", False, " ")
        End If

        If Me.ItemReference > "" Then sLog = AddStringSection2(sLog, "IRef", Me.ItemReference, "=", True, " ")
        If Me.ExtSchedulerReference > "" Then sLog = AddStringSection2(sLog, "ExtSchRef", Me.ExtSchedulerReference, "=", True, " ")
        If Me.ItemStatus <> LogItemStatusEnum.Empty Then sLog = AddStringSection2(sLog, "IStatus", ToInvariantString(Me.ItemStatus), "=", False, " ")
        If Me.ItemFlags <> 0 Then sLog = AddStringSection2(sLog, "IFlags", ToInvariantString(Me.ItemFlags), "=", False, " ")

        If HasPlayed Then
            sLog = AddStringSection2(sLog, "Played", "1", "=", False, " ")
        End If

        If Me.PlayingLocation <> 0 Then sLog = AddStringSection2(sLog, "PlyLoc", ToInvariantString(Me.PlayingLocation), "=", False, " ")

        'store end type
        If Me.ChainType <> LogItemChainTypeEnum.Stop Then
            ' Stop is the default and is not written. Any other chain type is written under both
            ' end-type keys with the same value.
            sLog = AddStringSection2(sLog, "SchEndType", ToInvariantString(Me.ChainType), "=", False, " ")
            sLog = AddStringSection2(sLog, "ActEndType", ToInvariantString(Me.ChainType), "=", False, " ")
        End If

        ' The media's own ending type is written only when a media item is attached and its ending
        ' is not None.
        If Me._MediaItem IsNot Nothing AndAlso Me._MediaItem.Ending <> MediaEndingEnum.None Then
            sLog = AddStringSection2(sLog, "IEndType", CInt(Me._MediaItem.Ending).ToString, "=", False, " ")
        End If

        ' IDt is the OLE Automation number of the local base date, with the time of day cut off.
        If RefDate.Year > 2000 Then
            sLog = AddStringSection2(sLog, "IDt", ToInvariantString(RefDate.Date.ToOADate), "=", False, " ")
        End If

        If Me.EstimatedStartDateTimeUtc.Year > 2000 Then
            ' The estimated start is converted to local time and written without a zone marker, as
            ' year-month-day, a T, then hours, minutes and seconds.
            Dim tmpUTC As DateTime = System.DateTime.SpecifyKind(_EstimatedStartDateTimeUtc.ToLocalTime, System.DateTimeKind.Unspecified)
            sLog = AddStringSection2(sLog, "EstStDtTm", tmpUTC.ToString("yyyy\-MM\-dd\THH\:mm\:ss"), "=", False, " ")
        End If

        If Me.ReferenceDateTimeUtc > New Date Then
            ' RefTm is the number of seconds after local midnight. For example, a reference of
            ' 14:30 local time is written as 52200.
            sLog = AddStringSection2(sLog, "RefTm", ToInvariantString((Me.ReferenceDateTimeUtc.ToLocalTime).TimeOfDay.TotalSeconds), "=", False, " ")
        End If

        If Me.ItemNumber <> 0 Then sLog = AddStringSection2(sLog, "INo", ToInvariantString(Me.ItemNumber), "=", False, " ")
        If Me.ItemTitle > "" Then sLog = AddStringSection2(sLog, "ITitle", Me.ItemTitle, "=", True, " ")
        If Me.ItemTitleId <> 0 Then sLog = AddStringSection2(sLog, "ITNo", ToInvariantString(Me.ItemTitleId), "=", False, " ")
        Dim nIndex, nMax As Integer
        ' Only the first three artists are written, numbered from 1. A name and an id are each
        ' written only when present.
        nMax = Math.Min(Me.Artists.Count, ARTIST_ARRAY_SIZE)
        For nIndex = 1 To nMax
            With Me._Artists(nIndex - 1)
                If .ArtistName > "" Then sLog = AddStringSection2(sLog, "AName" & ToInvariantString(nIndex), .ArtistName, "=", True, " ")
                If .ArtistId <> 0 Then sLog = AddStringSection2(sLog, "ANo" & ToInvariantString(nIndex), ToInvariantString(.ArtistId), "=", False, " ")
            End With
        Next

        'compressed media dat for vocallinks, triggercounts, sweeps & autohooks
        includeMediaInformation = False
        ' Whether the media-related fields are written is decided here from the item type alone.
        ' The listed media-bearing types include them, and AutoHookLive and all other types leave
        ' them out.
        Select Case Me.ItemType
            Case MyriadItemTypes.Countdown, MyriadItemTypes.Media, MyriadItemTypes.Link, MyriadItemTypes.VoiceLink, MyriadItemTypes.GraphicsCue, MyriadItemTypes.AutoHookHour, MyriadItemTypes.AutoHookSong
                includeMediaInformation = True
            Case MyriadItemTypes.AutoHookLive
                includeMediaInformation = False
        End Select

        ' Slots 1 to 6 are written when non-zero, as Inf1 to Inf6. Slot 0 is never written.
        For n As Integer = 1 To INFORMATION_ARRAYSIZE
            If Information(n) <> 0 Then
                sLog = AddStringSection2(sLog, "Inf" & ToInvariantString(n), Information(n).ToString, "=", False, " ")
            End If
        Next
        For n As Integer = 1 To INFORMATION_ARRAYSIZE
            If Not String.IsNullOrWhiteSpace(InformationString(n)) Then
                sLog = AddStringSection2(sLog, "InfStr" & ToInvariantString(n), Trim(InformationString(n)), "=", True, " ")
            End If
        Next


        ' HDRef carries the media record id, followed by the fade and extro overrides when they
        ' apply.
        If includeMediaInformation Then
            If _MediaId > 0 Then sLog = AddStringSection2(sLog, "HDRef", _MediaId.ToString, "=", True, " ")
            If (Me._AutoTrimMode And AutoTrimModeEnum.Fade) = AutoTrimModeEnum.Fade AndAlso Me._AutoTrim <> TimeSpan.Zero Then
                ' The fade start is written 1.5 s before the trim point, with a fixed length of 4.
                ' For example, an AutoTrim of 180 s gives AFSt 178.5 and AFLn 4.
                sLog = AddStringSection2(sLog, "AFSt", ToInvariantString(Me._AutoTrim.TotalSeconds - 1.5), "=", False, " ")
                sLog = AddStringSection2(sLog, "AFLn", ToInvariantString(4), "=", False, " ")
            End If
            If Me.ExtroOffset <> TimeSpan.Zero Then
                ' The absolute effective extro is written in seconds, not the offset itself. So an
                ' extro at 3:02 with an offset of -0:10 is written as 172.
                sLog = AddStringSection2(sLog, "ExOvr", ToInvariantString(Me.EffectiveAbsoluteExtro.TotalSeconds), "=", False, " ")
            End If
        End If

        ' Lengths are written in seconds and only when they are positive.
        If Me.ActualLength.TotalSeconds > 0 Then
            sLog = AddStringSection2(sLog, "EstLn", ToInvariantString(Me.ActualLength.TotalSeconds), "=", False, " ")
        End If
        If Me.ReferenceLength.TotalSeconds > 0 Then
            sLog = AddStringSection2(sLog, "SchLn", ToInvariantString(Me.ReferenceLength.TotalSeconds), "=", False, " ")
        End If

        'note - store media start/stop times and fades separately
        If includeMediaInformation And _MediaItem IsNot Nothing Then
            'StartOffset in use with some censorship to show initial profanity exerpt
            'Visual fades - allow longer for visual guide
            'Media start as _media.medialengtht.start
            'Media end as _media.medialength.end
        End If

        ' Relies on CheckDefaults having created _Notes. Only the first note of each type (studio,
        ' web, DAB) is written, trimmed.
        Dim firstStudioNote As ItemNote = _Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.Studio).Select(Function(n) n).FirstOrDefault
        If firstStudioNote IsNot Nothing Then
            sLog = AddStringSection2(sLog, "StNotes", Trim(firstStudioNote.Notes), "=", True, " ")
        End If
        Dim firstWebNote As ItemNote = _Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.Web).Select(Function(n) n).FirstOrDefault
        If firstWebNote IsNot Nothing Then
            sLog = AddStringSection2(sLog, "WNotes", Trim(firstWebNote.Notes), "=", True, " ")
        End If
        Dim firstDabNote As ItemNote = _Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.Dab).Select(Function(n) n).FirstOrDefault
        If firstDabNote IsNot Nothing Then
            sLog = AddStringSection2(sLog, "DNotes", Trim(firstDabNote.Notes), "=", True, " ")
        End If

        ' Only written when set, so TmpTag is either present with the value 1 or absent.
        If Me.SaveNeeded Then
            'This item has not been posted to server yet
            sLog = AddStringSection2(sLog, "TmpTag", IIf(Me.SaveNeeded, "1", "0"), "=", True, " ")
        End If

        Return sLog

    End Function

    ''' <summary>
    ''' Marked obsolete as an error, so any call to it fails to compile. Callers use the method
    ''' named in the attribute.
    ''' </summary>
    <Obsolete("Superseded by MyriadLog.FillLogItemFromMediaItem", True)>
    Public Shared Function FillLogItemFromMediaItem(logItem As LogItem, mediaItem As MediaItem) As Boolean
        If logItem Is Nothing Or mediaItem Is Nothing Then Return False

        With logItem
            ''mediaItem set on client side by caller
            .MediaItem = mediaItem
            .MediaId = mediaItem.MediaId
            .ItemType = CType(mediaItem.ItemType, MyriadItemTypes)
            If mediaItem.DisplayAs > "" Then
                .ItemTitle = mediaItem.DisplayAs
            Else
                .ItemTitle = mediaItem.ItemTitle
            End If
            .ItemTitleId = mediaItem.ItemTitleId
            If mediaItem.DisplayBy > "" Then
                ' A display artist given by the media item becomes the forced subtitle and is also
                ' added as an artist with id 0.
                .ForceItemSubTitle = mediaItem.DisplayBy
                .AddArtist(0, .ForceItemSubTitle)
            End If
            For Each artist In mediaItem.Artists
                .AddArtist(artist)
            Next
            'shift default extro to present if no extro information
            .ActualLength = mediaItem.Extro.Start
            .ItemStatus = LogItemStatusEnum.Good
            .ChainType = LogItemChainTypeEnum.Auto
            .ItemStatus = LogItemStatusEnum.Good
        End With
        Return True
    End Function

    ''' <summary>
    ''' Full XML form of the item, read back by SetXml. It is left out of Json, which uses the
    ''' DataMember members instead.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property Xml As XElement
        Get
            ' The type description is written both as this attribute and as the itemType element,
            ' and SetXml reads both.
            Dim typeX As XAttribute = New XAttribute("type", Me.ItemTypeDescription(ItemDescriptionTypeEnum.Xml))
            Dim referenceDateX As XAttribute = Nothing
            Select Case _ItemType
                ' Only these scheduled or timed types write the reference time, as UTC.
                Case MyriadItemTypes.AudioFile, MyriadItemTypes.Media, MyriadItemTypes.PlayList, MyriadItemTypes.Segue, MyriadItemTypes.VirtualScheduled, MyriadItemTypes.RunToTimeHold
                    referenceDateX = New XAttribute("referenceDateTime", XmlConvert.ToString(_ReferenceDateTimeUtc, XmlDateTimeSerializationMode.Utc))
            End Select
            Dim beingCreatedX As XAttribute = Nothing
            If Me._IsBeingCreated Then
                beingCreatedX = New XAttribute("isBeingCreated", True)
            End If
            Dim saveNeededX As XAttribute = Nothing
            If Me._SaveNeeded Then
                saveNeededX = New XAttribute("saveNeeded", True)
            End If
            ' LINQ to XML skips embedded values that are Nothing, so absent flags produce no
            ' attribute rather than an empty one.
            Dim logItemX As XElement = <logItem><%= typeX %><%= referenceDateX %><%= beingCreatedX %><%= saveNeededX %></logItem>

            ' Adding Nothing to an XElement does nothing, so each If(...) below makes its element
            ' optional.
            logItemX.Add(If(Me.Reference <> 0, <reference><%= ToInvariantString(Me.Reference) %></reference>, Nothing))
            ' The base date is written only when a sequence base exists. The base number follows
            ' it.
            logItemX.Add(If(Me.SequenceBase = 0, Nothing, XmlFn.ToXElement(Me.SequenceBaseDateTimeUtc, "baseDateTime")))
            logItemX.Add(If(Me.SequenceBase <> 0, <sequenceBase><%= ToInvariantString(Me.SequenceBase) %></sequenceBase>, Nothing))
            logItemX.Add(<sequenceIndex><%= ToInvariantString(Me.SequenceIndex) %></sequenceIndex>)
            logItemX.Add(<itemType><%= Me.ItemTypeDescription(ItemDescriptionTypeEnum.Xml) %></itemType>)
            logItemX.Add(If(Me._ItemNumber <> 0, <itemNumber><%= ToInvariantString(Me.ItemNumber) %></itemNumber>, Nothing))
            ' The estimated start and end are always written, even when unset, unlike most of the
            ' fields around them.
            logItemX.Add(XmlFn.ToXElement(Me._EstimatedStartDateTimeUtc, "estimatedStart"))
            logItemX.Add(XmlFn.ToXElement(Me.EstimatedEndUtc, "estimatedEnd"))
            logItemX.Add(If(Me._ForceMainLength.HasValue, XmlFn.ToXElement(Me._ForceMainLength.Value, "forceMainLength"), Nothing))
            logItemX.Add(XmlFn.ToXElement(Me._ActualLength, "actualLength"))
            logItemX.Add(XmlFn.ToXElement(Me._ReferenceLength, "referenceLength"))
            logItemX.Add(If(Me._SpecificLength.HasValue, XmlFn.ToXElement(Me._SpecificLength.Value, "specificLength"), Nothing))
            logItemX.Add(<title>
                                 <title><%= Me._ItemTitle %></title>
                                 <id><%= ToInvariantString(Me._ItemTitleId) %></id>
                             </title>)
            ' Artists are numbered from 1 by their position in the list. An entry with neither a
            ' name nor an id is skipped, which can leave gaps in the index numbers.
            logItemX.Add(<artists><%= From i As Integer In Enumerable.Range(1, Me.Artists.Count)
                                          Where Not (String.IsNullOrWhiteSpace(Me._Artists(i - 1).ArtistName) And Me._Artists(i - 1).ArtistId = 0)
                                          Select <artist index=<%= i %>>
                                                     <%= If(Not String.IsNullOrWhiteSpace(Me._Artists(i - 1).ArtistName), <name><%= Me._Artists(i - 1).ArtistName %></name>, Nothing) %>
                                                     <%= If(Me._Artists(i - 1).ArtistId <> 0, <id><%= Me._Artists(i - 1).ArtistId %></id>, Nothing) %>
                                                 </artist> %></artists>)
            ' Only slots 1 to 6 that hold a value are written, each with its index attribute.
            ' SetXml uses the index to put it back in the same slot.
            logItemX.Add((From i As Integer In Enumerable.Range(1, INFORMATION_ARRAYSIZE) Where Not String.IsNullOrWhiteSpace(Me.InformationString(i))
                          Select <informationString index=<%= i %>><%= Me.InformationString(i) %></informationString>).ToArray)
            logItemX.Add((From i As Integer In Enumerable.Range(1, INFORMATION_ARRAYSIZE) Where Not Me.Information(i).Equals(0)
                          Select <information index=<%= i %>><%= Me.Information(i).ToString %></information>).ToArray)
            logItemX.Add(<itemFlags><%= Me.ItemFlags.EnumName %></itemFlags>)
            logItemX.Add(<itemStatus><%= Me.ItemStatus.EnumName %></itemStatus>)
            logItemX.Add(<failureCode><%= Me.FailureCode.ToString %></failureCode>)
            logItemX.Add(If(Me._MediaId <> 0, <mediaId><%= ToInvariantString(Me._MediaId) %></mediaId>, Nothing))
            logItemX.Add(If(Me._MediaExternalReference > "", XmlFn.ToXElement(Me._MediaExternalReference, "mediaExternalReference"), Nothing))
            ' The media item and media list write their own XML, in editing form, and are nested
            ' here when present.
            logItemX.Add(Me._MediaItem?.Xml(FieldContentsTypeEnum.Editing))
            logItemX.Add(Me._MediaList?.Xml(FieldContentsTypeEnum.Editing))
            logItemX.Add(If(Not String.IsNullOrWhiteSpace(Me._ItemReference), <itemReference><%= Me._ItemReference %></itemReference>, Nothing))
            logItemX.Add(If(Not String.IsNullOrWhiteSpace(Me._ExtSchedulerReference), <extSchedulerReference><%= Me._ExtSchedulerReference %></extSchedulerReference>, Nothing))
            logItemX.Add(If(Not Me._StartOffset.HasValue, Nothing, XmlFn.ToXElement(Me._StartOffset.Value, "startOffset")))
            logItemX.Add(If(Me._ExtroOffset = TimeSpan.Zero, Nothing, XmlFn.ToXElement(Me._ExtroOffset, "extroOffset")))
            ' Volume points are numbered from 1, and SetXml sorts by this index when it reads them
            ' back.
            logItemX.Add(<volumePoints><%= If(Me.VolumePoints Is Nothing, Nothing, From i As Integer In Enumerable.Range(1, Me.VolumePoints.Count)
                                                                                       Select <volumePoint index=<%= i %>>
                                                                                                  <%= XmlFn.ToXElement(Me.VolumePoints(i - 1).Reference, "reference") %>
                                                                                                  <%= XmlFn.ToXElement(Me.VolumePoints(i - 1).Position, "position") %>
                                                                                                  <%= XmlFn.ToXElement(Me.VolumePoints(i - 1).Volume, "volume") %>
                                                                                                  <%= XmlFn.ToXElement(CInt(Me.VolumePoints(i - 1).PointType), "pointType") %>
                                                                                              </volumePoint>) %></volumePoints>)
            ' The auto-trim block is written only when a mode is set. It carries the mode, the
            ' trim point and the play rate together.
            logItemX.Add(If(_AutoTrimMode <> AutoTrimModeEnum.None, <autoTrim>
                                                                            <%= XmlFn.ToXElement(Me.AutoTrimMode, "mode") %>
                                                                            <%= XmlFn.ToXElement(Me.AutoTrim, "value") %>
                                                                            <%= XmlFn.ToXElement(Me.AutoTrimPlayRate, "playRate") %>
                                                                        </autoTrim>, Nothing))
            ' End triggers use each trigger's own Xml, wrapped in an endTriggers element.
            logItemX.Add(If(Me.EndTriggers IsNot Nothing AndAlso Me.EndTriggers.Count > 0, <endTriggers>
                                                                                                   <%= Me.EndTriggers.Select(Function(e) e.Xml) %>
                                                                                               </endTriggers>, Nothing))
            logItemX.Add(<chainType><%= Me.ChainType.EnumName %></chainType>)
            ' Dates still at MinValue count as unset and are left out.
            logItemX.Add(If(Me._CreatedDateTime > DateTime.MinValue, XmlFn.ToXElement(Me._CreatedDateTime, "created"), Nothing))
            logItemX.Add(If(Me._LastModifiedDateTime > DateTime.MinValue, XmlFn.ToXElement(Me._LastModifiedDateTime, "lastModified"), Nothing))
            logItemX.Add(If(Me._PlayingLocation <> 0, <playingLocation><%= ToInvariantString(Me._PlayingLocation) %></playingLocation>, Nothing))
            logItemX.Add(If(Me._PlayingState <> LogItemPlayingStateEnum.None, <playingState><%= Me.PlayingState.EnumName %></playingState>, Nothing))
            logItemX.Add(If(Me._PlayedDateTime = DateTime.MinValue, Nothing, XmlFn.ToXElement(Me._PlayedDateTime, "played")))
            logItemX.Add(If(Me._PlayedLength = TimeSpan.Zero, Nothing, XmlFn.ToXElement(Me._PlayedLength, "playedLength")))
            logItemX.Add(If(Me._PlayedLocation <> 0, <playedLocation><%= ToInvariantString(Me._PlayedLocation) %></playedLocation>, Nothing))
            logItemX.Add(If(Me.Notes IsNot Nothing AndAlso Me.Notes.Count > 0, <notes><%= Me.Notes.Select(Function(n) n.Xml) %></notes>, Nothing))
            Return logItemX
        End Get
    End Property

    ''' <summary>
    ''' Reads the shape written by the Xml property. It returns False only for Nothing or for an
    ''' element not named logItem (in any case). A field that fails to parse keeps its previous
    ''' value, because each read sits in its own Try or has a default. The collections are added to,
    ''' not replaced.
    ''' </summary>
    Public Function SetXml(logItemX As XElement) As Boolean
        If logItemX Is Nothing Then Return False
        ' The name check ignores case, so "LogItem" and "logitem" are both accepted.
        If logItemX.Name.LocalName.ToLower <> "logitem" Then Return False

        Dim value As String
        Dim el As XElement

        ' Unknown attributes are ignored. A bad date or Boolean in an attribute is skipped without
        ' an error.
        For Each attrib As XAttribute In logItemX.Attributes
            Select Case attrib.Name.LocalName.ToLower
                Case "type"
                    Me.ItemType = MediaEngCoreShared.ParseItemType(attrib.Value)
                Case "referencedatetime"
                    Try
                        Dim reference As DateTime = DateTime.Parse(attrib.Value)
                        ' A time without a zone is taken as local time before it is converted to
                        ' UTC. The other date fields below follow the same rule.
                        If reference.Kind = DateTimeKind.Unspecified Then reference = DateTime.SpecifyKind(reference, DateTimeKind.Local)
                        Me.ReferenceDateTimeUtc = reference.ToUniversalTime
                    Catch ex As Exception
                    End Try
                Case "saveneeded"
                    Try
                        Me.SaveNeeded = CBool(attrib.Value)
                    Catch ex As Exception
                    End Try
                Case "isbeingcreated"
                    Try
                        Me.IsBeingCreated = CBool(attrib.Value)
                    Catch ex As Exception
                    End Try
                Case Else
            End Select
        Next

        ' A missing element gives 0, and that value is assigned, so reading into an existing item
        ' resets its sequence.
        Me.Reference = XmlFn.ReadSettingFromXml(Of Integer)(logItemX, "reference", 0)
        Me.SequenceBase = XmlFn.ReadSettingFromXml(Of Integer)(logItemX, "sequenceBase", 0)
        Me.SequenceIndex = XmlFn.ReadSettingFromXml(Of Integer)(logItemX, "sequenceIndex", 0)
        Try
            ' A missing estimatedStart yields MinValue, which is converted and assigned like any
            ' other value.
            Dim estimatedStart As DateTime = XmlFn.ReadSettingFromXml(Of DateTime)(logItemX, "estimatedStart", DateTime.MinValue)
            If estimatedStart.Kind = DateTimeKind.Unspecified Then
                estimatedStart = DateTime.SpecifyKind(estimatedStart, DateTimeKind.Local)
            End If
            Me.EstimatedStartDateTimeUtc = estimatedStart.ToUniversalTime
        Catch
        End Try
        Try
            ' A default of -1 tick marks "element absent", so only a length that is actually
            ' present (zero included) is applied.
            Dim forceMainLength As TimeSpan = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "forceMainLength", TimeSpan.FromTicks(-1))
            If forceMainLength.Ticks >= 0 Then Me.ForceMainLength = forceMainLength
        Catch
        End Try
        Try
            Me.ActualLength = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "actualLength", TimeSpan.Zero)
        Catch
        End Try
        Try
            Me.ReferenceLength = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "referenceLength", TimeSpan.Zero)
        Catch
        End Try
        Try
            Dim specificLength As TimeSpan = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "specificLength", TimeSpan.FromTicks(-1))
            If specificLength.Ticks >= 0 Then Me.SpecificLength = specificLength
        Catch
        End Try

        ' The itemType element, when present, overrides the type already taken from the attribute.
        value = XmlFn.ReadSettingFromXml(logItemX, "itemType", "")
        If value > "" Then
            Me.ItemType = MediaEngCoreShared.ParseItemType(value)
        End If
        ' Val reads the leading number and gives 0 for text that is not numeric.
        Me.ItemNumber = Val(XmlFn.ReadSettingFromXml(logItemX, "itemNumber", "0"))

        el = logItemX.Elements("title").FirstOrDefault
        If el IsNot Nothing Then
            Me.ItemTitle = XmlFn.ReadSettingFromXml(el, "title", "")
            Me.ItemTitleId = Val(XmlFn.ReadSettingFromXml(el, "id", "0"))
        End If

        logItemX.Elements("album").FirstOrDefault()

        Dim artist As ArtistInfo
        ' Artists go through AddArtist, so a name already on the item is not added again. Entries
        ' without an index attribute are ignored.
        For Each el In logItemX.Elements("artists").Elements().ToList
            If el.Attributes("index").FirstOrDefault IsNot Nothing Then
                artist = New ArtistInfo(Val(XmlFn.ReadSettingFromXml(el, "id", "0")), XmlFn.ReadSettingFromXml(el, "name", ""))
                If artist.HasValue Then Me.AddArtist(artist)
            End If
        Next

        For Each el In logItemX.Elements("information").ToList
            Dim attrib = el.Attributes("index").FirstOrDefault
            If attrib IsNot Nothing Then
                Dim index As Integer = Val(attrib.Value)
                ' Indexes outside 1 to 6 are ignored, so slot 0 is never filled from XML.
                If index > 0 And index <= INFORMATION_ARRAYSIZE Then
                    Me.Information(index) = Val(el.Value)
                End If
            End If
        Next
        For Each el In logItemX.Elements("informationString").ToList
            Dim attrib = el.Attributes("index").FirstOrDefault
            If attrib IsNot Nothing Then
                Dim index As Integer = Val(attrib.Value)
                If index > 0 And index <= INFORMATION_ARRAYSIZE Then
                    Me.InformationString(index) = If(el.Value Is Nothing, "", el.Value)
                End If
            End If
        Next

        Dim flags As String = XmlFn.ReadSettingFromXml(logItemX, "itemFlags", "")
        If flags > "" Then
            ' The property is passed by reference, so VB copies the parsed result back through the
            ' setter. If parsing fails, TryParse yields zero and the flags end up cleared.
            System.Enum.TryParse(flags, Me.ItemFlags)
        End If
        Dim failureCode As String = XmlFn.ReadSettingFromXml(logItemX, "failureCode", "")
        If failureCode > "" Then
            System.Enum.TryParse(failureCode, Me.FailureCode)
        End If

        Me.PlayingLocation = Val(XmlFn.ReadSettingFromXml(logItemX, "playingLocation", "0"))
        Dim playingState As String = XmlFn.ReadSettingFromXml(logItemX, "playingState", "0")
        ' The default "0" parses to the enum's zero value, so a missing element resets the playing
        ' state.
        System.Enum.TryParse(playingState, Me.PlayingState)

        Try
            Dim createddatetime As DateTime = XmlFn.ReadSettingFromXml(Of DateTime)(logItemX, "created", DateTime.MinValue)
            If createddatetime.Kind = DateTimeKind.Unspecified Then createddatetime = DateTime.SpecifyKind(createddatetime, DateTimeKind.Local)
            Me.CreatedDateTime = createddatetime
        Catch
        End Try
        Try
            Dim lastmodified As DateTime = XmlFn.ReadSettingFromXml(Of DateTime)(logItemX, "lastModified", DateTime.MinValue)
            If lastmodified.Kind = DateTimeKind.Unspecified Then lastmodified = DateTime.SpecifyKind(lastmodified, DateTimeKind.Local)
            Me.LastModifiedDateTime = lastmodified
        Catch
        End Try
        Try
            Dim played As DateTime = XmlFn.ReadSettingFromXml(Of DateTime)(logItemX, "played", DateTime.MinValue)
            If played.Kind = DateTimeKind.Unspecified Then played = DateTime.SpecifyKind(played, DateTimeKind.Local)
            Me.PlayedDateTime = played
        Catch
        End Try
        Try
            Me.PlayedLength = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "playedLength", TimeSpan.Zero)
        Catch
        End Try

        Me.PlayedLocation = Val(XmlFn.ReadSettingFromXml(logItemX, "playedLocation", "0"))

        ' The status text is matched by word through CnvLegacyStringToLogItemStatus. A missing
        ' status counts as Good.
        value = XmlFn.ReadSettingFromXml(logItemX, "itemStatus", "")
        If value > "" Then
            Me.ItemStatus = CnvLegacyStringToLogItemStatus(value)
        Else
            Me.ItemStatus = LogItemStatusEnum.Good
        End If
        Me.ItemReference = XmlFn.ReadSettingFromXml(logItemX, "itemReference", "")
        Me.ExtSchedulerReference = XmlFn.ReadSettingFromXml(logItemX, "extSchedulerReference", "")

        ' A missing element gives 0, which clears any media id already on the item.
        Me.MediaId = XmlFn.ReadSettingFromXml(Of Integer)(logItemX, "mediaId", 0)
        Me.MediaExternalReference = XmlFn.ReadSettingFromXml(logItemX, "mediaExternalReference", CStr(Nothing))
        el = logItemX.Elements("startOffset").FirstOrDefault
        If el IsNot Nothing Then
            Dim result As TimeSpan = TimeSpan.Zero
            If TimeSpan.TryParse(el.Value, result) Then
                Me.StartOffset = result
            End If
        End If
        Try
            Me.ExtroOffset = XmlFn.ReadSettingFromXml(Of TimeSpan)(logItemX, "extroOffset", TimeSpan.Zero)
        Catch
        End Try
        Dim volumePointXs As List(Of XElement) = logItemX.Elements("volumePoints").Elements().ToList
        ' Points are read in the order of their index attribute and added to the existing list.
        ' Calling SetXml on an item that already has points therefore appends to them.
        For Each volumePointX As XElement In volumePointXs.OrderBy(Function(v) Val(v.Attributes("index").FirstOrDefault.Value))
            Dim vol As New MediaVolumePoint(XmlFn.ReadSettingFromXml(Of Integer)(volumePointX, "reference", 0), XmlFn.ReadSettingFromXml(Of TimeSpan)(volumePointX, "position", TimeSpan.Zero), XmlFn.ReadSettingFromXml(Of Single)(volumePointX, "volume", 0), XmlFn.ReadSettingFromXml(Of Single)(volumePointX, "pointType", 0), False)
            VolumePoints.Add(vol)
        Next

        Try
            ' The whole auto-trim block is read in one Try. If a later part fails, the earlier
            ' parts stay applied, for example the mode without the trim point.
            Dim autoTriMx As XElement = logItemX.Elements("autoTrim").FirstOrDefault
            If autoTriMx IsNot Nothing Then
                Dim mode As AutoTrimModeEnum
                If System.Enum.TryParse(autoTriMx.Elements("mode").Value, mode) Then Me.AutoTrimMode = mode
                Me.AutoTrim = TimeSpan.Parse(autoTriMx.Elements("value").Value)
                Me.AutoTrimPlayRate = Val(autoTriMx.Elements("playRate").Value)
            End If
        Catch
        End Try
        ' Only triggers that their own SetXml accepts are added.
        Dim endTriggersX = logItemX.Elements("endTriggers").Elements("endTrigger")
        For Each endTriggerX As XElement In endTriggersX
            Dim endTrigger As New EndTrigger
            If endTrigger.SetXml(endTriggerX) Then
                If Me.EndTriggers Is Nothing Then Me.EndTriggers = New List(Of [EndTrigger])
                Me.EndTriggers.Add(endTrigger)
            End If
        Next
        ' A missing chainType gives Auto, while a newly constructed item defaults to Stop.
        Me.ChainType = XmlFn.ReadSettingFromXml(Of LogItemChainTypeEnum)(logItemX, "chainType", LogItemChainTypeEnum.Auto)
        ' Only notes that their own SetXml accepts are kept, and they are added after any notes
        ' already present.
        For Each noteX As XElement In logItemX.Elements("notes").Elements().ToList
            Dim note As New ItemNote
            If note.SetXml(noteX) Then
                If Me.Notes Is Nothing Then Me.Notes = New ObservableCollection(Of ItemNote)
                Me.Notes.Add(note)
            End If
        Next
        ' Returned even when individual fields failed to parse.
        Return True
    End Function
    ''' <summary>
    ''' Reads the older logItem shape. Lengths are in seconds, the reference is a string, artists
    ''' and information are direct children, and the media item is an hdItem element. Like SetXml,
    ''' it returns False only for Nothing or for a wrongly named element.
    ''' </summary>
    Public Function SetLegacyXml(logItemX As XElement) As Boolean
        If logItemX Is Nothing Then Return False
        If logItemX.Name.LocalName.ToLower <> "logitem" Then Return False

        Dim value As String
        Dim el As XElement

        For Each attrib As XAttribute In logItemX.Attributes
            Select Case attrib.Name.LocalName.ToLower
                Case "type"
                    Me.ItemType = MediaEngCoreShared.ParseItemType(attrib.Value)
                Case "referencetime"
                    Try
                        Dim reference As DateTime = DateTime.Parse(attrib.Value)
                        If reference.Kind = DateTimeKind.Unspecified Then reference = DateTime.SpecifyKind(reference, DateTimeKind.Local)
                        Me.ReferenceDateTimeUtc = reference.ToUniversalTime
                    Catch ex As Exception
                    End Try
                Case Else
            End Select
        Next
        ' The old reference is kept as text in LegacyReference. The numeric Reference is left
        ' alone.
        Me.LegacyReference = XmlFn.ReadSettingFromXml(logItemX, "reference", "")
        Try
            ' The base date is converted to UTC and then to a sequence base. A missing or
            ' unreadable date leaves the base as it was.
            Dim base As DateTime = DateTime.Parse(XmlFn.ReadSettingFromXml(logItemX, "baseDateTime", ""))
            If base.Kind = DateTimeKind.Unspecified Then base = DateTime.SpecifyKind(base, DateTimeKind.Local)
            Me.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(base.ToUniversalTime)
        Catch
        End Try

        Try
            Dim estimatedStart As DateTime = DateTime.Parse(XmlFn.ReadSettingFromXml(logItemX, "estimatedStart", ""))
            If estimatedStart.Kind = DateTimeKind.Unspecified Then
                estimatedStart = DateTime.SpecifyKind(estimatedStart, DateTimeKind.Local)
            End If
            Me.EstimatedStartDateTimeUtc = estimatedStart.ToUniversalTime
        Catch
        End Try

        Try
            ' Val("") is 0, so a missing length sets a zero length rather than keeping the old
            ' one.
            Me.ActualLength = TimeSpan.FromSeconds(Val(XmlFn.ReadSettingFromXml(logItemX, "estimatedLength", "")))
        Catch
        End Try
        Try
            Me.ReferenceLength = TimeSpan.FromSeconds(Val(XmlFn.ReadSettingFromXml(logItemX, "scheduledLength", "")))
        Catch
        End Try

        value = XmlFn.ReadSettingFromXml(logItemX, "itemType", "")
        If value > "" Then
            Me.ItemType = MediaEngCoreShared.ParseItemType(value)
        End If
        Me.ItemNumber = Val(XmlFn.ReadSettingFromXml(logItemX, "itemNumber", "0"))

        Me.ItemTitleId = Val(XmlFn.ReadSettingFromXml(logItemX, "itemTitleNumber", "0"))
        Me.ItemTitle = XmlFn.ReadSettingFromXml(logItemX, "itemTitle", "")

        ' When a title element exists, its number and title override the flat itemTitleNumber and
        ' itemTitle values read just before.
        el = logItemX.Elements("title").FirstOrDefault
        If el IsNot Nothing Then
            Me.ItemTitleId = Val(XmlFn.ReadSettingFromXml(el, "number", "0"))
            Me.ItemTitle = XmlFn.ReadSettingFromXml(el, "title", "")
        End If

        logItemX.Elements("album").FirstOrDefault()

        Dim artistXs As List(Of XElement) = logItemX.Elements("artist").ToList
        Dim artist As ArtistInfo
        For Each artistX As XElement In artistXs
            If artistX.Attributes("index").FirstOrDefault IsNot Nothing Then
                artist = New ArtistInfo(Val(XmlFn.ReadSettingFromXml(artistX, "number", "0")), XmlFn.ReadSettingFromXml(artistX, "name", ""))
                If artist.HasValue Then Me.AddArtist(artist)
            End If
        Next
        ' Live auto-hook items store their settings differently. Information slots 1 to 3 and
        ' string slots 1 to 4 are gathered into an AutoHookParams object instead of being copied
        ' into the arrays.
        If Me.ItemType = MyriadItemTypes.LiveAutoHook Then
            'read xml override param settings and provide correct strings in AutoHookInformation
            Dim autoHookParams As New AutoHookParams
            ' NumberItems starts at 0 and is set only from information slot 1.
            With autoHookParams
                .NumberItems = 0
                Dim infoXs As List(Of XElement) = logItemX.Elements("information").ToList
                For Each infoX As XElement In infoXs
                    Dim attrib = infoX.Attributes("index").FirstOrDefault
                    If attrib IsNot Nothing Then
                        Dim index As Integer = Val(attrib.Value)
                        Select Case index
                            Case 1
                                .NumberItems = Val(infoX.Value)
                            Case 2
                                .SelectionMode = Val(infoX.Value)
                            Case 3
                                .NumberHours = Val(infoX.Value)
                        End Select
                    End If
                Next
                Dim infoStringXs As List(Of XElement) = logItemX.Elements("informationString").ToList
                For Each infoStringX As XElement In infoStringXs
                    Dim attrib = infoStringX.Attributes("index").FirstOrDefault
                    If attrib IsNot Nothing Then
                        Dim index As Integer = Val(attrib.Value)
                        Select Case index
                            Case 1
                                .StartMediaId = Val(If(infoStringX.Value, ""))
                            Case 2
                                .SeparatorMediaId = Val(If(infoStringX.Value, ""))
                            Case 3
                                .EndMediaId = Val(If(infoStringX.Value, ""))
                            Case 4
                                .AlternateMediaId = Val(If(infoStringX.Value, ""))
                        End Select
                    End If
                Next
            End With

            ' The parameters are written, as Json in InformationString(1), only when at least one
            ' item was requested.
            If autoHookParams.NumberItems > 0 Then
                Me.InformationString(1) = JsonConvert.SerializeObject(autoHookParams)
            End If
        Else
            ' Every other type copies information slots 1 to 6 straight across, as SetXml does.
            Dim infoXs As List(Of XElement) = logItemX.Elements("information").ToList
            For Each infoX As XElement In infoXs
                Dim attrib = infoX.Attributes("index").FirstOrDefault
                If attrib IsNot Nothing Then
                    Dim index As Integer = Val(attrib.Value)
                    If index > 0 And index <= INFORMATION_ARRAYSIZE Then
                        Me.Information(index) = Val(infoX.Value)
                    End If
                End If
            Next
            Dim infoStringXs As List(Of XElement) = logItemX.Elements("informationString").ToList
            For Each infoStringX As XElement In infoStringXs
                Dim attrib = infoStringX.Attributes("index").FirstOrDefault
                If attrib IsNot Nothing Then
                    Dim index As Integer = Val(attrib.Value)
                    If index > 0 And index <= INFORMATION_ARRAYSIZE Then
                        Me.InformationString(index) = If(infoStringX.Value, "")
                    End If
                End If
            Next
        End If
        ' Text items without a title take the first information string. This has to run after the
        ' strings above have been read.
        If Me.ItemType = MyriadItemTypes.Text And String.IsNullOrWhiteSpace(Me.ItemTitle) Then
            Me.ItemTitle = Me.InformationString(1)
        End If
        value = XmlFn.ReadSettingFromXml(logItemX, "itemFlags", "")
        If value > "" Then
            ' The flags are matched by word through CnvLegacyStringToLogItemFlags. A missing
            ' element leaves the current flags as they are.
            Me.ItemFlags = CnvLegacyStringToLogItemFlags(value)
            'more remnancts
            If Me.ItemType = MyriadItemTypes.RunToTimeHold And value.IndexOf("runToTime", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                ' A RunToTimeHold item whose legacy flags mention runToTime gets slot 1 set to 3.
                Me.Information(1) = 3
            End If
        End If

        Me.PlayingLocation = Val(XmlFn.ReadSettingFromXml(logItemX, "playingLocation", "0"))
        value = XmlFn.ReadSettingFromXml(logItemX, "itemStatus", "")
        If value > "" Then
            Me.ItemStatus = CnvLegacyStringToLogItemStatus(value)
        Else
            Me.ItemStatus = LogItemStatusEnum.Good
        End If
        Me.ItemReference = XmlFn.ReadSettingFromXml(logItemX, "itemReference", "")
        Me.ExtSchedulerReference = XmlFn.ReadSettingFromXml(logItemX, "extSchedulerReference", "")

        ' The media record id comes from hdReference here, not from mediaId as in SetXml.
        Me.MediaId = Val(XmlFn.ReadSettingFromXml(logItemX, "hdReference", "0"))
        ' The media item is attached only if its own legacy reader accepts the element.
        el = logItemX.Elements("hdItem").FirstOrDefault
        If el IsNot Nothing Then
            Dim mediaItem As New MediaItem

            If mediaItem.SetLegacyXml(el) Then
                Me.MediaItem = mediaItem
            End If
        End If

        value = XmlFn.ReadSettingFromXml(logItemX, "studioNotes", "")
        If value = "" Then
            'legacy items have notes encoded as studio notes - no longer displayed as studio notes
            value = XmlFn.ReadSettingFromXml(logItemX, "notes", "")
        End If
        ' Line endings are normalised to CRLF. For example, "a", CR, "b", LF, "c" becomes "a",
        ' CRLF, "b", CRLF, "c".
        value = value.Replace(vbNewLine, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbNewLine)
        If value > "" Then
            If Me.Notes Is Nothing Then Me.Notes = New ObservableCollection(Of ItemNote)
            ' Only the studio note is imported. The older generic notes field is also loaded as a
            ' studio note when studioNotes is empty.
            Me.Notes.Add(New MediaNote(value, NoteType.NotesTypeEnum.Studio))
        End If

        XmlFn.ReadSettingFromXml(logItemX, "webNotes", "").Replace(vbNewLine, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbNewLine)

        XmlFn.ReadSettingFromXml(logItemX, "dabNotes", "").Replace(vbNewLine, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbNewLine)

        Try
            'alternative extro for fade - should not over-write the media extro time
            'note:priority is reference length if override >0, then actual length 
            Dim extroOverride As TimeSpan = TimeSpan.FromSeconds(Val(XmlFn.ReadSettingFromXml(logItemX, "extroOverride", "0")))
            ' The old absolute extro override is turned into an offset from the scheduled length.
            ' For example, an override of 170 s with a scheduled length of 180 s gives an
            ' ExtroOffset of -10 s. This only works because scheduledLength was read earlier.
            If extroOverride > TimeSpan.Zero And _ReferenceLength > TimeSpan.Zero Then
                Me.ExtroOffset = extroOverride - _ReferenceLength
            End If
        Catch
        End Try

        'end time tweaks
        Dim chainType As String = XmlFn.ReadSettingFromXml(logItemX, "scheduledEndType", "auto")
        ' The chain type goes through ChainTypeDescription, so both words and code characters are
        ' accepted. A missing element gives "auto", which maps to Auto.
        Me.ChainTypeDescription = chainType

        Return True

    End Function
    ''' <summary>
    ''' Substring matches, ignoring case, so any flag words can appear in any order or with any
    ''' separator. For example, "locked,notfadable" gives Locked plus NotTrimmable. Words that are
    ''' not matched are ignored.
    ''' </summary>
    Private Function CnvLegacyStringToLogItemFlags(sItemFlags As String) As LogItemFlagsEnum
        Dim tmp As LogItemFlagsEnum
        'convert old string list to LogItemFlags
        If sItemFlags.IndexOf("notdroppable", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.NotDroppable
        End If
        If sItemFlags.IndexOf("notfadable", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.NotTrimmable
        End If
        If sItemFlags.IndexOf("locked", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.Locked
        End If
        If sItemFlags.IndexOf("autoFilled", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.AutoFilled
        End If
        If sItemFlags.IndexOf("advertsScheduled", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.HourAdvertsMerged
        End If
        If sItemFlags.IndexOf("hourEdited", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.HourEdited
        End If
        If sItemFlags.IndexOf("instantTrack", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.HourInstantTrack
        End If
        If sItemFlags.IndexOf("segEdited", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.HourSegEdited
        End If
        If sItemFlags.IndexOf("songsScheduled", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemFlagsEnum.HourScheduled
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' The same substring matching for status. For example, "good deleted" gives Good plus
    ''' SoftDeleted, and text with no known word gives 0.
    ''' </summary>
    Private Function CnvLegacyStringToLogItemStatus(sItemStatus As String) As LogItemStatusEnum
        Dim tmp As LogItemStatusEnum
        'convert old string list to LogItemStatus
        If sItemStatus.IndexOf("bad", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemStatusEnum.Bad
        End If
        If sItemStatus.IndexOf("deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemStatusEnum.SoftDeleted
        End If
        If sItemStatus.IndexOf("dropped", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemStatusEnum.Dropped
        End If
        If sItemStatus.IndexOf("empty", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemStatusEnum.Empty
        End If
        If sItemStatus.IndexOf("good", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            tmp = tmp Or LogItemStatusEnum.Good
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Copies the item by a Json.NET round trip, so only what is serialized comes across. Because
    ''' the class is a DataContract, these are the DataMember members. Event subscribers are not
    ''' copied.
    ''' </summary>
    Public Function DeepCopy() As LogItem
        Dim logItemJson As String = JsonConvert.SerializeObject(Me)
        Return JsonConvert.DeserializeObject(Of LogItem)(logItemJson)
    End Function

    ''' <summary>
    ''' Blank title and reference are turned into Nothing before writing so that
    ''' EmitDefaultValue:=False leaves them out. They stay Nothing afterwards, because
    ''' OnSerializedHandler does not restore "".
    ''' </summary>
    <OnSerializing()> Private Sub OnSerializingHandler(context As StreamingContext)
        If Me.ItemTitle = "" Then
            Me.ItemTitle = Nothing
        End If
        If Me.ItemReference = "" Then
            Me.ItemReference = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Puts the arrays and collections back if serialization left any of them Nothing.
    ''' </summary>
    <OnSerialized()> Private Sub OnSerializedHandler(context As StreamingContext)
        CheckDefaults()
    End Sub

    ''' <summary>
    ''' A deserialized item may arrive without the empty collections and arrays that the serializer
    ''' properties left out. This restores them, so members such as IsAiVoiceLink and
    ''' GetLegacySerialisation can index and enumerate without null checks.
    ''' </summary>
    <OnDeserialized()> Private Sub OnDeserializedHandler(context As StreamingContext)
        CheckDefaults()
    End Sub

    ''' <summary>
    ''' Fills in whatever is missing: a 7-slot Information array, 7 empty strings, empty notes and
    ''' volume points, scheduler settings and a play rate of 1. Values that are already present are
    ''' left as they are.
    ''' </summary>
    Private Sub CheckDefaults()
        If Information Is Nothing Then ReDim Information(INFORMATION_ARRAYSIZE)
        If InformationString Is Nothing Then
            ReDim InformationString(INFORMATION_ARRAYSIZE)
            For n As Integer = 0 To InformationString.Count - 1
                InformationString(n) = ""
            Next
        End If
        If Me.Notes Is Nothing Then Me.Notes = New ObservableCollection(Of ItemNote)
        If Me.VolumePoints Is Nothing Then Me.VolumePoints = New List(Of MediaVolumePoint)
        If Me.SchedulerSettings Is Nothing Then Me.SchedulerSettings = New LogItemSchedulerSettings
        ' A play rate of 0 (not processed) is stored as 1, so the timing code never divides by
        ' zero.
        If Me.AutoTrimPlayRate = 0 Then Me.AutoTrimPlayRate = 1
    End Sub
End Class

''' <summary>
''' Named slots of LogItem.Information. A split item's lengths are the Information5 and Information6 the log writes.
''' </summary>
Public Enum LogItemInformationEnum
    ''' <summary>
    ''' Resolves to 6, the last index of the Information array. This is the same index as
    ''' SplitMaxDuration.
    ''' </summary>
    MaximumPlayCount = LogItem.INFORMATION_ARRAYSIZE
    SplitMinDuration = 5
    SplitMaxDuration = 6
End Enum
