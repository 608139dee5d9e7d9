' Handles searching the media library: deciding when a basic search may run, holding the current
' results, rerunning a search with the same parameters, and building attribute filters. Search
' state lives in SearchMediaParams and the current results in _FilteredDisplayItems. Events from
' the results collection raise property notifications and re-evaluate command availability.
' SearchSimilarMedia rewrites SearchMediaParams from the selected result and then calls
' SearchMediaAsync. UpdateSearchParamsFromAttributes turns the view model's category and attribute
' selections into grouped ItemAttribute lists on a SearchMediaParams instance.
Imports System.ComponentModel
Imports System.Windows

Imports GaldeLio.Common6.Localization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

Partial Public Class MediaLibraryViewModel
  Implements INotifyPropertyChanged

#Region "BasicSearch"

  ''' <summary>
  ''' Can-execute check for the basic search. It returns False in any of these cases: the view model
  ''' is busy, there is no database, no item type is ticked, no search field is ticked, or the
  ''' advanced media id range fails validation.
  ''' </summary>
  Private Function CanSearchMedia() As Boolean
    'Can not search anything while the ViewModel is Busy
    If _IsBusy Then Return False

    'Can not search if there is no Database
    If MyriadDatabaseBasic Is Nothing Then Return False

    ' Each group is an And of negated flags, so it rejects only when every flag in the group is
    ' off; for example, SearchItemTypeAdverts alone being True is enough to pass the first group.
    With SearchMediaParams
      'Can not search if no Item types are selected
      If ((Not .SearchItemTypeLinks) And
        (Not .SearchItemTypeSongs) And
        (Not .SearchItemTypeOthers) And
        (Not .SearchItemTypeAdverts)) Then
        Return False
      End If

      'Can not search if no search fields are selected
      If ((Not .SearchTitles) And
        (Not .SearchArtists) And
        (Not .SearchItemDescription) And
        (Not .BasicSearchAlbumTitle)) Then
        Return False
      End If

      ' The advanced id bounds are validated only when both override ids are zero and
      ' SearchMediaIdAdvanced is on. If either override id is non-zero, the advanced bounds are
      ' not checked here. Each bound is tested on its own; first and last are never compared with
      ' each other.
      If .OverrideFirstMediaId = 0 And .OverrideLastMediaId = 0 And .SearchMediaIdAdvanced Then
        If Not MyriadDatabaseBasic.IsMediaIdValid(.FirstMediaIdAdvanced) Then
          Return False
        End If

        If Not MyriadDatabaseBasic.IsMediaIdValid(.LastMediaIdAdvanced) Then
          Return False
        End If
      End If
    End With

    ' Reached only when every gate above has passed.
    Return True
  End Function

#End Region

#Region "SearchResults"

  ''' <summary>
  ''' Runs on every add, remove or reset of the current results collection. HasFilteredDisplayItems
  ''' and FilteredItemCount are computed and have no setters, so bindings only re-read them when
  ''' these names are raised.
  ''' </summary>
  Private Sub _FilteredDisplayItems_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _FilteredDisplayItems.CollectionChanged
    NotifyPropertyChanged("HasFilteredDisplayItems")
    NotifyPropertyChanged("FilteredItemCount")
  End Sub

  ''' <summary>
  ''' Declared WithEvents, so assigning a new instance moves both Handles subscriptions
  ''' (CollectionChanged and SelectedMediaItemChangedEvent) to the new collection.
  ''' </summary>
  Private WithEvents _FilteredDisplayItems As MediaItemsViewModel
  Public Property FilteredDisplayItems As MediaItemsViewModel
    Get
      Return _FilteredDisplayItems
    End Get
    Set(value As MediaItemsViewModel)
      ' The collection is replaced when there is none yet or when Equals reports a different
      ' value. A Nothing value becomes an empty MediaItemsViewModel, so after any set the field
      ' holds an instance. The outgoing collection is disposed before replacement, so a collection
      ' passed in earlier should not be reused once it has been replaced.
      If _FilteredDisplayItems Is Nothing OrElse Not _FilteredDisplayItems.Equals(value) Then
        If value Is Nothing Then value = New MediaItemsViewModel
        If _FilteredDisplayItems IsNot Nothing Then _FilteredDisplayItems.Dispose()
        _FilteredDisplayItems = value
        NotifyPropertyChanged("FilteredDisplayItems")
        NotifyPropertyChanged("HasFilteredDisplayItems")
        NotifyPropertyChanged("FilteredItemCount")
      End If
    End Set
  End Property

