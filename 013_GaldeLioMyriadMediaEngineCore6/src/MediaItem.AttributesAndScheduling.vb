' Keeps per-station attributes and per-station scheduling for a media item, along with fixed rules
' for which item types support scheduling, categories, extended attributes and tags, and text
' forms of the item's ending. Attributes live in the ItemAttributes collection and are keyed by
' station, attribute type and attribute number, while AttributeIndex orders them within one
' station and type. The add methods append at the highest index plus one, and RemoveAttribute
' renumbers whatever remains. Scheduling is held in a dictionary keyed by station id. It is
' serialized as a list that leaves out default entries and is rebuilt into a dictionary when read
' back.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Collections.Specialized
Imports NodaTime

Partial Public Class MediaItem
    Implements INotifyPropertyChanged

#Region "Item Attributes"

    ''' <summary>
    ''' Every add or remove on the attribute collection, including those made by the methods below,
    ''' is reported as one property change named "ItemAttributes", so listeners need only the
    ''' MediaItem's PropertyChanged event.
    ''' </summary>
    Private Sub _ItemAttributes_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _ItemAttributes.CollectionChanged
        NotifyPropertyChanged("ItemAttributes")
    End Sub

    ''' <summary>
    ''' ToList returns a new list ordered by AttributeIndex, so a caller can add to or remove from
    ''' it without changing which attributes belong to the item; the ItemAttribute objects
    ''' themselves are shared.
    ''' </summary>
    Public Function GetAttributes(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum) As List(Of ItemAttribute)
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex Select a).ToList
    End Function

    ''' <summary>
    ''' Uses the same filter and order as GetAttributes but returns only the numbers, and an empty
    ''' list when nothing matches.
    ''' </summary>
    Public Function GetAttributeNumbers(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum) As List(Of Integer)
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex Select a.AttributeNumber).ToList
    End Function

    Public Function GetAttributesForStation(stationId As Integer) As List(Of ItemAttribute)
        ' Sorting by type and then by index keeps each type's attributes together and in index
        ' order.
        Return (From a In ItemAttributes Where a.StationId = stationId Order By a.AttributeType, a.AttributeIndex).ToList
    End Function

    ''' <summary>
    ''' Check if a given attribute type is set. Checking ANY category/talent/etc so won't work for
    ''' things like tags or comments where a formatted string encapsulates the details. Use <see cref="HasAttribute"/>
    ''' in those cases.
    ''' </summary>
    Public Function HasAttributeType(attributeType As AttributeTypeInfo.AttributesTypeEnum) As Boolean
        ' This overload ignores the station, so an attribute of this type on any station makes it
        ' True.
        Return (From a In ItemAttributes Where a.AttributeType = attributeType).Any
    End Function

    Public Function HasAttributeType(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum) As Boolean
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType).Any
    End Function

    Public Function HasAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As Boolean
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType AndAlso a.AttributeNumber = attributeNumber).Any
    End Function

    ''' <summary>
    ''' Returns Nothing when no attribute matches, which keeps "absent" apart from a real level of
    ''' 0; if several match, the first in collection order is used.
    ''' </summary>
    Public Function GetAttributeLevel(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As Integer?
        Dim attr As ItemAttribute = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType AndAlso a.AttributeNumber = attributeNumber).FirstOrDefault
        If attr Is Nothing Then Return Nothing
        Return attr.AttributeLevel
    End Function

    Public Function HasAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumbers As List(Of Integer)) As Boolean
        ' A null list counts as no match, and an empty list also gives False because Contains
        ' never succeeds.
        If attributeNumbers Is Nothing Then Return False
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType AndAlso attributeNumbers.Contains(a.AttributeNumber)).Any
    End Function


    ''' <summary>
    ''' Takes the first attribute of the type in collection order, not the lowest AttributeIndex,
    ''' and overwrites its number. A new one is created at index 1 only when the station has none of
    ''' that type, and any other attributes of the type are left as they are.
    ''' </summary>
    Public Function SetFirstAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As ItemAttribute
        Dim attr As ItemAttribute = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType).FirstOrDefault
        If attr Is Nothing Then
            attr = New ItemAttribute(stationId, attributeType, 1, attributeNumber)
            ItemAttributes.Add(attr)
            Return attr
        End If
        attr.AttributeNumber = attributeNumber
        Return attr
    End Function

    ''' <summary>
    ''' Gets the attribute at a specific index for the current <see cref="ItemAttribute.StationId"/> and <paramref name="attributeType"/>.
    ''' </summary>
    ''' <param name="attributeIndex">The index of the attribute within the attribute type.</param>
    ''' <returns>0 if the <paramref name="attributeType"/> is not defined at that index, otherwise the attribute value.</returns>
    Public Function GetAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeIndex As Integer) As Integer
        ' FirstOrDefault over Integer gives 0 when nothing matches, so an attribute whose number
        ' really is 0 looks the same as a missing one; GetAttributeItem returns Nothing instead
        ' and tells the two apart.
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType AndAlso a.AttributeIndex = attributeIndex Select a.AttributeNumber).FirstOrDefault
    End Function

    ''' <summary>
    ''' Gets the attribute item at a specific index.
    ''' </summary>
    Public Function GetAttributeItem(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeIndex As Integer) As ItemAttribute
        Return (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType AndAlso a.AttributeIndex = attributeIndex Select a).FirstOrDefault
    End Function

    ''' <summary>
    ''' Assumes there is only one of this attribute type and number based upon the param attribute value and sets that value on the current <see cref="MediaItem"/>. If no exact match is found, adds the param attribute to the <see cref="MediaItem"/>.
    ''' </summary>
    ''' <returns></returns>
    Public Function SetAttribute(ByVal attr As ItemAttribute) As ItemAttribute
        ' A match needs the same station, type and number, so for an existing attribute only
        ' AttributeLevel actually changes, and its index and throw values are kept. A new
        ' attribute is added as passed in, with whatever AttributeIndex it already carries.
        If attr Is Nothing Then Return Nothing
        Dim existingAttribute As ItemAttribute = (From a In ItemAttributes Where a.StationId = attr.StationId AndAlso a.AttributeType = attr.AttributeType AndAlso a.AttributeNumber = attr.AttributeNumber).FirstOrDefault
        If existingAttribute Is Nothing Then
            ItemAttributes.Add(attr)
            Return attr
        End If
        existingAttribute.AttributeNumber = attr.AttributeNumber
        existingAttribute.AttributeLevel = attr.AttributeLevel
        Return existingAttribute
    End Function

    ''' <summary>
    ''' If the check to see if the attribute already exists for a given <see cref="ItemAttribute.StationId"/> and <see cref="ItemAttribute.AttributeType"/> passes, returns a new attribute.
    ''' </summary>
    ''' <returns>Nothing if the attribute already exists, otherwise the new <see cref="ItemAttribute"/> object.</returns>
    Public Function AddAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As ItemAttribute
        ' A duplicate returns Nothing and leaves the existing attribute unchanged.
        If HasAttribute(stationId, attributeType, attributeNumber) Then Return Nothing
        ' Descending order plus FirstOrDefault gives the highest index, or 0 when the station has
        ' none of this type, so the first attribute gets index 1. For existing indexes 1, 2 and 4
        ' the new one gets 5, and gaps are not filled.
        Dim currentMaxIndex As Integer = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex Descending Select a.AttributeIndex).FirstOrDefault
        Dim attr As New ItemAttribute(stationId, attributeType, currentMaxIndex + 1, attributeNumber)
        ItemAttributes.Add(attr)
        Return attr
    End Function

    Public Function AddAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer, attributeLevel As Integer) As ItemAttribute
        ' Delegates with throw depth and throw count set to 0, which means an existing match has
        ' its level updated and its throw values reset to 0, whereas the three-argument overload
        ' leaves a match untouched.
        Return AddAttribute(stationId, attributeType, attributeNumber, attributeLevel, 0, 0)
    End Function

    Public Function AddAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer, attributeLevel As Integer, throwDepth As Integer, throwCount As Integer) As ItemAttribute
        Dim attr As ItemAttribute = (From i In ItemAttributes Where i.StationId = stationId AndAlso
                                                                    i.AttributeType = attributeType AndAlso
                                                                    i.AttributeNumber = attributeNumber).FirstOrDefault
        ' An existing match is updated in place but Nothing is still returned, so a non-Nothing
        ' result always means a new attribute was added.
        If attr IsNot Nothing Then
            attr.AttributeLevel = attributeLevel
            attr.ThrowDepth = throwDepth
            attr.ThrowCount = throwCount
            Return Nothing
        End If
        ' Uses the same highest-index-plus-one rule as the three-argument overload.
        Dim currentMaxIndex As Integer = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex Descending Select a.AttributeIndex).FirstOrDefault
        attr = New ItemAttribute(stationId, attributeType, currentMaxIndex + 1, attributeNumber, attributeLevel, throwDepth, throwCount)
        ItemAttributes.Add(attr)
        Return attr
    End Function


    Public Function RemoveAllAttributes(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum) As Integer
        ' The query is copied into a list before removal starts, because removing items from
        ' ItemAttributes while a live query still enumerates it would break that enumeration. Only
        ' removals the collection reports as successful are counted.
        Dim attributeList As List(Of ItemAttribute) = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex).ToList
        Dim retval As Integer = 0
        If attributeList IsNot Nothing Then
            For Each attribute As ItemAttribute In attributeList
                If ItemAttributes.Remove(attribute) Then
                    retval += 1
                End If
            Next
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Removes attributes of every type for the station and returns no count.
    ''' </summary>
    Public Sub RemoveAllAttributes(stationId As Integer)
        Dim attributeList As List(Of ItemAttribute) = (From a In ItemAttributes Where a.StationId = stationId Order By a.AttributeIndex).ToList
        If attributeList IsNot Nothing Then
            For Each attribute As ItemAttribute In attributeList
                ItemAttributes.Remove(attribute)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the first instance of <paramref name="attributeNumber"/> for specified <paramref name="stationId"/> and <paramref name="attributeType"/>.
    ''' </summary>
    ''' <param name="attributeNumber">The attribute number to find and delete.</param>
    ''' <returns>True if that attribute number was found. If it was found, note that ItemAttributes.Count will be one less than it was when this method was called.</returns>
    Public Function RemoveAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As Boolean
        ' Returns early when nothing matches, so True means at least one attribute was removed.
        If Not HasAttribute(stationId, attributeType, attributeNumber) Then Return False
        Dim attributeList As List(Of ItemAttribute) = (From a In ItemAttributes Where a.StationId = stationId AndAlso a.AttributeType = attributeType Order By a.AttributeIndex).ToList
        ' index is 1-based and tracks positions in the shrinking list. After a removal it does not
        ' advance, because the next item moves into the same slot. Every matching number is
        ' removed, not only the first, and the survivors are renumbered 1 to n.
        Dim index As Integer = 1
        While index <= attributeList.Count
            Dim item = attributeList(index - 1)
            If item.AttributeNumber = attributeNumber Then
                ItemAttributes.Remove(item)
                attributeList.RemoveAt(index - 1)
            Else
                ' For example, with indexes 1, 3 and 5 holding numbers 10, 20 and 30, removing 10
                ' leaves 20 at index 1 and 30 at index 2, so existing gaps are closed as well.
                If Not item.AttributeIndex = index Then item.AttributeIndex = index
                index += 1
            End If
        End While
        Return True
    End Function

