' Keeps an ordered, observable list of media list items and derives totals and counts from it.
' Each item wraps a media item and carries a type such as full, hook, separator, section or pause.
' Adding, removing or moving items raises CollectionChanged. While ObserveItemChanges is on, a
' change to an item's ListItemType or ImpactLength also triggers a recalculation. Both paths end
' in UpdateInternalVars, which recomputes the lengths and counts and rewrites one summary
' MediaItem that describes the whole list; batch operations set the inhibit flag so that this runs
' once at the end. MixdownToFile walks the same list to write one audio file, reports progress
' through the copier's event handler, and hands back now-playing timings for each item it wrote.
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports System.IO
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6

''' <summary>
''' Only Items, ObserveItemChanges and MediaId are data members. Lengths and counts are recomputed
''' in OnDeserializedMethod, and HookMode comes back as False.
''' </summary>
<DataContract()>
Public Class MediaList
    Implements INotifyPropertyChanged, IDisposable

    '//Every member that sets a variable that may affect other classes should raise an event

#Region "Events and notifications"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Called by the setters below only when the stored value actually changes, so repeated
    ''' identical assignments do not notify bindings.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region "The main list of items"
    ''' <summary>
    ''' WithEvents wires MediaList_CollectionChanged to whichever collection is currently assigned
    ''' here. Reassigning the field moves that subscription to the new collection, and assigning
    ''' Nothing removes it.
    ''' </summary>
    Private WithEvents _Items As ObservableCollection(Of MediaListItem)
    <DataMember()> Public Property Items() As ObservableCollection(Of MediaListItem)
        Get
            ' Created lazily, so reading Items never returns Nothing, even after Dispose has
            ' cleared the field.
            If _Items Is Nothing Then _Items = New ObservableCollection(Of MediaListItem)
            Return _Items
        End Get
        Set(value As ObservableCollection(Of MediaListItem))
            ' ObservableCollection compares by reference. Only assigning a different instance, or
            ' any instance while the field is Nothing, replaces it and raises the notification.
            If Me._Items Is Nothing OrElse Me._Items.Equals(value) = False Then
                Me._Items = value
                NotifyPropertyChanged("Items")
            End If
        End Set
    End Property
    Private _ObserveItemChanges As Boolean
    <DataMember()> Public Property ObserveItemChanges As Boolean
        Get
            Return Me._ObserveItemChanges
        End Get
        Set(value As Boolean)
            ' Only a real transition acts. Switching on attaches the item property handler to
            ' every current item, and MediaList_CollectionChanged attaches it to later additions
            ' only while this is True. Switching off detaches it from every current item. The
            ' equality guard stops a repeated True from attaching the handler twice.
            If Me._ObserveItemChanges.Equals(value) = False Then
                Me._ObserveItemChanges = value
                If Me._ObserveItemChanges Then
                    For Each m As Object In Me.Items
                        If m IsNot Nothing Then AddHandler CType(m, INotifyPropertyChanged).PropertyChanged, AddressOf _Items_ItemPropertyChangedEvent
                    Next
                Else
                    DetachItemHandlers()
                End If
                NotifyPropertyChanged("ObserveItemChanges")
            End If
        End Set
    End Property

    Public Sub AddItem(ByVal mediaItem As MediaItem)
        ' Defaults the type to Full; the hook-mode rule in the next overload may still turn it
        ' into Hook.
        AddItem(mediaItem, MediaListItem.ListItemTypeEnum.Full)
    End Sub
    Public Sub AddItem(ByVal mediaItem As MediaItem, ByVal itemType As MediaListItem.ListItemTypeEnum)
        ' A Nothing media item is ignored rather than added. In hook mode, any item whose hook
        ' segment has length becomes a Hook item whatever type was asked for. Otherwise the
        ' requested type is kept.
        If mediaItem IsNot Nothing Then
            ' If we are in Hook Mode, force half items to be hook items
            If Me._HookMode And mediaItem.Hook.HasLength Then itemType = MediaListItem.ListItemTypeEnum.Hook
            Me.Items.Add(New MediaListItem(itemType, mediaItem))
        End If
    End Sub
    Public Sub AddItem(ByVal item As MediaListItem)
        ' Adds the given instance itself, with no hook-mode adjustment, so a list filled this way
        ' shares its MediaListItem objects with their source.
        Me.Items.Add(item)
    End Sub
    Public Sub AddRange(ByVal mediaItems As MediaList)
        If mediaItems IsNot Nothing Then
            ' ToList yields a List(Of MediaListItem), so this goes to the MediaListItem overload.
            ' The other list's items are added as shared instances rather than being wrapped
            ' again.
            AddRange(mediaItems.Items.ToList)
        End If
    End Sub
    Public Sub AddRange(ByVal mediaItems As List(Of MediaItem))
        ' Count is converted to Boolean, so an empty list is treated like Nothing. Nothing is
        ' added and no recalculation runs.
        If mediaItems IsNot Nothing AndAlso mediaItems.Count Then
            Dim newItems As New List(Of MediaListItem)
            For Each mediaItem As MediaItem In mediaItems
                If mediaItem IsNot Nothing Then
                    ' Each non-null media item is wrapped as Full, or as Hook in hook mode when
                    ' its hook segment has length. Nothing entries are skipped.
                    Dim itemType As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.Full
                    ' If we are in Hook Mode, force half items to be hook items
                    If Me._HookMode And mediaItem.Hook.HasLength Then itemType = MediaListItem.ListItemTypeEnum.Hook
                    newItems.Add(New MediaListItem(itemType, mediaItem))
                End If
            Next
            ' While this flag is set, MediaList_CollectionChanged skips UpdateInternalVars for the
            ' notifications the bulk add raises. The lengths, counts and summary are then
            ' recomputed once, right after the flag is cleared.
            Me._InhibitUpdateInternalVars = True
            Me.Items.AddRange(newItems)
            Me._InhibitUpdateInternalVars = False
            UpdateInternalVars()
        End If
    End Sub
    Public Sub AddRange(ByVal items As List(Of MediaListItem))
        ' Same batching as the overload above, but the items are added exactly as given, without
        ' wrapping or hook-mode adjustment.
        If items IsNot Nothing AndAlso items.Count Then
            Me._InhibitUpdateInternalVars = True
            Me.Items.AddRange(items)
            Me._InhibitUpdateInternalVars = False
            UpdateInternalVars()
        End If
    End Sub

    ''' <summary>
    ''' Handlers must be detached before Clear. Clear raises its Reset notification after the
    ''' collection is already empty, so the Reset branch in MediaList_CollectionChanged finds no
    ''' items to detach from.
    ''' </summary>
    Public Sub ClearItems()
        ' Silly wrapper to make this easier to call than from VBA
        DetachItemHandlers()
        Me.Items.Clear()
    End Sub
    ''' <summary>
    ''' Removes the item property handler from every item now in the collection. RemoveHandler for a
    ''' handler that was never added has no effect, so this works whether or not ObserveItemChanges
    ''' was on.
    ''' </summary>
    Private Sub DetachItemHandlers()
        For Each m As Object In Me.Items
            If m IsNot Nothing Then RemoveHandler CType(m, INotifyPropertyChanged).PropertyChanged, AddressOf _Items_ItemPropertyChangedEvent
        Next
    End Sub
    Public Sub RemoveAllPauses()
        Dim i As Integer = 0
        ' The index only advances past non-pause items, because RemoveAt shifts the next item into
        ' the current slot; a run of consecutive pauses is therefore removed completely. Each
        ' removal raises its own collection change, and so its own recalculation unless the
        ' inhibit flag is set.
        Do Until i >= Me._Items.Count
            If Me._Items(i).ListItemType = MediaListItem.ListItemTypeEnum.Pause Then
                Me._Items.RemoveAt(i)
            Else
                i += 1
            End If
        Loop
    End Sub