#Region "LimitedResults"

  ''' <summary>
  ''' Reads the count through the property; bindings are told to re-read it by the collection
  ''' handler and by the setter.
  ''' </summary>
  Public ReadOnly Property FilteredItemCount As Integer
    Get
      Return FilteredDisplayItems.Count
    End Get
  End Property

  ''' <summary>
  ''' Unlike FilteredItemCount, this guards the field against Nothing and returns False when there
  ''' is no collection or it is empty.
  ''' </summary>
  Public ReadOnly Property HasFilteredDisplayItems As Boolean
    Get
      Return _FilteredDisplayItems IsNot Nothing AndAlso _FilteredDisplayItems.Any
    End Get
  End Property

  ''' <summary>
  ''' Only a positive value counts as a limit: 500 makes HasLimitedSearchResults True, while 0 or
  ''' any negative number makes it False.
  ''' </summary>
  Private _NumberOfResultsLimitedTo As Integer

  Public Property NumberOfResultsLimitedTo As Integer
    Get
      Return _NumberOfResultsLimitedTo
    End Get
    Set(value As Integer)
      ' HasLimitedSearchResults is derived from this field, so it is announced together with it.
      If Not _NumberOfResultsLimitedTo.Equals(value) Then
        _NumberOfResultsLimitedTo = value
        NotifyPropertyChanged("NumberOfResultsLimitedTo")
        NotifyPropertyChanged("HasLimitedSearchResults")
      End If
    End Set
  End Property

  Public ReadOnly Property HasLimitedSearchResults As Boolean
    Get
      Return _NumberOfResultsLimitedTo > 0
    End Get
  End Property

#End Region

#Region "SelectedMediaItem"

  ''' <summary>
  ''' Forwards a selection change from the results collection, with this view model as the sender.
  ''' </summary>
  Public Delegate Sub SelectedMediaItemChangedEventEventHandler(sender As MediaLibraryViewModel, selectedItem As MediaItemViewModel)
  Public Event SelectedMediaItemChangedEvent As SelectedMediaItemChangedEventEventHandler

  ''' <summary>
  ''' CanSearchSimilarMedia reads the selected item, so all delegate command can-execute states are
  ''' refreshed first. The event is then relayed to this view model's listeners.
  ''' </summary>
  Private Sub _SearchResultsMediaItemsViewModel_SelectedMediaItemChanged(sender As MediaItemsViewModel, selectedItem As MediaItemViewModel) Handles _FilteredDisplayItems.SelectedMediaItemChangedEvent
    HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
    RaiseEvent SelectedMediaItemChangedEvent(Me, selectedItem)
  End Sub

#End Region

#End Region

#Region "SearchSimilar"

  ''' <summary>
  ''' The parameter is a nullable enum. Both the can-execute check and the execute method return
  ''' False or exit when it has no value.
  ''' </summary>
  Private _SearchSimilarCommand As DelegateCommand(Of MediaSimilarViewSearchTypeEnum?)
  Public Property SearchSimilarCommand As DelegateCommand(Of MediaSimilarViewSearchTypeEnum?)
    Get
      Return _SearchSimilarCommand
    End Get
    Set(value As DelegateCommand(Of MediaSimilarViewSearchTypeEnum?))
      _SearchSimilarCommand = value
    End Set
  End Property

  ''' <summary>
  ''' Requires a results collection, a search type and a selected item. The text-based types also
  ''' need the matching field to be non-blank: an ItemTitle of "  " disables SimilarTitle.
  ''' SimilarLength only needs a selection, and unknown enum values are refused.
  ''' </summary>
  Private Function CanSearchSimilarMedia(searchType As MediaSimilarViewSearchTypeEnum?) As Boolean
    If _FilteredDisplayItems Is Nothing Then
      Return False
    End If

    If Not searchType.HasValue Then
      Return False
    End If

    Dim selectedItem = _FilteredDisplayItems.SelectedItem
    If selectedItem Is Nothing Then
      Return False
    End If

    Select Case searchType.Value
      Case MediaSimilarViewSearchTypeEnum.SimilarTitle
        Return Not String.IsNullOrWhiteSpace(selectedItem.ItemTitle)
      Case MediaSimilarViewSearchTypeEnum.SimilarArtist
        Return Not String.IsNullOrWhiteSpace(selectedItem.ItemSubTitle)
      Case MediaSimilarViewSearchTypeEnum.SimilarDescription
        Return Not String.IsNullOrWhiteSpace(selectedItem.ItemDescription)
      Case MediaSimilarViewSearchTypeEnum.SimilarAlbum
        Return Not String.IsNullOrWhiteSpace(selectedItem.AlbumTitle)
      Case MediaSimilarViewSearchTypeEnum.SimilarLength
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Repeats the null guards of CanSearchSimilarMedia, because a DelegateCommand's Execute does not
  ''' consult CanExecute.
  ''' </summary>
  Private Sub SearchSimilarMedia(searchType As MediaSimilarViewSearchTypeEnum?)
    If Not searchType.HasValue Then Exit Sub
    If _FilteredDisplayItems Is Nothing Then Exit Sub

    Dim selectedItem = _FilteredDisplayItems.SelectedItem
    If selectedItem Is Nothing Then Exit Sub

    ' Each text case copies one field of the selected item into BasicSearchText, resets the media
    ' ids and filters, and then leaves only the matching search field enabled. The field flags are
    ' written after the two reset commands, so the resets cannot override them.
    With SearchMediaParams
      Select Case searchType.Value
        Case MediaSimilarViewSearchTypeEnum.SimilarTitle
          .BasicSearchText = selectedItem.ItemTitle
          ResetMediaIdsCommand.Execute()
          .ResetFiltersCommand.Execute()
          .SearchTitles = True
          .SearchArtists = False
          .SearchItemDescription = False
          .SearchAlbumTitle = False

        Case MediaSimilarViewSearchTypeEnum.SimilarArtist
          .BasicSearchText = selectedItem.ItemSubTitle
          ResetMediaIdsCommand.Execute()
          .ResetFiltersCommand.Execute()
          .SearchTitles = False
          .SearchArtists = True
          .SearchItemDescription = False
          .SearchAlbumTitle = False
          .UseSearchDurationRange = False

        Case MediaSimilarViewSearchTypeEnum.SimilarAlbum
          .BasicSearchText = selectedItem.AlbumTitle
          ResetMediaIdsCommand.Execute()
          .ResetFiltersCommand.Execute()
          .SearchTitles = False
          .SearchArtists = False
          .SearchAlbumTitle = True
          .SearchItemDescription = False
          .UseSearchDurationRange = False

        Case MediaSimilarViewSearchTypeEnum.SimilarDescription
          ' ItemDescription may be Nothing; it is coalesced to an empty string here, whereas the
          ' other text cases copy their field as is.
          .BasicSearchText = If(selectedItem.ItemDescription, "")
          ResetMediaIdsCommand.Execute()
          .ResetFiltersCommand.Execute()
          .SearchTitles = False
          .SearchArtists = False
          .SearchItemDescription = True
          .SearchAlbumTitle = False
          .UseSearchDurationRange = False

        ' Clears the text and searches by duration instead. SearchDuration is the selected item's
        ' Extro clamped at zero, so an Extro of minus two seconds becomes zero.
        ' SearchDurationTimeRange is set on this view model, not on the params, even though it
        ' sits inside the With block.
        Case MediaSimilarViewSearchTypeEnum.SimilarLength
          .BasicSearchText = ""
          ResetMediaIdsCommand.Execute()
          .ResetFiltersCommand.Execute()
          .SearchDuration = Max(selectedItem.Extro, TimeSpan.Zero)
          SearchDurationTimeRange = SearchDurationRangesEnum.TenSeconds
          .UseSearchDurationRange = True

        ' An unhandled type leaves the parameters untouched and starts no search.
        Case Else
          Exit Sub
      End Select

      ' Reached only for the five handled types, after the parameters have been rewritten.
      SearchMediaAsync()
    End With
  End Sub