#End Region

#Region "Item Properties"

    ''' <summary>
    ''' Written as "IngestCategoryName" only when the value has non-whitespace text; otherwise the
    ''' getter returns Nothing and EmitDefaultValue drops the member. The setter writes the field
    ''' directly, so reading data back raises no change notification.
    ''' </summary>
    <DataMember(Name:="IngestCategoryName", EmitDefaultValue:=False)>
    Private Property IngestCategoryNameSerializer() As String
        Get
            If Not ShouldSerializeIngestCategoryName() Then Return Nothing
            Return _IngestCategoryName
        End Get
        Set(value As String)
            _IngestCategoryName = value
        End Set
    End Property

    Public Function ShouldSerializeIngestCategoryName() As Boolean
        ' The serializer property's getter also relies on this check, so null, empty and
        ' whitespace-only names are all left out.
        Return Not String.IsNullOrWhiteSpace(_IngestCategoryName)
    End Function

    Public Property IngestCategoryName As String
        Get
            Return _IngestCategoryName
        End Get
        Set(ByVal value As String)
            ' A null current value always counts as a change, so setting Nothing over Nothing
            ' still notifies. String.Equals compares ordinally and is case-sensitive, so a change
            ' of case alone also notifies.
            If _IngestCategoryName Is Nothing OrElse Not _IngestCategoryName.Equals(value) Then
                _IngestCategoryName = value
                NotifyPropertyChanged("IngestCategoryName")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Indicates whether schedulers can change scheduling for this item, irrespective of item type, ending, etc.
    ''' </summary>
    ''' <returns>True if scheduling has been inhibited for the specified stationId.</returns>
    Public Function IsItemSchedulingInhibited(stationId As Integer) As Boolean
        ' Passing createIfMissing as False means the query never adds a scheduling entry. A
        ' missing entry or a missing dictionary both count as not inhibited.
        Dim scheduling As MediaItemScheduling = GetScheduling(stationId, False)
        If scheduling Is Nothing Then Return False
        Return scheduling.SchedulingInhibited
    End Function

    Public ReadOnly Property IsItemTypeSchedulable As Boolean
        Get
            Return GetIsItemTypeSchedulable(ItemType)
        End Get
    End Property

    ''' <summary>
    ''' Only Track and MixPoint can be scheduled; every other type gives False.
    ''' </summary>
    Public Shared Function GetIsItemTypeSchedulable(itemType As MediaItemTypes) As Boolean
        Select Case itemType
            Case MediaItemTypes.Track, MediaItemTypes.MixPoint
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public ReadOnly Property IsItemTypeCategorisable As Boolean
        Get
            Return GetIsItemTypeCategorisable(ItemType)
        End Get
    End Property

    Public Shared Function GetIsItemTypeCategorisable(itemType As MediaItemTypes) As Boolean
        Select Case itemType
            ' Categories are allowed for Track, Spot, MixPoint and numberDroppable.
            Case MediaItemTypes.Track, MediaItemTypes.Spot, MediaItemTypes.MixPoint, MediaItemTypes.numberDroppable
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public ReadOnly Property ItemTypeHasExtendedAttributes As Boolean
        Get
            Return GetItemTypeHasExtendedAttributes(ItemType)
        End Get
    End Property

    ''' <summary>
    ''' Extended attributes are limited to the same two types that can be scheduled.
    ''' </summary>
    Public Shared Function GetItemTypeHasExtendedAttributes(itemType As MediaItemTypes) As Boolean
        Select Case itemType
            Case MediaItemTypes.Track, MediaItemTypes.MixPoint
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public ReadOnly Property ItemTypeHasTagAttributes As Boolean
        Get
            Return GetItemTypeHasTagAttributes(ItemType)
        End Get
    End Property

    ''' <summary>
    ''' Tag attributes are allowed for Track, Spot and MixPoint, but not for numberDroppable, unlike
    ''' the category check.
    ''' </summary>
    Public Shared Function GetItemTypeHasTagAttributes(itemType As MediaItemTypes) As Boolean
        Select Case itemType
            Case MediaItemTypes.Track, MediaItemTypes.Spot, MediaItemTypes.MixPoint
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Because EmitDefaultValue is False, a value of False is left out of serialized output.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsSweeper As Boolean
        Get
            Return _IsSweeper
        End Get
        Set(ByVal value As Boolean)
            ' PropertyChanged is raised only when the value actually changes.
            If Not _IsSweeper.Equals(value) Then
                _IsSweeper = value
                NotifyPropertyChanged("IsSweeper")
            End If
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False)>
    Public Property Ending As MediaEndingEnum
        Get
            Return _Ending
        End Get
        Set(ByVal value As MediaEndingEnum)
            ' Ending notifies only on a real change, and its default enum value is not written
            ' out.
            If Not _Ending.Equals(value) Then
                _Ending = value
                NotifyPropertyChanged("Ending")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets this item's <see cref="MediaEndingEnum"/> descriptor(s).
    ''' </summary>
    ''' <param name="descriptionType">Specifies which representation of the <see cref="MediaEndingEnum"/> value is desired.</param>
    ''' <returns>(Get) <see cref="String"/> descriptor of this item's <see cref="Ending"/> estimate in the desired Enum form.
    ''' (Set) if the string can be parsed to an Enum value, change this item's <see cref="Ending"/> value.</returns>
    ''' <remarks>Using a property instead of Ending.ToString(), which 1. is not strongly typed 2. does not allow multiple output formats.</remarks>
    Public Property EndingDescription(Optional descriptionType As ItemDescriptionTypeEnum = ItemDescriptionTypeEnum.LongName) As String
        Get
            Return GetEndingAsString(_Ending, descriptionType)
        End Get
        Set(ByVal value As String)
            ' The setter writes _Ending directly, so unlike the Ending property it raises no
            ' change notification.
            _Ending = GetEndingFromString(value, descriptionType)
        End Set
    End Property

    Public Shared Function GetEndingAsString(ByVal endType As MediaEndingEnum, descriptionType As ItemDescriptionTypeEnum) As String
        Select Case endType
            Case MediaEndingEnum.SlowFade
                ' Choose is 1-based, so adding 1 maps an enum value of 0 to the first string: a
                ' value of 2 with SlowFade gives Choose(3, ...) and returns "Slow Fade". A
                ' descriptionType outside 0 to 3 makes Choose return Nothing rather than "".
                Return Choose(descriptionType + 1, "SF", "Slow", "Slow Fade", "slowFade")
            Case MediaEndingEnum.Sustain
                Return Choose(descriptionType + 1, "S", "Sust", "Sustain", "sustain")
            Case MediaEndingEnum.Fades
                Return Choose(descriptionType + 1, "F", "Fade", "Fades", "fades")
            Case MediaEndingEnum.Ends
                Return Choose(descriptionType + 1, "E", "End", "Ends", "end")
            Case MediaEndingEnum.Unknown
                ' Unknown has text only for XmlEnum. Every other form, and any ending not listed
                ' here, falls through to "".
                If descriptionType = ItemDescriptionTypeEnum.XmlEnum Then Return "nonSpecific"
        End Select
        Return ""
    End Function

