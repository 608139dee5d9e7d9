Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Partial Public Class MediaItem
  Implements INotifyPropertyChanged

#Region "Base Class Overrides"

  ''' <summary>
  ''' Checks to see if the TotalLength Should be overridden by one or more related items because of Category/MediaLoop/Sequence/Randomisation
  ''' </summary>
  ''' <param name="validForDateTimeUtc">If set, indicates that currently invalid content should be ignored</param>
  ''' <param name="stationId">An optional populated station id.</param>
  ''' <param name="randomGeneratorSeed">An optional seed for the sequence generator, from which the new random generator will be built</param>
  ''' <remarks>An overriding length is only applied if the item's length is not defined independantly by explicit timings or soundfiles with durations.</remarks>
  Public Overloads Function UpdateTimingFromRelated(validForDateTimeUtc As Date?, stationId As Integer?, randomGeneratorSeed As Integer) As Boolean
    If _RelatedMediaItems Is Nothing Then Return False
    ' While deserialising, timings are left as loaded and no recalculation happens.
    If _DeserializingInProgress Then Return False

    'Just needs the total length of the related items.
    Select Case _ContentType
      Case MediaContentTypesEnum.Category
        ' Strict validity is used, so one invalid member makes the selection Nothing and the
        ' category length zero.
        Dim selfAndRelated = GetSelfAndRelatedAsFlattened(Nothing, validForDateTimeUtc, RequireAllRelatedMediaItemsToBeValid)
        ' Each member counts only up to its extro start, negative spans count as zero, so
        ' consecutive items overlap at their extros. For example, spans of 3:00 and 2:30 give
        ' 5:30. Adding a last extro of 0:10 gives a TotalLength of 5:40, with the extro running
        ' from 5:30 to 5:40.
        Dim relatedTotalLength = If(selfAndRelated Is Nothing, TimeSpan.Zero, TimeSpan.FromTicks(selfAndRelated.Select(Function(i) Max((i.Extro.Start - i.MediaLength.Start).Ticks, 0)).Sum))
        Dim extroLength As TimeSpan = TimeSpan.Zero

        CheckTimings()

        ' An empty or unresolved selection zeroes every range, so no length from an earlier
        ' calculation survives.
        If Not selfAndRelated.HasItems Then
          TotalLength = TimeSpan.Zero
          MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
          Extro.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
          Intro.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
          Hook.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
        Else
          ' Only the last member's extro plays out in full, so it alone is added after the summed
          ' spans.
          Dim lastMediaItem = selfAndRelated.LastOrDefault

          If lastMediaItem IsNot Nothing Then
            extroLength = lastMediaItem.Extro.Length
          End If

          TotalLength = relatedTotalLength + extroLength

          MediaLength.SetStartAndEnd(TimeSpan.Zero, relatedTotalLength + extroLength)
          Extro.SetStartAndEnd(relatedTotalLength, _MediaLength.End)

          'Intro
          Intro.SetStartAndEnd(selfAndRelated(0).Intro)

          'Hook
          Dim hookTotalLength = TimeSpan.FromTicks(selfAndRelated.Sum(Function(m) Max(m.Hook.Length.Ticks, 0)))
          ' Hook is the sum of all member hooks, with negative lengths taken as zero.
          Hook.SetStartAndEnd(TimeSpan.Zero, hookTotalLength)
        End If

        Return True


      Case MediaContentTypesEnum.Subsequence
        ' The seed drives the pick, so the timing reflects one resolved choice, not an average of
        ' the candidates.
        Dim resolverItem = MediaEngCoreShared.ResolveActualMediaToPlay(Me, stationId, Nothing, validForDateTimeUtc, randomGeneratorSeed)
        Dim objResolved As MediaItem = resolverItem.ItemToPlay

        If objResolved Is Nothing Then
          ' Only TotalLength is reset here. The Intro, Extro, Hook and MediaLength ranges keep
          ' their previous values.
          TotalLength = TimeSpan.Zero

          CheckTimings()

          ' Loops are cleared so loop points from an earlier resolution are not kept.
          Loops.Clear()

          Return True
        Else
          TotalLength = Max(objResolved.TotalLength, TimeSpan.Zero)

          MediaLength.SetStartAndEnd(objResolved.MediaLength)
          Extro.SetStartAndEnd(objResolved.Extro)
          Intro.SetStartAndEnd(objResolved.Intro)
          Hook.SetStartAndEnd(objResolved.Hook)

          Loops.Clear()
          Loops.AddRange(objResolved.Loops)

          Return True
        End If


      Case MediaContentTypesEnum.MediaGroup

        ' With no station given, the station of the first group entry is used, or 0 when there are
        ' no entries.
        If stationId Is Nothing Then
          Dim firstMediaGroupItem As MediaItem = _RelatedMediaItems?.FirstOrDefault
          stationId = If(firstMediaGroupItem?.RelatedMediaItemStationId, 0)
        End If

        Dim selfAndRelated = GetSelfAndRelatedAsFlattened(Nothing, stationId, Nothing, validForDateTimeUtc, False)
        Dim mediaGroupItem As MediaItem = If(selfAndRelated Is Nothing, Nothing, selfAndRelated.FirstOrDefault)

        If mediaGroupItem Is Nothing Then
          TotalLength = TimeSpan.Zero

          CheckTimings()

          Loops.Clear()

          Return True
        Else
          TotalLength = Max(mediaGroupItem.TotalLength, TimeSpan.Zero)

          MediaLength.SetStartAndEnd(mediaGroupItem.MediaLength)
          Extro.SetStartAndEnd(mediaGroupItem.Extro)
          Intro.SetStartAndEnd(mediaGroupItem.Intro)
          Hook.SetStartAndEnd(mediaGroupItem.Hook)

          Loops.Clear()
          Loops.AddRange(mediaGroupItem.Loops)

          Return True
        End If

      Case MediaContentTypesEnum.Sequence
        ' No generator is passed. The timing follows the entry found from the stored sequence
        ' index.
        Dim selfAndRelated = GetSelfAndRelatedAsFlattened(Nothing, validForDateTimeUtc, False)
        Dim subsequenceItem As MediaItem = If(selfAndRelated Is Nothing, Nothing, selfAndRelated.FirstOrDefault)

        If subsequenceItem Is Nothing Then
          TotalLength = TimeSpan.Zero

          CheckTimings()

          Loops.Clear()

          Return True
        Else
          TotalLength = Max(subsequenceItem.TotalLength, TimeSpan.Zero)

          MediaLength.SetStartAndEnd(subsequenceItem.MediaLength)
          Extro.SetStartAndEnd(subsequenceItem.Extro)
          Intro.SetStartAndEnd(subsequenceItem.Intro)
          Hook.SetStartAndEnd(subsequenceItem.Hook)

          Loops.Clear()
          Loops.AddRange(subsequenceItem.Loops)

          Return True
        End If

      ' Plain items keep their own timings untouched.
      Case Else
        'Not a grouping
        Return False

    End Select

  End Function

  ''' <summary>
  ''' Returns a flattened selection of MediaItems.
  ''' </summary>
  ''' <param name="generator">An initialised random number generator. When passed, this is used for the sequence selection process, unless the parent category selection has specified the inherited sequence random option</param>
  ''' <param name="validForDateTimeUtc">An optional date/time to use for validity checks. When set, MediaItems that are not a valid match for this date/time are ignored.</param>
  ''' <param name="requireAllMembersToBeValid">When <c>True</c>, ensures that all members of this item are valid for the designated date/time, and that the entire selection will be returned as empty if any item from this selection is invalid.</param>
  ''' <returns>A flattened list of MediaItems. If the MediaItem cannot be resolved, or is deemed not valid for Select behaviour, a null/empty sequence is returned</returns>
  ''' <remarks>This is an analogue of the server selector sequence used when making adverts runnable</remarks>
  Public Overloads Function GetSelfAndRelatedAsFlattened(generator As Random, validForDateTimeUtc As Date?, requireAllMembersToBeValid As Boolean) As MediaItems
    Return GetSelfAndRelatedAsFlattened(generator, Nothing, Nothing, validForDateTimeUtc, requireAllMembersToBeValid)
  End Function

  ''' <summary>
  ''' Returns a flattened selection of MediaItems.
  ''' </summary>
  ''' <param name="generator">An initialised random number generator. When passed, this is used for the sequence selection process, unless the parent category selection has specified the inherited sequence random option</param>
  ''' <param name="stationId">An optional station id for station specific playout ignore restrictions.</param>
  ''' <param name="hourRestrictionsStationId">An optional station id to enforce overridden station playout ignore restrictions.</param>
  ''' <param name="validForDateTimeUtc">An optional date/time to use for validity checks. When set, MediaItems that are not a valid match for this date/time are ignored.</param>
  ''' <param name="requireAllMembersToBeValid">When <c>True</c>, ensures that all members of this item are valid for the designated date/time, and that the entire selection will be returned as empty if any item from this selection is invalid.</param>
  ''' <returns>A flattened list of MediaItems. If the MediaItem cannot be resolved, or is deemed not valid for Select behaviour, a null/empty sequence is returned</returns>
  ''' <remarks>This is an analogue of the server selector sequence used when making adverts runnable</remarks>
  Public Overloads Function GetSelfAndRelatedAsFlattened(generator As Random, stationId As Integer?, hourRestrictionsStationId As Integer?, validForDateTimeUtc As Date?, requireAllMembersToBeValid As Boolean) As MediaItems
    ' Every path that falls through returns this list, possibly empty. Only the early exits return
    ' Nothing.
    Dim flattenedItems = New MediaItems

    Select Case _ContentType
      Case MediaContentTypesEnum.Category
        'select all items that are valid for the designated dathetime

        If _RelatedMediaItems Is Nothing Then Return Nothing
        For Each relatedItem In _RelatedMediaItems
          Dim childFlattenedItems = relatedItem.GetSelfAndRelatedAsFlattened(generator, stationId, hourRestrictionsStationId, validForDateTimeUtc, requireAllMembersToBeValid)

          If childFlattenedItems.HasItems Then
            ' In strict mode, a child whose items have no playable content, or a child that yields
            ' nothing at all, makes the whole category Nothing.
            If requireAllMembersToBeValid Then
              If Not childFlattenedItems.Any(Function(item) item.HasPlayableContent) Then
                Return Nothing
              End If
            End If

            flattenedItems.AddRange(childFlattenedItems)
          ElseIf requireAllMembersToBeValid Then
            Return Nothing
          End If
        Next

      Case MediaContentTypesEnum.Subsequence
        'randomly pick from the contained subsequences
        If _RelatedMediaItems Is Nothing Then Return Nothing
        ' If no item is picked, the result is an empty list rather than Nothing.
        Dim randomSubsequenceItem = _RelatedMediaItems.RandomItem(generator, hourRestrictionsStationId, validForDateTimeUtc)
        If randomSubsequenceItem IsNot Nothing Then
          Dim recurseResult = randomSubsequenceItem.GetSelfAndRelatedAsFlattened(generator, stationId, hourRestrictionsStationId, validForDateTimeUtc, requireAllMembersToBeValid)
          If recurseResult IsNot Nothing Then flattenedItems.AddRange(recurseResult)
        End If

      Case MediaContentTypesEnum.MediaGroup
        'return the first valid mediagroup

        If _RelatedMediaItems Is Nothing Then Return Nothing

        If stationId Is Nothing Then
          ' With no station given, the entry whose station id is 0 is the one chosen.
          stationId = 0 'Stops the FirstOrDefault from complaining
        End If

        ' Only the first entry for this station is considered. If that entry fails the checks
        ' below, later entries are not tried and the result is empty.
        Dim firstValidMediaGroupItem = _RelatedMediaItems.FirstOrDefault(Function(m) m.RelatedMediaItemStationId = stationId)

        If firstValidMediaGroupItem Is Nothing Then Return Nothing
        ' An entry qualifies when its content state is anything but NA, or when local access was
        ' denied.
        If firstValidMediaGroupItem.ContentExists <> ContentExistsEnum.NA OrElse
           firstValidMediaGroupItem.LocalContentExists = ContentExistsEnum.PermissionsDenied Then

          ' The date check applies only when a date is given. The hour restriction applies only
          ' when a restriction station is also given.
          If validForDateTimeUtc Is Nothing OrElse (firstValidMediaGroupItem.IsValidForDateTime(validForDateTimeUtc) AndAlso
                                                    (hourRestrictionsStationId Is Nothing OrElse Not firstValidMediaGroupItem.IsHourRestricted(hourRestrictionsStationId.Value, validForDateTimeUtc))) Then

            Dim recurseResult = firstValidMediaGroupItem.GetSelfAndRelatedAsFlattened(generator, stationId, hourRestrictionsStationId, validForDateTimeUtc, requireAllMembersToBeValid)
            If recurseResult IsNot Nothing Then flattenedItems.AddRange(recurseResult)

          End If
        End If

      Case MediaContentTypesEnum.Sequence
        'return either the Categories selection, or just the first valid one
        If _RelatedMediaItems Is Nothing Then Return Nothing

        'get our sequence, from which to continue
        With _RelatedMediaItems
          Dim sequenceFound As Boolean = False
          ' The stored index is clamped into the list's range before the search starts from it.
          Dim fromIndex = ToRange(_SelectedRelatedMediaItemIndex, 0, .Count - 1)

          ' Each entry is tried at most once, wrapping past the end. With four entries and a
          ' stored index of 2, the order is 2, 3, 0, 1. An empty list never enters the loop, so
          ' the result is Nothing.
          For x = 0 To _RelatedMediaItems.Count - 1
            Dim selectedSequenceItem = .Item(fromIndex)

            If selectedSequenceItem.ContentExists <> ContentExistsEnum.NA OrElse
               selectedSequenceItem.LocalContentExists = ContentExistsEnum.PermissionsDenied Then

              If validForDateTimeUtc Is Nothing OrElse (selectedSequenceItem.IsValidForDateTime(validForDateTimeUtc) AndAlso
                                                        (hourRestrictionsStationId Is Nothing OrElse Not selectedSequenceItem.IsHourRestricted(hourRestrictionsStationId.Value, validForDateTimeUtc))) Then

                Dim recurseResult = selectedSequenceItem.GetSelfAndRelatedAsFlattened(generator, stationId, hourRestrictionsStationId, validForDateTimeUtc, requireAllMembersToBeValid)

                ' Only a Nothing result moves on to the next entry. Any other result ends the
                ' search, even an empty one.
                If recurseResult IsNot Nothing Then
                  flattenedItems.AddRange(recurseResult)
                  ' Records which entry supplied the items, so the caller can see where the search
                  ' stopped.
                  flattenedItems.SelectedListItemIndex = fromIndex
                  sequenceFound = True
                  Exit For
                End If

              End If
            End If

            fromIndex += 1
            If fromIndex >= .Count Then fromIndex = 0

          Next

          If sequenceFound = False Then Return Nothing

        End With

      ' A plain item is always included when no date is given. Otherwise it must be valid for the
      ' date and, when a restriction station is given, not hour-restricted.
      Case Else
        'Not a grouping. Include if valid
        If validForDateTimeUtc Is Nothing Then
          flattenedItems.Add(Me)
        ElseIf IsValidForDateTime(validForDateTimeUtc) Then

          If hourRestrictionsStationId IsNot Nothing Then

            If Not IsHourRestricted(hourRestrictionsStationId, validForDateTimeUtc) Then
              flattenedItems.Add(Me)
            End If

          Else

            flattenedItems.Add(Me)

          End If

        End If
    End Select

    Return flattenedItems

  End Function

#End Region

#Region "Properties"

  Public Property NowPlayingItems As List(Of MediaNowPlayingItem)
    Get
      ' Created on first read, so callers never receive Nothing.
      If _NowPlayingItems Is Nothing Then _NowPlayingItems = New List(Of MediaNowPlayingItem)
      Return _NowPlayingItems
    End Get
    Set(value As List(Of MediaNowPlayingItem))
      ' List equality is by reference, so assigning the same instance raises no notification.
      If _NowPlayingItems Is Nothing OrElse Not _NowPlayingItems.Equals(value) Then
        _NowPlayingItems = value
        NotifyPropertyChanged("NowPlayingItems")
      End If
    End Set
  End Property

  <DataMember(Name:="NowPlayingItems", EmitDefaultValue:=False, Order:=15)>
  Private Property NowPlayingItemsSerializer As List(Of MediaNowPlayingItem)
    Get
      ' An empty list is returned as Nothing so that EmitDefaultValue:=False leaves the member
      ' out. The setter bypasses change notification.
      If _NowPlayingItems Is Nothing OrElse _NowPlayingItems.Count = 0 Then
        Return Nothing
      Else
        Return _NowPlayingItems
      End If
    End Get
    Set(value As List(Of MediaNowPlayingItem))
      _NowPlayingItems = value
    End Set
  End Property

  ''' <summary>
  ''' Uses the same emptiness rule as the serializer getter, so the two agree on when the member is
  ''' written.
  ''' </summary>
  Public Overloads Function ShouldSerializeNowPlayingItems() As Boolean
    Return _NowPlayingItems IsNot Nothing AndAlso _NowPlayingItems.Count > 0
  End Function


  <DataMember(Name:="BIMId", EmitDefaultValue:=False, Order:=16)>
  Public Property BoundItemMediaId As Integer
    Get
      Return _BoundItemMediaId
    End Get
    Set(value As Integer)
      If Not _BoundItemMediaId.Equals(value) Then
        _BoundItemMediaId = value
        NotifyPropertyChanged("BoundItemMediaId")
        ' HasBoundItem depends on both bound fields, so it is re-notified whenever either one
        ' changes.
        NotifyPropertyChanged("HasBoundItem")
      End If
    End Set
  End Property

  <DataMember(Name:="BIMP", EmitDefaultValue:=False, Order:=16)>
  Public Property BoundItemPosition As BoundItemPositionEnum
    Get
      Return _BoundItemPosition
    End Get
    Set(value As BoundItemPositionEnum)
      If Not _BoundItemPosition.Equals(value) Then
        _BoundItemPosition = value
        NotifyPropertyChanged("BoundItemPosition")
        NotifyPropertyChanged("HasBoundItem")
      End If
    End Set
  End Property

  Public ReadOnly Property HasBoundItem As Boolean
    Get
      ' A bound item needs both a media id and a position. Either one being zero means there is
      ' none.
      Return _BoundItemMediaId <> 0 AndAlso CInt(_BoundItemPosition) <> 0
    End Get
  End Property

  Public Property Copyright As MediaCopyright
    Get
      Return _Copyright
    End Get
    Set(value As MediaCopyright)
      If _Copyright Is Nothing OrElse Not _Copyright.Equals(value) Then
        _Copyright = value
        NotifyPropertyChanged("Copyright")
      End If
    End Set
  End Property
  <DataMember(Name:="Copyright", EmitDefaultValue:=False)>
  Private Property CopyrightSerializer As MediaCopyright
    Get
      If _Copyright Is Nothing OrElse Not _Copyright.HasContent Then
        Return Nothing
      Else
        Return _Copyright
      End If
    End Get
    Set(value As MediaCopyright)
      _Copyright = value
    End Set
  End Property

#Region "COPYRIGHT STRUCT PROPERTY CHANGE TRACKING"

  ''' <summary>
  ''' Handles a PropertyChange event raised by the Copyright object
  ''' </summary>
  ''' <param name="sender">The Copyright object</param>
  ''' <param name="e">The event arguments</param>
  ''' <remarks>Used to allow the AppComms system to automatically synchronise the copyright changes in other ViewModels/Views</remarks>
  Private Sub _Copyright_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Copyright.PropertyChanged
    RaiseEvent CopyrightPropertyChanged(sender, e)
  End Sub

#End Region

  Public Property ImageLocations As ObservableCollection(Of MediaImage)
    Get
      If _ImageLocations Is Nothing Then _ImageLocations = New ObservableCollection(Of MediaImage)
      Return _ImageLocations
    End Get
    Set(value As ObservableCollection(Of MediaImage))
      If _ImageLocations Is Nothing OrElse Not _ImageLocations.Equals(value) Then
        _ImageLocations = value
        NotifyPropertyChanged("ImageLocations")
      End If
    End Set
  End Property

  <DataMember(Name:="ImageLocations", EmitDefaultValue:=False)>
  Private Property ImageLocationsSerializer As ObservableCollection(Of MediaImage)
    Get
      If _ImageLocations Is Nothing OrElse _ImageLocations.Count = 0 Then
        Return Nothing
      Else
        Return _ImageLocations
      End If
    End Get
    Set(value As ObservableCollection(Of MediaImage))
      _ImageLocations = value
    End Set
  End Property

  Public Overloads Function ShouldSerializeImageLocations() As Boolean
    Return _ImageLocations IsNot Nothing AndAlso _ImageLocations.Count > 0
  End Function

  ''' <summary>
  ''' The values are copied into a new collection, so later changes to the caller's list are not
  ''' reflected. Nothing gives an empty collection.
  ''' </summary>
  Public Sub SetImageLocations(value As List(Of MediaImage))

    If value Is Nothing Then
      ImageLocations = New ObservableCollection(Of MediaImage)
    Else
      ImageLocations = New ObservableCollection(Of MediaImage)(value)
    End If

  End Sub

  Public ReadOnly Property TemporaryImageFiles As List(Of String)
    Get
      If _TemporaryImageFiles Is Nothing Then _TemporaryImageFiles = New List(Of String)
      Return _TemporaryImageFiles
    End Get
  End Property

  <DataMember(EmitDefaultValue:=False)>
  Public Property FirstReleaseYear As Short?
    Get
      Return _FirstReleaseYear
    End Get
    Set(value As Short?)
      If Not _FirstReleaseYear.Equals(value) Then
        _FirstReleaseYear = value
        NotifyPropertyChanged("FirstReleaseYear")
      End If
    End Set
  End Property

  Public Property CustomFields As Dictionary(Of Integer, String)
    Get
      Return _CustomFields
    End Get
    Set(value As Dictionary(Of Integer, String))
      If _CustomFields Is Nothing OrElse Not _CustomFields.Equals(value) Then
        _CustomFields = value
        NotifyPropertyChanged("CustomFields")
      End If
    End Set
  End Property
  <DataMember(Name:="CustomFields", EmitDefaultValue:=False, Order:=13)>
  Private Property CustomFieldsSerializer As Dictionary(Of Integer, String)
    Get
      ' Shares ShouldSerializeCustomFields, so an empty dictionary is written as absent.
      If Not ShouldSerializeCustomFields() Then
        Return Nothing
      Else
        Return _CustomFields
      End If
    End Get
    Set(value As Dictionary(Of Integer, String))
      _CustomFields = value
    End Set
  End Property

  Public Overloads Function ShouldSerializeCustomFields() As Boolean
    Return _CustomFields IsNot Nothing AndAlso _CustomFields.Count > 0
  End Function


#End Region

#Region "Functions"

  Public Function ProcessTags(tagString As String) As String
    Dim copyright As String = _ItemTitle
    Dim primaryArtist As String = ""

    If _Artists.Count > 0 Then primaryArtist = _Artists.First.ArtistName
    Dim performer As String = primaryArtist

    If _Copyright IsNot Nothing Then
      With _Copyright
        ' The > "" test is false for both empty strings and Nothing, so only a real value
        ' overrides the fallback.
        If .CopyrightTitle > "" Then copyright = .CopyrightTitle
        If .Performer > "" Then performer = .Performer
      End With
    End If

    ' Matching ignores case and replaces every occurrence. Values are URL-encoded, so angle
    ' brackets inside a value are encoded and cannot form a tag for a later replacement to expand.
    tagString = Replace(tagString, "<ITEMTITLE>", System.Net.WebUtility.UrlEncode(_ItemTitle), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<ALBUMTITLE>", System.Net.WebUtility.UrlEncode(_AlbumTitle), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<ARTIST>", System.Net.WebUtility.UrlEncode(primaryArtist), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<ARTISTNAME>", System.Net.WebUtility.UrlEncode(primaryArtist), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<PERFORMER>", System.Net.WebUtility.UrlEncode(performer), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<COPYRIGHT>", System.Net.WebUtility.UrlEncode(copyright), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<MUSICTITLE>", System.Net.WebUtility.UrlEncode(copyright), 1, -1, vbTextCompare)
    tagString = Replace(tagString, "<PRODUCTTITLE>", System.Net.WebUtility.UrlEncode(copyright), 1, -1, vbTextCompare)
    Return tagString
  End Function

#End Region

End Class