#End Region

#Region "ClearSearch"

  Private _ClearSearchCommand As DelegateCommand
  Public ReadOnly Property ClearSearchCommand As DelegateCommand
    Get
      Return _ClearSearchCommand
    End Get
  End Property

  ''' <summary>
  ''' Builds a new parameter object rather than resetting fields, and assigning the property
  ''' replaces the whole object. The item type filter is off, the type is preset to Song, and
  ''' AdvancedMode is True, so a following RefreshDisplay routes to AdvancedSearchCommand.
  ''' </summary>
  Private Sub ClearSearch()
    Dim newSearchParams As New SearchMediaParams With {.UseItemType = False, .ItemType = MediaItemTypes.Song}
    newSearchParams.AdvancedMode = True
    SearchMediaParams = newSearchParams
  End Sub

#End Region

#Region "RefreshSearchResults"

  Private _RefreshDisplayCommand As DelegateCommand
  Public ReadOnly Property RefreshDisplayCommand As DelegateCommand
    Get
      Return _RefreshDisplayCommand
    End Get
  End Property

  ''' <summary>
  ''' Always enabled; RefreshDisplay itself handles missing parameters.
  ''' </summary>
  Private Function CanRefreshDisplay() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Reruns whichever search mode is current. The advanced path executes directly, while the basic
  ''' path first asks CanExecute, so a busy view model or a missing database silently skips the
  ''' basic rerun.
  ''' </summary>
  Private Sub RefreshDisplay()
    If SearchMediaParams Is Nothing Then Exit Sub

    If SearchMediaParams.AdvancedMode Then
      AdvancedSearchCommand.Execute()
    Else
      If SearchMediaCommand.CanExecute() Then SearchMediaCommand.Execute()
    End If
  End Sub

#End Region

  ''' <summary>
  ''' RefreshDisplay uses this command when the parameters are in advanced mode; the property
  ''' exposes only a getter.
  ''' </summary>
  Private _AdvancedSearchCommand As DelegateCommand
  Public ReadOnly Property AdvancedSearchCommand As DelegateCommand
    Get
      Return _AdvancedSearchCommand
    End Get
  End Property

#Region "IsBusy"


#End Region

  ''' <summary>
  ''' Sets up the search params based on Attributes selected
  ''' </summary>
  ''' <param name="params">The search parameter holder</param>
  Public Sub UpdateSearchParamsFromAttributes(params As SearchMediaParams)

    ' Nothing leaves everything unchanged. If UseItemType is False, AlternativeAttributes is also
    ' left as it was.
    If params Is Nothing Then Exit Sub

    ' Builds a list of groups, where each group holds one kind of attribute. Empty groups are
    ' never added. When no group results, AlternativeAttributes is set to Nothing instead of an
    ' empty list.
    With params
      'Media Category
      If .UseItemType Then
        'Get a list of all the attributes
        Dim attributes As New List(Of List(Of ItemAttribute))

        ' The category group comes from the selection list that matches ItemType. Awdio and Wideo
        ' have no case body, so they add no category group.
        If .UseCategory Then
          Select Case .ItemType
            Case MediaItemTypes.Awdio
            Case MediaItemTypes.Wideo
            Case MediaItemTypes.Song
              Dim songAttributes As New List(Of ItemAttribute)
              For Each attribute In SelectedSongCategories
                ' Each entry pairs the attributes station id with the kind, a 0 and the selected
                ' number. For example, selected song categories 3 and 7 give one group of two
                ' MediaTypes attributes.
                songAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.MediaTypes, 0, attribute.AttributeNumber))
              Next
              If songAttributes.Any Then attributes.Add(songAttributes)
            Case MediaItemTypes.Link
              Dim linkAttributes As New List(Of ItemAttribute)
              For Each attribute In SelectedLinkCategories
                linkAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.MediaTypes, 0, attribute.AttributeNumber))
              Next
              If linkAttributes.Any Then attributes.Add(linkAttributes)
            Case MediaItemTypes.Advert
              Dim advertAttributes As New List(Of ItemAttribute)
              For Each attribute In SelectedAdvertCategories
                advertAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.MediaTypes, 0, attribute.AttributeNumber))
              Next
              If advertAttributes.Any Then attributes.Add(advertAttributes)
            Case MediaItemTypes.News
              Dim newsMediaAttributes As New List(Of ItemAttribute)
              For Each attribute In SelectedNewsMediaCategories
                newsMediaAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.MediaTypes, 0, attribute.AttributeNumber))
              Next
              If newsMediaAttributes.Any Then attributes.Add(newsMediaAttributes)
            Case Else
              'Do nothing
          End Select
        End If

        'Other Attributes
        If TypeAttributes IsNot Nothing AndAlso TypeAttributes.UseAttribute Then
          ' The eight blocks after this one repeat the same shape with a different attribute kind,
          ' each filtered by the current ItemType. Groups are appended in code order: categories,
          ' types, genders, eras, energy, tempo, texture, mood, burnout, tags.
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each type In TypeAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Types, 0, type))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If GenderAttributes IsNot Nothing AndAlso GenderAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each gender In GenderAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Genders, 0, gender))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If EraAttributes IsNot Nothing AndAlso EraAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each era In EraAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Eras, 0, era))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If EnergyAttributes IsNot Nothing AndAlso EnergyAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each attribute In EnergyAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Energy, 0, attribute))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If TempoAttributes IsNot Nothing AndAlso TempoAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each attribute In TempoAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tempo, 0, attribute))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If TextureAttributes IsNot Nothing AndAlso TextureAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each attribute In TextureAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Texture, 0, attribute))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If MoodAttributes IsNot Nothing AndAlso MoodAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each attribute In MoodAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Mood, 0, attribute))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If BurnoutAttributes IsNot Nothing AndAlso BurnoutAttributes.UseAttribute Then
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each attribute In BurnoutAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Burnout, 0, attribute))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Other Attributes
        If TagAttributes IsNot Nothing AndAlso TagAttributes.UseAttribute Then
          ' Tags form the last group. For example, with only categories and tags selected, the
          ' list holds two groups: MediaTypes first, then Tags.
          Dim attributeList As New List(Of ItemAttribute)
          'Add attributes to the search
          For Each tag In TagAttributes.GetSelectedAttributes(.ItemType)
            attributeList.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tags, 0, tag))
          Next
          If attributeList.Any Then attributes.Add(attributeList)
        End If

        'Setup the search
        If attributes.Any Then
          .AlternativeAttributes = attributes
        Else
          .AlternativeAttributes = Nothing
        End If

      End If
    End With

  End Sub

End Class