#End Region

#Region "Lengths and timings of the main list"
    ' Lengths of the main list
    Private _TotalLength As TimeSpan
    ''' <summary>
    ''' TotalLength is MainLength plus ExtroLength. All three have private setters and are written
    ''' only in UpdateInternalVars.
    ''' </summary>
    Public Property TotalLength() As TimeSpan
        Get
            Return Me._TotalLength
        End Get
        Private Set(ByVal value As TimeSpan)
            If Me._TotalLength.Equals(value) = False Then
                Me._TotalLength = value
                NotifyPropertyChanged("TotalLength")
            End If
        End Set
    End Property
    Private _MainLength As TimeSpan
    Public Property MainLength() As TimeSpan
        Get
            Return Me._MainLength
        End Get
        Private Set(ByVal value As TimeSpan)
            If Me._MainLength.Equals(value) = False Then
                Me._MainLength = value
                NotifyPropertyChanged("MainLength")
            End If
        End Set
    End Property
    Private _ExtroLength As TimeSpan
    Public Property ExtroLength() As TimeSpan
        Get
            Return Me._ExtroLength
        End Get
        Private Set(ByVal value As TimeSpan)
            If Me._ExtroLength.Equals(value) = False Then
                Me._ExtroLength = value
                NotifyPropertyChanged("ExtroLength")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sums the ImpactLength of the non-pause items with length that come before the given item.
    ''' The first item, and an item not in the list, both give zero. Example: for items A (2:00), a
    ''' pause, B (3:00) and C, the result for C is 5:00.
    ''' </summary>
    Public Function GetMainLengthBeforeItem(ByVal mediaListItem As MediaListItem) As TimeSpan
        Dim idx As Integer = Me._Items.IndexOf(mediaListItem)
        If idx <= 0 Then
            Return TimeSpan.Zero
        Else
            Dim total As TimeSpan = TimeSpan.Zero
            For i As Integer = 0 To idx - 1
                With Me._Items(i)
                    If .ListItemType <> MediaListItem.ListItemTypeEnum.Pause AndAlso .MediaItem.HasLength Then total += .ImpactLength
                End With
            Next
            Return total
        End If
    End Function
    ''' <summary>
    ''' Mirrors GetMainLengthBeforeItem for the items after the given one. An item that is not
    ''' found, or the last item, gives zero.
    ''' </summary>
    Public Function GetMainLengthAfterItem(ByVal mediaListItem As MediaListItem) As TimeSpan
        Dim idx As Integer = Me._Items.IndexOf(mediaListItem)
        If idx = -1 Then
            Return TimeSpan.Zero
        ElseIf idx >= Me._Items.Count - 1 Then
            Return TimeSpan.Zero
        Else
            Dim total As TimeSpan = TimeSpan.Zero
            For i As Integer = idx + 1 To Me._Items.Count - 1
                With Me._Items(i)
                    If .ListItemType <> MediaListItem.ListItemTypeEnum.Pause AndAlso .MediaItem.HasLength Then total += .ImpactLength
                End With
            Next
            Return total
        End If
    End Function

    Private _ExtroOffset As TimeSpan
    Public Property ExtroOffset() As TimeSpan
        Get
            Return Me._ExtroOffset
        End Get
        Set(ByVal value As TimeSpan)
            ' The value is also pushed straight into the summary item, so the summary stays in
            ' step without waiting for a recalculation.
            If Me._ExtroOffset.Equals(value) = False Then
                Me._ExtroOffset = value
                If Me._SummaryMediaItem IsNot Nothing Then Me._SummaryMediaItem.ExtroOffset = value
                NotifyPropertyChanged("ExtroOffset")
            End If
        End Set
    End Property
#End Region

#Region "Number of media items"
    ''' <summary>
    ''' Like the other three counts below, this is written only by UpdateInternalVars; see there for
    ''' how an item with several type flags is counted.
    ''' </summary>
    Private _FullCount As Integer
    ' # of full items in the list, excluding pauses
    Public Property FullCount As Integer
        Get
            Return Me._FullCount
        End Get
        Private Set(ByVal value As Integer)
            If Me._FullCount.Equals(value) = False Then
                Me._FullCount = value
                NotifyPropertyChanged("FullCount")
            End If
        End Set
    End Property
    Private _SeparatorCount As Integer
    ' # of separator items in the list, excluding pauses
    Public Property SeparatorCount As Integer
        Get
            Return Me._SeparatorCount
        End Get
        Private Set(ByVal value As Integer)
            If Me._SeparatorCount.Equals(value) = False Then
                Me._SeparatorCount = value
                NotifyPropertyChanged("SeparatorCount")
            End If
        End Set
    End Property
    Private _SectionCount As Integer
    ' # of section items in the list, excluding pauses
    Public Property SectionCount As Integer
        Get
            Return Me._SectionCount
        End Get
        Private Set(ByVal value As Integer)
            If Me._SectionCount.Equals(value) = False Then
                Me._SectionCount = value
                NotifyPropertyChanged("SectionCount")
            End If
        End Set
    End Property
    Private _HookCount As Integer
    ' # of hook items in the list, excluding pauses
    Public Property HookCount As Integer
        Get
            Return Me._HookCount
        End Get
        Private Set(ByVal value As Integer)
            If Me._HookCount.Equals(value) = False Then
                Me._HookCount = value
                NotifyPropertyChanged("HookCount")
            End If
        End Set
    End Property
#End Region

#Region "Hook Mode"
    ''' <summary>
    ''' Raised after the item types have been corrected and the totals recalculated, so handlers see
    ''' the list already in its new mode.
    ''' </summary>
    Public Event HookModeChangedEvent(ByVal sender As MediaList, ByVal e As System.EventArgs)
    Private _HookMode As Boolean
    Public Property HookMode() As Boolean
        Get
            Return Me._HookMode
        End Get
        Set(ByVal value As Boolean)
            If Me._HookMode.Equals(value) = False Then
                Me._HookMode = value
                NotifyPropertyChanged("HookMode")

                ' Silently correct any items with the wrong itemtype - only if there is both a hooksegment and segment
                UpdateItemTypes()

                RaiseEvent HookModeChangedEvent(Me, Nothing)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pause items are left untouched. An item with a hook segment swaps its Full flag for Hook in
    ''' hook mode, or Hook for Full otherwise, and keeps its other flags, so Full plus Separator
    ''' becomes Hook plus Separator. An item with no hook segment is reset to plain Full, which
    ''' drops any other flags. The inhibit flag stops each type change, seen through the item
    ''' property handler, from triggering a full recalculation; one runs at the end instead.
    ''' </summary>
    Private Sub UpdateItemTypes()
        Me._InhibitUpdateInternalVars = True
        For Each m As MediaListItem In Me._Items
            If m.ListItemType <> MediaListItem.ListItemTypeEnum.Pause Then
                If m.MediaItem.Hook.HasLength Then
                    If Me._HookMode Then
                        m.ListItemType = MediaListItem.ListItemTypeEnum.Hook Or (m.ListItemType And Not MediaListItem.ListItemTypeEnum.Full)
                    Else
                        m.ListItemType = MediaListItem.ListItemTypeEnum.Full Or (m.ListItemType And Not MediaListItem.ListItemTypeEnum.Hook)
                    End If
                Else
                    m.ListItemType = MediaListItem.ListItemTypeEnum.Full
                End If
            End If
        Next
        Me._InhibitUpdateInternalVars = False
        UpdateInternalVars()
    End Sub