#Region "Scheduling"

    Public Property ItemScheduling As Dictionary(Of Integer, MediaItemScheduling)
        Get
            Return _ItemScheduling
        End Get
        Set(ByVal value As Dictionary(Of Integer, MediaItemScheduling))
            ' Dictionary.Equals compares references, so assigning a different dictionary with the
            ' same contents still notifies. Entries added later, such as those from GetScheduling,
            ' raise nothing.
            If _ItemScheduling Is Nothing OrElse Not _ItemScheduling.Equals(value) Then
                _ItemScheduling = value
                NotifyPropertyChanged("ItemScheduling")
            End If
        End Set
    End Property

    <DataMember(Name:="Scheduling", EmitDefaultValue:=False)>
    Private Property ItemSchedulingSerializer As List(Of MediaItemScheduling)
        Get
            ' Entries whose CheckIsSetToDefaults is True are skipped, so the result can be an
            ' empty list when every station is at its defaults.
            If _ItemScheduling Is Nothing Then Return Nothing
            Dim retval As New List(Of MediaItemScheduling)
            For Each item As KeyValuePair(Of Integer, MediaItemScheduling) In _ItemScheduling
                If item.Value.CheckIsSetToDefaults Then Continue For
                retval.Add(item.Value)
            Next
            Return retval
        End Get
        Set(value As List(Of MediaItemScheduling))
            ' Rebuilds the dictionary keyed by each item's StationId. Dictionary.Add throws if two
            ' items share a station id, and a null list gives an empty dictionary, so
            ' GetScheduling can create entries afterwards.
            Dim retval As New Dictionary(Of Integer, MediaItemScheduling)
            If value IsNot Nothing Then
                For Each item As MediaItemScheduling In value
                    retval.Add(item.StationId, item)
                Next
            End If
            _ItemScheduling = retval
        End Set
    End Property

    Public Function GetScheduling(ByVal stationId As Integer, ByVal createIfMissing As Boolean) As MediaItemScheduling
        ' Returns Nothing whenever the dictionary is null, even when createIfMissing is True, so
        ' an entry can be created only once a dictionary exists. A created entry goes into that
        ' same dictionary and is returned on later calls.
        If _ItemScheduling Is Nothing Then Return Nothing
        If Not _ItemScheduling.ContainsKey(stationId) Then
            If Not createIfMissing Then Return Nothing
            Dim ret As New MediaItemScheduling(stationId)
            ItemScheduling.Add(stationId, ret)
            Return ret
        End If
        Return _ItemScheduling(stationId)
    End Function

#End Region


#End Region ' Item Properties

End Class