#End Region

#Region "Updating internal variables including lengths and counts"
    ' Event raised when item length changes
    Public Event TimingsUpdatedEvent(ByVal sender As MediaList, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Public so callers can batch their own changes. While it is True, UpdateInternalVars does
    ''' nothing, so callers must call it themselves after clearing the flag.
    ''' </summary>
    Public Property InhibitUpdateInternalVars() As Boolean
        Get
            Return Me._InhibitUpdateInternalVars
        End Get
        Set(ByVal value As Boolean)
            If Me._InhibitUpdateInternalVars.Equals(value) = False Then
                Me._InhibitUpdateInternalVars = value
                NotifyPropertyChanged("InhibitUpdateInternalVars")
            End If
        End Set
    End Property
    Private _InhibitUpdateInternalVars As Boolean
    ''' <summary>
    ''' Does nothing while disposing, while inhibited, or when there is no summary item.
    ''' TimingsUpdatedEvent is raised only when a recalculation has actually run.
    ''' </summary>
    Public Sub UpdateInternalVars()
        ' Note that we use the set methods for to raise events etc
        If Me._IsDisposing = False AndAlso Me._InhibitUpdateInternalVars = False Then
            Dim ml As TimeSpan = TimeSpan.Zero
            Dim separators As Integer = 0
            Dim hooks As Integer = 0
            Dim fulls As Integer = 0
            Dim sections As Integer = 0
            If Me._SummaryMediaItem IsNot Nothing Then
                For Each m As MediaListItem In Me._Items
                    ' Pause items, and items without a media item or without length, add neither
                    ' length nor count. And binds tighter than AndAlso, so the pause test and the
                    ' null test are both evaluated before the length check.
                    If m.ListItemType <> MediaListItem.ListItemTypeEnum.Pause And m.MediaItem IsNot Nothing AndAlso m.MediaItem.HasLength Then
                        ml += m.ImpactLength
                        ' Counting goes by priority: a Section item counts only as a section,
                        ' otherwise as Full, otherwise as Hook, so each item adds to at most one
                        ' of these three. The Separator flag is counted on its own, so one item
                        ' can add to separators and to one other count.
                        If (m.ListItemType And MediaListItem.ListItemTypeEnum.Section) Then
                            sections += 1
                        ElseIf (m.ListItemType And MediaListItem.ListItemTypeEnum.Full) Then
                            fulls += 1
                        ElseIf (m.ListItemType And MediaListItem.ListItemTypeEnum.Hook) Then
                            hooks += 1
                        End If
                        If (m.ListItemType And MediaListItem.ListItemTypeEnum.Separator) Then
                            separators += 1
                        End If
                    End If
                Next
                ' Writing through the private setters raises PropertyChanged only for the values
                ' that changed.
                HookCount = hooks
                SeparatorCount = separators
                SectionCount = sections
                FullCount = fulls
                MainLength = ml
                ' The intro stays a new MediaTiming unless the list holds exactly one item. In
                ' that case it is copied from that item's intro through its XML.
                Dim intro As New MediaTiming
                If Me._Items.Count > 0 Then
                    Dim itemFirst As MediaListItem = Me._Items.First
                    ' When the first entry has no media item, the summary is marked as existing
                    ' audio with no location. Otherwise it takes the first item's effective
                    ' content type and location, and rechecks whether the content exists.
                    If itemFirst.MediaItem Is Nothing Then
                        With Me._SummaryMediaItem
                            .ContentType = MediaContentTypesEnum.Audio
                            .MediaLocation = Nothing
                            .ContentExists = ContentExistsEnum.True
                        End With
                    Else
                        ' Create the intro by copying the start of the first item
                        If Me._Items.Count = 1 Then intro.SetXml(itemFirst.MediaItem.Intro.GetXml)
                        With Me._SummaryMediaItem
                            .ContentType = itemFirst.MediaItem.EffectiveContentType
                            .MediaLocation = itemFirst.MediaItem.MediaLocation
                            .CheckContentExists()
                        End With
                    End If

                    Dim itemLast As MediaListItem = Me._Items.Last
                    ' Hook is tested before Full, so an item with both flags gets the fixed 0.25
                    ' seconds. A full item gets its own extro length, or zero if it has no media
                    ' item. Example: a main length of 5:30 and a last full item with a 10 second
                    ' extro give a TotalLength of 5:40.
                    If (itemLast.ListItemType And MediaListItem.ListItemTypeEnum.Hook) Then
                        ExtroLength = TimeSpan.FromSeconds(0.25)
                    ElseIf (itemLast.ListItemType And MediaListItem.ListItemTypeEnum.Full) Then
                        ExtroLength = If(itemLast.MediaItem Is Nothing, TimeSpan.Zero, itemLast.MediaItem.Extro.Length)
                    Else
                        ExtroLength = TimeSpan.Zero
                    End If
                    TotalLength = ml + Me._ExtroLength
                    If itemLast.MediaItem IsNot Nothing Then Me._SummaryMediaItem.Ending = itemLast.MediaItem.Ending
                Else
                    ' For an empty list only TotalLength and Ending are reset here. MainLength and
                    ' the counts were already set to zero by the loop above.
                    TotalLength = TimeSpan.Zero
                    Me._SummaryMediaItem.Ending = MediaEndingEnum.Default
                End If


                With Me._SummaryMediaItem
                    ' Set the first item length, extro length lengths and intro length
                    .TotalLength = Me._TotalLength
                    ' The summary's media spans from zero to the total, and its extro spans from
                    ' the end of the main length to the total; with the example above, that is
                    ' 5:30 to 5:40.
                    .MediaLength.SetStartAndEnd(TimeSpan.Zero, Me._TotalLength)
                    .Extro = New MediaTiming(Me._MainLength, Me._TotalLength)
                    .Intro = intro
                    Dim count As Integer = Me._HookCount
                    If Me._HookMode = False Then count = Me._FullCount
                    ' Counts hooks in hook mode and full items otherwise, e.g. 1 gives "1 item",
                    ' while 0 and 3 give "0 items" and "3 items".
                    .ForceItemSubTitle = String.Format("{0} item{1}", count.ToString, If(count <> 1, "s", ""))
                End With
                RaiseEvent TimingsUpdatedEvent(Me, New System.EventArgs)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the same instance every time, and UpdateInternalVars keeps rewriting it, so callers
    ''' holding it see later recalculations.
    ''' </summary>
    Public Function SummaryMediaItem() As MediaItem
        Return Me._SummaryMediaItem
    End Function
    Private _SummaryMediaItem As MediaItem
#End Region

#Region "Media ID"
    ''' <summary>
    ''' Starts at -1 and, like ExtroOffset, is copied into the summary item when set, if one exists.
    ''' </summary>
    <DataMember()> Public Property MediaId() As Integer
        ' The Group ID number for the media item
        Get
            Return Me._MediaId
        End Get
        Set(ByVal value As Integer)
            If Me._MediaId.Equals(value) = False Then
                Me._MediaId = value
                If Me._SummaryMediaItem IsNot Nothing Then Me._SummaryMediaItem.MediaId = value
                NotifyPropertyChanged("MediaId")
            End If
        End Set
    End Property
    Private _MediaId As Integer = -1
#End Region

#Region "Misc public methods"
    ''' <summary>
    ''' Shadows rather than Overrides, so this is used only when called through a MediaList-typed
    ''' reference. It builds "type,id" pairs joined by "|", with a blank id for an item that has no
    ''' media item.
    ''' </summary>
    Public Shadows Function ToString() As String
        Dim m As String = ""
        ' Return a one line list of the media ID's, separated by commas
        For Each mli As MediaListItem In Me._Items
            ' m > "" is a string comparison that is True once anything has been appended, so the
            ' separator goes before every pair except the first.
            m &= IIf(m > "", "|", "") & mli.ListItemType & "," & If(mli.MediaItem Is Nothing, "", mli.MediaItem.MediaId.ToString)
        Next
        Return m
    End Function
    ' Serialise the whole list to XML
    Public Property Xml(ByVal fieldContents As FieldContentsTypeEnum) As System.Xml.Linq.XElement
        Get
            ' Produces a mediaList element with one mediaListItem per entry. Each holds a type
            ' element named after the item type, plus the media item's XML for the requested field
            ' contents. When the media item is Nothing, the null-conditional yields Nothing, which
            ' XElement ignores as content.
            Dim x As New System.Xml.Linq.XElement(System.Xml.Linq.XName.Get("mediaList"))
            x.Add((From m In Me._Items Select New System.Xml.Linq.XElement(System.Xml.Linq.XName.Get("mediaListItem"), New System.Xml.Linq.XElement(System.Xml.Linq.XName.Get("type"), m.ListItemType.EnumName), m.MediaItem?.Xml(fieldContents))))
            Return x
        End Get
        Set(value As System.Xml.Linq.XElement)

        End Set
    End Property
#End Region

#Region "Sub class to store the Mixdown parameters"
    ' Mixdown parameters - used for the MixdownToFile function
    Public Class MixdownParams
        ''' <summary>
        ''' Required: an empty name makes MixdownToFile fail before any file is deleted or created.
        ''' Any existing file at this path is deleted before the mix is written.
        ''' </summary>
        Public Filename As String
        Public DestFileAttributes As IO.FileAttributes
        ''' <summary>
        ''' Required: when this is Nothing, MixdownToFile fails before touching any file.
        ''' </summary>
        Public AudioFormat As AudioFormat
        ''' <summary>
        ''' Optional. When MultiLine is set, each item gets its own action line with its own
        ''' percentage; otherwise a single action shows progress across the whole list.
        ''' </summary>
        Public Progress As GaldeLio.Common6.ProgressClass
        ''' <summary>
        ''' When set, each item with a hook segment contributes only that segment to the mix.
        ''' </summary>
        Public HookMode As Boolean
        ''' <summary>
        ''' Suppresses the message boxes and guards most of the error reports. Failures are still
        ''' returned as False and marked on Progress.
        ''' </summary>
        Public SilentMode As Boolean
        ''' <summary>
        ''' Used as the effective start for each hook item, which shortens that item's now-playing
        ''' span by this amount.
        ''' </summary>
        Public HookOverlap As TimeSpan = TimeSpan.FromSeconds(0.25)
        ''' <summary>
        ''' Set by MixdownToFile to the list index of the item being added. The copier progress
        ''' handler reads it to place that item's percentage within the whole list.
        ''' </summary>
        Friend CurrentItemIndex As Integer
        ''' <summary>
        ''' Output: holds the extro length of the last item added. It is zero for a hook, or, for a
        ''' full item, the media end minus the extro start before clamping, so it can be negative.
        ''' </summary>
        Public ReturnedLastAddedItemExtroLength As TimeSpan
        ''' <summary>
        ''' Output: replaced with a new list on each mixdown and filled with one entry per item
        ''' actually written, with start and end on the mixed file's timeline.
        ''' </summary>
        Public PopulatedNowPlayingItems As List(Of MediaNowPlayingItem)
    End Class
#End Region

#Region "Events and deserialisation"
    ''' <summary>
    ''' Raised after every collection change, after any recalculation, with the original change
    ''' arguments.
    ''' </summary>
    Public Event ListChangedEvent(ByVal sender As MediaList, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
    ''' <summary>
    ''' Only ListItemType and ImpactLength trigger a recalculation; other item property changes are
    ''' ignored. The handler is attached only while ObserveItemChanges is on.
    ''' </summary>
    Private Sub _Items_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs)
        If Me._IsDisposing = False Then
            ' Raise an event when the listitemtype or impactlength changes on an item. Since this changes the length of the list, reinitialise everything
            If e.PropertyName = "ListItemType" OrElse e.PropertyName = "ImpactLength" Then
                UpdateInternalVars()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps the item property handlers in step with membership. Removed or replaced items are
    ''' detached, and new items are attached only while ObserveItemChanges is on. A Move changes no
    ''' handlers but still recalculates, because order decides the intro, extro and ending of the
    ''' summary.
    ''' </summary>
    Private Sub MediaList_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Items.CollectionChanged
        If Me._IsDisposing = False Then
            ' Delete or add handlers to the property changed events on the items in the collection
            Select Case e.Action
                Case NotifyCollectionChangedAction.Move
                    ' No action
                Case NotifyCollectionChangedAction.Reset
                    ' Reset arrives after Clear has already emptied the collection, so this loop
                    ' normally finds nothing; that is why ClearItems and Dispose detach the
                    ' handlers beforehand.
                    For Each m As Object In Me._Items
                        If m IsNot Nothing Then RemoveHandler CType(m, INotifyPropertyChanged).PropertyChanged, AddressOf _Items_ItemPropertyChangedEvent
                    Next
                Case Else
                    If e.OldItems IsNot Nothing Then
                        For Each m As Object In e.OldItems
                            If m IsNot Nothing Then RemoveHandler CType(m, INotifyPropertyChanged).PropertyChanged, AddressOf _Items_ItemPropertyChangedEvent
                        Next
                    End If
                    If e.NewItems IsNot Nothing And ObserveItemChanges Then
                        For Each m As Object In e.NewItems
                            If m IsNot Nothing Then AddHandler CType(m, INotifyPropertyChanged).PropertyChanged, AddressOf _Items_ItemPropertyChangedEvent
                        Next
                    End If
            End Select
            If Me._InhibitUpdateInternalVars = False Then UpdateInternalVars()
            RaiseEvent ListChangedEvent(Me, e)
        End If
    End Sub

    ' Standard constructure - initialise the collection
    Public Sub New()
        ' Assigned through the property, so the WithEvents field hooks CollectionChanged. The
        ' summary item starts with the default id of -1 and a title taken from the resources.
        Me.Items = New ObservableCollection(Of MediaListItem)
        Me._SummaryMediaItem = New MediaItem(Me._MediaId, My.Resources.MediaResources.MediaListText, TimeSpan.Zero)
    End Sub
    ' Constructor which will copy another MediaList
    Public Sub New(ByVal mediaListToCopy As MediaList, ByVal observeChanges As Boolean)
        ' Observation is switched on before copying, so each item gets its handler as it is added.
        ' The source's MediaListItem instances are shared, not copied. HookMode is applied last,
        ' which runs UpdateItemTypes over those shared items. The summary id is set directly, so
        ' this list's own MediaId stays at -1.
        Me.New()
        If observeChanges Then Me.ObserveItemChanges = True
        If mediaListToCopy IsNot Nothing Then
            With mediaListToCopy
                Me._SummaryMediaItem.MediaId = .SummaryMediaItem.MediaId
                Me._SummaryMediaItem.ItemTitle = .SummaryMediaItem.ItemTitle
                For i As Integer = 0 To .Items.Count - 1
                    Me.AddItem(.Items(i))
                Next
                Me.HookMode = .HookMode
            End With
        End If
    End Sub
    ' Constructor which will copy a list of MediaListItems
    Public Sub New(ByVal list As IEnumerable(Of MediaListItem), ByVal observeChanges As Boolean)
        ' Same as the copy constructor, but for any sequence of existing list items, which are
        ' added as given without wrapping; hook mode stays off.
        Me.New()
        If observeChanges Then Me.ObserveItemChanges = True
        If list IsNot Nothing Then
            For Each item As MediaListItem In list
                AddItem(item)
            Next
        End If
    End Sub

    Public Sub New(ByVal items As MediaItems, ByVal observeChanges As Boolean)
        ' Each media item is wrapped as Full, since hook mode is still off while adding. The final
        ' UpdateInternalVars recomputes once more after all the additions.
        Me.New()
        If observeChanges Then Me.ObserveItemChanges = True
        If items IsNot Nothing Then
            For Each m As MediaItem In items
                AddItem(m)
            Next
        End If
        UpdateInternalVars()
    End Sub

    <OnSerialized()> _
    Friend Sub OnSerializedMethod(ByVal context As StreamingContext)
        ' Code to be run on serialisation
    End Sub
    <OnDeserializing()> _
    Friend Sub OnDeserializingMethod(ByVal context As StreamingContext)

    End Sub
    ''' <summary>
    ''' DataContract deserialisation does not run the constructor, so the summary item is created
    ''' here instead. MediaId has been restored by this point, so the summary takes the deserialised
    ''' id, and the totals are then recomputed from the restored items.
    ''' </summary>
    <OnDeserialized()> _
    Friend Sub OnDeserializedMethod(ByVal context As StreamingContext)
        ' Code to be run on deserialisation
        Me._SummaryMediaItem = New MediaItem(Me._MediaId, My.Resources.MediaResources.MediaListText, TimeSpan.Zero)
        UpdateInternalVars()
    End Sub
#End Region

    ''' <summary>
    ''' Held in a WithEvents field for the length of a mixdown, so its AddAudioProgressEvent reaches
    ''' the handler below. Setting it back to Nothing after success or failure unhooks it.
    ''' </summary>
    Private WithEvents _MixdownFileCopier As CopyAudioFileNAudio

    ''' <summary>
    ''' In multi-line progress, the copier's percentage applies to the current item's own action.
    ''' Otherwise it is scaled over the whole list, counting skipped entries too. Example: with 4
    ''' items, index 1 at 50% gives 100 × 1.5 / 4 = 37.5%.
    ''' </summary>
    Private Sub _MixdownFileCopier_AddAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs) Handles _MixdownFileCopier.AddAudioProgressEvent
        With Me._MixdownToFileParams
            If .Progress IsNot Nothing Then
                If .Progress.MultiLine Then
                    .Progress.CurrentActionProgress = e.ProgressPercentage
                Else
                    ' Calculate the step size
                    Dim pct As Single = 100 * (.CurrentItemIndex + (e.ProgressPercentage / 100)) / Me._Items.Count
                    .Progress.CurrentActionProgress = ToRange(pct, 0, 100)
                End If
            End If
        End With
    End Sub
    Private _MixdownToFileParams As MixdownParams
    ''' <summary>
    ''' Creates a file containing the audio in the media list, with the hooks overlapping
    ''' </summary>
    ''' <param name="params">MixdownParams object</param>
    ''' <returns>True if successful</returns>
    ''' <remarks>Only items whose audio is available are added to the file</remarks>
    Public Function MixdownToFile(ByVal params As MixdownParams) As Boolean
        ' Every exit path calls ExitMethod with a reason before returning, so it always pairs with
        ' this call.
        EnterMethod()
        If params Is Nothing Then
            ExitMethod("No parameters supplied")
            Return False
        End If
        With params
            ' The checks run in order: filename, audio format, then a non-empty list. Each one
            ' fails before anything on disk is touched.
            If .Filename = "" Then
                If .SilentMode = False Then MessageBox.Show(My.Resources.MediaResources.YouMustSpecifyTheFilenameToMixdownToText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                ExitMethod("no filename specified")
                Return False
            ElseIf .AudioFormat Is Nothing Then
                If .SilentMode = False Then MessageBox.Show(My.Resources.MediaResources.YouMustSpecifyTheAudioFormatToMixdownToText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                ExitMethod("No audio format supplied")
                Return False
            ElseIf Me._Items.Count <= 0 Then
                If .SilentMode = False Then MessageBox.Show(My.Resources.MediaResources.ThereAreNoItemsInTheListToMixdownText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                ExitMethod("Empty list")
                Return False
            Else
                ' Copy the params into a class variable so the progress handler can use them
                Me._MixdownToFileParams = params

                ' Delete any existing file
                Try
                    ' A failed delete aborts before any copier is created, so there is nothing to
                    ' abandon.
                    If File.Exists(.Filename) Then
                        DFSDelete(.Filename)
                    End If
                Catch ex As Exception
                    ReportError(String.Format(My.Resources.MediaResources.DeletingTheExistingFileValueText, .Filename), ex, .SilentMode)
                    If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                    ExitMethod("Failed to delete file")
                    Return False
                End Try

                ' Create the destination file
                Me._MixdownFileCopier = New CopyAudioFileNAudio(True)
                Dim destParams As New CopyAudioFileDestFileParams
                With destParams
                    .DestinationFormat = params.AudioFormat
                    .DestFileAttributes = params.DestFileAttributes
                End With
                If .Progress IsNot Nothing Then
                    If .Progress.MultiLine Then .Progress.AddAction()
                    .Progress.CurrentActionCaption = My.Resources.MediaResources.CreatingFileText
                End If
                ' A True result from CreateDestinationFile is handled as failure. The partial
                ' destination is abandoned, the error reported, and the copier dropped.
                If Me._MixdownFileCopier.CreateDestinationFile(.Filename, destParams, False) Then
                    Me._MixdownFileCopier.AbandonDestAudioFile()
                    If .SilentMode = False Then ReportError(My.Resources.MediaResources.CreatingTheFileToMixdownToText, Me._MixdownFileCopier.GetLastErrorDescription, .SilentMode)
                    Me._MixdownFileCopier = Nothing
                    If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                    ExitMethod("Failed to create destination file")
                    Return False
                Else
                    If .Progress IsNot Nothing AndAlso .Progress.MultiLine Then
                        .Progress.CurrentActionProgress = 100
                        .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                    End If

                    ' Add each file
                    ' Source file start and end values (pass as null to AddFile to use the entire media item)
                    Dim newStart, newEnd As TimeSpan
                    Dim start As TimeSpan ' For the purposes of the now playing item we ignore the extro offset
                    ' when calculating the start points of each segment, i.e. we start recording with the start of
                    ' the NEXT item
                    Dim effectiveStart As TimeSpan ' Takes the extro offset into effect since this is used to convert the
                    ' audio levels

                    ' Initialise the return parameters
                    params.PopulatedNowPlayingItems = New List(Of MediaNowPlayingItem)
                    ' start runs along the mixed file's timeline and is advanced by each written
                    ' item's now-playing span.
                    start = TimeSpan.Zero
                    Dim nowPlayingItem As MediaNowPlayingItem
                    For i As Integer = 0 To Me._Items.Count - 1
                        Dim item As MediaListItem = Me._Items(i)
                        If item IsNot Nothing Then
                            Dim m As MediaItem = item.MediaItem
                            ' Entries are silently skipped when they are missing, have no length,
                            ' are not audio or audio-as-video, or have no existing content. A
                            ' skipped entry adds nothing to the timeline and gets no now-playing
                            ' entry, but track numbers still follow list positions.
                            If m IsNot Nothing AndAlso m.TotalLength > TimeSpan.Zero Then
                                If m.ContentType = MediaContentTypesEnum.Audio OrElse m.ContentType = MediaContentTypesEnum.AudioAsVideo Then
                                    If m.ContentExists = ContentExistsEnum.True Then
                                        params.CurrentItemIndex = i
                                        ' Both stay at -1 seconds for full items; only the hook
                                        ' branch sets a real range.
                                        newStart = TimeSpan.FromSeconds(-1)
                                        newEnd = TimeSpan.FromSeconds(-1)
                                        effectiveStart = TimeSpan.Zero
                                        Dim itemLength As TimeSpan = TimeSpan.Zero
                                        ' Determine the length 
                                        If params.HookMode And m.Hook.HasLength Then
                                            ' A hook contributes only its segment, and its
                                            ' effective start is the configured overlap. Example:
                                            ' a 15 second hook with the default 0.25 second
                                            ' overlap spans 14.75 seconds on the timeline.
                                            newStart = m.Hook.Start
                                            newEnd = m.Hook.End
                                            itemLength = newEnd - newStart
                                            effectiveStart = params.HookOverlap
                                            params.ReturnedLastAddedItemExtroLength = TimeSpan.Zero
                                        Else
                                            ' For a full item, the effective start is the extro
                                            ' duration: media end minus extro start. It is
                                            ' returned before being clamped at zero. Example:
                                            ' media ending at 3:00 with the extro starting at 2:50
                                            ' gives 10 seconds.
                                            itemLength = m.MediaLength.Length
                                            effectiveStart = m.MediaLength.End - m.Extro.Start
                                            params.ReturnedLastAddedItemExtroLength = effectiveStart
                                            If effectiveStart < TimeSpan.Zero Then effectiveStart = TimeSpan.Zero
                                        End If
                                        ' Write out the log message
                                        If .Progress IsNot Nothing Then
                                            If .Progress.MultiLine Then .Progress.AddAction()
                                            Dim durationText As String = ""
                                            ' Under one second and exactly one second use fixed
                                            ' texts; anything longer is formatted as hours,
                                            ' minutes and seconds.
                                            Select Case itemLength.TotalSeconds
                                                Case Is < 1
                                                    durationText = My.Resources.MediaResources.LessThanOneSecondText
                                                Case 1
                                                    durationText = Localisation.My.Resources.DateTimeResources.OneSecondText
                                                Case Else
                                                    durationText = TrimmedTime(itemLength, TrimTimeParts.HoursMinsSecs)
                                            End Select
                                            .Progress.CurrentActionCaption = String.Format(My.Resources.MediaResources.AddingDurationOfTitleText, durationText, m.ItemTitle)
                                        End If
                                        ' Each now-playing entry starts where the previous one
                                        ' ended and lasts the item length minus its effective
                                        ' start, never less than zero. Example: a 3:00 full item
                                        ' with a 10 second extro spans 0:00 to 2:50, and the next
                                        ' item starts at 2:50.
                                        nowPlayingItem = New MediaNowPlayingItem(m) With {
                                            .Start = start,
                                            .TrackNumber = i + 1
                                        }
                                        ' Note that we considered and discarded using the output of CopyAudioFileNAudioEx.GetMediaInfo for the end extro time offset
                                        nowPlayingItem.End = nowPlayingItem.Start + Max(itemLength - effectiveStart, TimeSpan.Zero)
                                        start = nowPlayingItem.End
                                        params.PopulatedNowPlayingItems.Add(nowPlayingItem)

                                        ' Copy the file
                                        ' Set the scale factor. If the custom gain is not set then set to 1 otherwise calcualte the scale factor
                                        Dim audioLevelScaleFactor As Double = 1 ' Default scale factor
                                        With m.Levels
                                            ' The scale factor stays 1 unless a non-zero custom
                                            ' gain is set. In that case the decibel value is
                                            ' converted to a percentage and divided by 100.
                                            If m.Levels IsNot Nothing AndAlso .CustomGaindB.HasValue AndAlso .CustomGaindB.Value <> 0 Then audioLevelScaleFactor = MultimediaApi.ConvertDecibelsToPercentage(.CustomGaindB.Value) / 100
                                        End With
                                        Me._MixdownFileCopier.CurrentItemScaleFactor = CSng(audioLevelScaleFactor)
                                        ' AddFile uses the same convention, with True meaning
                                        ' failure. A failure abandons the whole mix rather than
                                        ' skipping the item.
                                        If Me._MixdownFileCopier.AddFile(m.MediaLocation, newStart, newEnd, effectiveStart) Then
                                            Me._MixdownFileCopier.AbandonDestAudioFile()
                                            If .SilentMode = False Then ReportError(String.Format(My.Resources.MediaResources.AddingItemTitleToTheMixedAudioText, m.ToString), Me._MixdownFileCopier.GetLastErrorDescription, params.SilentMode)
                                            Me._MixdownFileCopier = Nothing
                                            If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Fail
                                            ExitMethod("Failed to add file")
                                            Return False
                                        Else
                                            If .Progress IsNot Nothing AndAlso .Progress.MultiLine Then
                                                .Progress.CurrentActionProgress = 100
                                                .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The file is finished even when no entry qualified for adding, and the method
                    ' then still reports success.
                    Me._MixdownFileCopier.FinishDestAudioFile()
                    Me._MixdownFileCopier = Nothing
                    If .Progress IsNot Nothing Then .Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                End If
            End If
        End With

        ExitMethod("Success")
        Return True
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls
    ''' <summary>
    ''' Checked by UpdateInternalVars and by both handlers. Once set it is never cleared, so the
    ''' list stops recalculating for good.
    ''' </summary>
    Private _IsDisposing As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Set first, so the Clear below and any item events it causes skip recalculation and
        ' ListChangedEvent. Assigning Nothing through Items unhooks CollectionChanged; a later
        ' read of Items would create a fresh, empty collection.
        Me._IsDisposing = True

        If Not Me.disposedValue Then
            If disposing Then
                If Me._Items IsNot Nothing Then
                    DetachItemHandlers()
                    Me.Items.Clear()
                    Me.Items = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
#End Region

End Class
