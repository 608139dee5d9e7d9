' Holds the filter and search state that the media library view binds to. It covers per-item-type
' category lists and their selected categories, the attribute filter sets for each attribute
' group, custom fields, the two filter trees, the selected filters, the current search parameters
' and the content types that can be searched. Category lists are built lazily from the station's
' attributes and cached per item type, and building a list also seeds the default selection for
' that type. Setting SearchMediaParams stamps station identifiers onto the new parameters, fills
' in their attribute list and adjusts the content type to the database's playout mode, then raises
' notifications for the dependent properties. Later changes inside the parameters are relayed
' through their PropertyChanged handler. Most setters store and notify only when the value
' actually changes.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Image
Imports GaldeLio.Common6.Services
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports Prism.Commands
Imports GaldeLio.Common6.UI.EnumerationExtension
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadDatabaseCore6.UI.ViewModels.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data
Imports GaldeLio.MyriadPublicData.Core.Records

Partial Public Class MediaLibraryViewModel
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Returns the cached category list for the item type and builds it on the first request. The
    ''' list holds the attributes visible for that type, sorted by description when the database
    ''' settings ask for alphabetical order and by attribute number otherwise, with the held
    ''' attribute placed first. While _AllAttributes is unset it returns Nothing and caches nothing,
    ''' so a later call can build the list once attributes are loaded.
    ''' </summary>
    Private Function GetCategoriesByItemType(itemType As MediaItemTypes) As ObservableCollection(Of StationAttribute)

        ' The cache is created on demand, so a Nothing cache behaves like an empty one and every
        ' type's list is built afresh.
        If _CategoriesByItemType Is Nothing Then
            _CategoriesByItemType = New Dictionary(Of MediaItemTypes, ObservableCollection(Of StationAttribute))
        End If

        If _CategoriesByItemType.ContainsKey(itemType) Then
            Return _CategoriesByItemType(itemType)
        End If

        If _AllAttributes Is Nothing Then Return Nothing

        ' Both sort keys are typed as Object so that a single Order By can switch between the text
        ' description and the numeric attribute number according to the setting.
        Dim result = New ObservableCollection(Of StationAttribute)(From attr In _AllAttributes
                                                                   Where CheckAttributePlayoutTypeVisibility(attr, itemType)
                                                                   Order By If(_MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically, attr.Description, CType(attr.AttributeNumber, Object)))

        Dim heldAttribute = MediaEngCoreShared.GetHeldAttribute(_AttributesStationId, itemType)

        ' The held attribute always sits at index 0, ahead of the sorted attributes, whatever the
        ' sort setting.
        result.Insert(0, heldAttribute)

        ' The list is cached before the selection below is made, so the default selection is
        ' applied only the first time a type's list is built.
        _CategoriesByItemType.Add(itemType, result)

        ' Seeds the matching selection with one category at index Math.Min(Count, 2) - 1. With at
        ' least two entries this picks index 1, the first sorted attribute after the held one;
        ' with only the held attribute it falls back to index 0. For example, Count 7 gives index
        ' 1 and Count 1 gives index 0. Any exception here is swallowed so the list is still
        ' returned.
        Try
            Select Case itemType
                Case = MediaItemTypes.Song
                    ' Going through the property setter clears the previous selection collection
                    ' and raises the change notification.
                    SelectedSongCategories = New ObservableCollection(Of StationAttribute) From {result(Math.Min(result.Count, 2) - 1)}
                Case = MediaItemTypes.Link
                    SelectedLinkCategories = New ObservableCollection(Of StationAttribute) From {result(Math.Min(result.Count, 2) - 1)}
                Case = MediaItemTypes.Advert
                    SelectedAdvertCategories = New ObservableCollection(Of StationAttribute) From {result(Math.Min(result.Count, 2) - 1)}
                Case = MediaItemTypes.MyriadTrafficSimulationNewsMedia
                    SelectedNewsMediaCategories = New ObservableCollection(Of StationAttribute) From {result(Math.Min(result.Count, 2) - 1)}
                ' Other item types get a category list but no default selection.
                Case Else
                    Exit Select
            End Select
        Catch ex As Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Category list for songs; the first read may also replace SelectedSongCategories with the
    ''' default selection.
    ''' </summary>
    Public ReadOnly Property SongCategories As ObservableCollection(Of StationAttribute)
        Get
            Return GetCategoriesByItemType(MediaItemTypes.Song)
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so collection-change handlers can be attached to whichever instance is
    ''' current through Handles clauses.
    ''' </summary>
    Private WithEvents _SelectedSongCategories As ObservableCollection(Of StationAttribute)

    ''' <summary>
    ''' The getter never returns Nothing, because an empty collection is created on first read.
    ''' </summary>
    Public Property SelectedSongCategories As ObservableCollection(Of StationAttribute)
        Get
            If _SelectedSongCategories Is Nothing Then
                _SelectedSongCategories = New ObservableCollection(Of StationAttribute)
            End If
            Return _SelectedSongCategories
        End Get
        Set(value As ObservableCollection(Of StationAttribute))
            ' ObservableCollection does not override Equals, so this is a reference comparison.
            ' Assigning the same instance does nothing, while any other instance replaces it, even
            ' one with identical contents.
            If _SelectedSongCategories Is Nothing OrElse Not _SelectedSongCategories.Equals(value) Then
                If Not _SelectedSongCategories Is Nothing Then
                    ' The outgoing collection is emptied before being replaced, so any other
                    ' holder of that instance sees it cleared.
                    _SelectedSongCategories.Clear()
                End If
                _SelectedSongCategories = value
                NotifyPropertyChanged("SelectedSongCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link categories, built and seeded the same way as song categories.
    ''' </summary>
    Public ReadOnly Property LinkCategories As ObservableCollection(Of StationAttribute)
        Get
            Return GetCategoriesByItemType(MediaItemTypes.Link)
        End Get
    End Property

    Private WithEvents _SelectedLinkCategories As ObservableCollection(Of StationAttribute)

    ''' <summary>
    ''' Follows the same lazy-create and clear-then-replace rules as SelectedSongCategories.
    ''' </summary>
    Public Property SelectedLinkCategories As ObservableCollection(Of StationAttribute)
        Get
            If _SelectedLinkCategories Is Nothing Then
                _SelectedLinkCategories = New ObservableCollection(Of StationAttribute)
            End If
            Return _SelectedLinkCategories
        End Get
        Set(value As ObservableCollection(Of StationAttribute))
            If _SelectedLinkCategories Is Nothing OrElse Not _SelectedLinkCategories.Equals(value) Then
                If Not _SelectedLinkCategories Is Nothing Then
                    _SelectedLinkCategories.Clear()
                End If
                _SelectedLinkCategories = value
                NotifyPropertyChanged("SelectedLinkCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Advert categories, built and seeded the same way as song categories.
    ''' </summary>
    Public ReadOnly Property AdvertCategories As ObservableCollection(Of StationAttribute)
        Get
            Return GetCategoriesByItemType(MediaItemTypes.Advert)
        End Get
    End Property

    Private WithEvents _SelectedAdvertCategories As ObservableCollection(Of StationAttribute)

    ''' <summary>
    ''' Same rules as SelectedSongCategories: it never returns Nothing, and replacing it empties the
    ''' previous instance.
    ''' </summary>
    Public Property SelectedAdvertCategories As ObservableCollection(Of StationAttribute)
        Get
            If _SelectedAdvertCategories Is Nothing Then
                _SelectedAdvertCategories = New ObservableCollection(Of StationAttribute)
            End If
            Return _SelectedAdvertCategories
        End Get
        Set(value As ObservableCollection(Of StationAttribute))
            If _SelectedAdvertCategories Is Nothing OrElse Not _SelectedAdvertCategories.Equals(value) Then
                If Not _SelectedAdvertCategories Is Nothing Then
                    _SelectedAdvertCategories.Clear()
                End If
                _SelectedAdvertCategories = value
                NotifyPropertyChanged("SelectedAdvertCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' News media categories are keyed by the MyriadTrafficSimulationNewsMedia item type.
    ''' </summary>
    Public ReadOnly Property NewsMediaCategories As ObservableCollection(Of StationAttribute)
        Get
            Return GetCategoriesByItemType(MediaItemTypes.MyriadTrafficSimulationNewsMedia)
        End Get
    End Property

    Private WithEvents _SelectedNewsMediaCategories As ObservableCollection(Of StationAttribute)

    ''' <summary>
    ''' Same rules as the other selected-category properties; it is seeded when NewsMediaCategories
    ''' is first built.
    ''' </summary>
    Public Property SelectedNewsMediaCategories As ObservableCollection(Of StationAttribute)
        Get
            If _SelectedNewsMediaCategories Is Nothing Then
                _SelectedNewsMediaCategories = New ObservableCollection(Of StationAttribute)
            End If
            Return _SelectedNewsMediaCategories
        End Get
        Set(value As ObservableCollection(Of StationAttribute))
            If _SelectedNewsMediaCategories Is Nothing OrElse Not _SelectedNewsMediaCategories.Equals(value) Then
                If Not _SelectedNewsMediaCategories Is Nothing Then
                    _SelectedNewsMediaCategories.Clear()
                End If
                _SelectedNewsMediaCategories = value
                NotifyPropertyChanged("SelectedNewsMediaCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filter set for the type attribute group. Like the other group properties below, its setter
    ''' stores and notifies only on change.
    ''' </summary>
    Private _TypeAttributes As SearchMediaParamsAttribute

    Public Property TypeAttributes As SearchMediaParamsAttribute
        Get
            Return _TypeAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            ' While the field is Nothing the assignment always happens and notifies, even when the
            ' new value is also Nothing.
            If _TypeAttributes Is Nothing OrElse Not _TypeAttributes.Equals(value) Then
                _TypeAttributes = value
                NotifyPropertyChanged("TypeAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filter set for the gender group; same change rules as TypeAttributes.
    ''' </summary>
    Private _GenderAttributes As SearchMediaParamsAttribute

    Public Property GenderAttributes As SearchMediaParamsAttribute
        Get
            Return _GenderAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _GenderAttributes Is Nothing OrElse Not _GenderAttributes.Equals(value) Then
                _GenderAttributes = value
                NotifyPropertyChanged("GenderAttributes")
            End If
        End Set
    End Property

    Private _EraAttributes As SearchMediaParamsAttribute

    Public Property EraAttributes As SearchMediaParamsAttribute
        Get
            Return _EraAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _EraAttributes Is Nothing OrElse Not _EraAttributes.Equals(value) Then
                _EraAttributes = value
                NotifyPropertyChanged("EraAttributes")
            End If
        End Set
    End Property

    Private _TagAttributes As SearchMediaParamsAttribute

    Public Property TagAttributes As SearchMediaParamsAttribute
        Get
            Return _TagAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _TagAttributes Is Nothing OrElse Not _TagAttributes.Equals(value) Then
                _TagAttributes = value
                NotifyPropertyChanged("TagAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The energy, tempo, texture, mood and burnout groups follow the same pattern, each with its
    ''' own notification name.
    ''' </summary>
    Private _EnergyAttributes As SearchMediaParamsAttribute

    Public Property EnergyAttributes As SearchMediaParamsAttribute
        Get
            Return _EnergyAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _EnergyAttributes Is Nothing OrElse Not _EnergyAttributes.Equals(value) Then
                _EnergyAttributes = value
                NotifyPropertyChanged("EnergyAttributes")
            End If
        End Set
    End Property

    Private _TempoAttributes As SearchMediaParamsAttribute

    Public Property TempoAttributes As SearchMediaParamsAttribute
        Get
            Return _TempoAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _TempoAttributes Is Nothing OrElse Not _TempoAttributes.Equals(value) Then
                _TempoAttributes = value
                NotifyPropertyChanged("TempoAttributes")
            End If
        End Set
    End Property

    Private _TextureAttributes As SearchMediaParamsAttribute

    Public Property TextureAttributes As SearchMediaParamsAttribute
        Get
            Return _TextureAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _TextureAttributes Is Nothing OrElse Not _TextureAttributes.Equals(value) Then
                _TextureAttributes = value
                NotifyPropertyChanged("TextureAttributes")
            End If
        End Set
    End Property

    Private _MoodAttributes As SearchMediaParamsAttribute

    Public Property MoodAttributes As SearchMediaParamsAttribute
        Get
            Return _MoodAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _MoodAttributes Is Nothing OrElse Not _MoodAttributes.Equals(value) Then
                _MoodAttributes = value
                NotifyPropertyChanged("MoodAttributes")
            End If
        End Set
    End Property

    Private _BurnoutAttributes As SearchMediaParamsAttribute

    Public Property BurnoutAttributes As SearchMediaParamsAttribute
        Get
            Return _BurnoutAttributes
        End Get
        Set(value As SearchMediaParamsAttribute)
            If _BurnoutAttributes Is Nothing OrElse Not _BurnoutAttributes.Equals(value) Then
                _BurnoutAttributes = value
                NotifyPropertyChanged("BurnoutAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' False both when the list is Nothing and when it is empty.
    ''' </summary>
    Public ReadOnly Property HasCustomFields As Boolean
        Get
            Return Not _CustomFields Is Nothing AndAlso
                   _CustomFields.Any()
        End Get
    End Property

    Private _CustomFields As List(Of MassChangeCustomField)

    Public Property CustomFields As List(Of MassChangeCustomField)
        Get
            Return _CustomFields
        End Get
        Set(value As List(Of MassChangeCustomField))
            If _CustomFields Is Nothing OrElse Not _CustomFields.Equals(value) Then
                _CustomFields = value
                NotifyPropertyChanged("CustomFields")
                ' HasCustomFields is derived from this list, so its notification is raised here as
                ' well.
                NotifyPropertyChanged("HasCustomFields")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tree of all items; it is assigned only at construction, so bindings never need a change
    ''' notification for it.
    ''' </summary>
    Private ReadOnly _AllItemsTree As FilterTreeRoot

    Public ReadOnly Property AllItemsTree As FilterTreeRoot
        Get
            Return _AllItemsTree
        End Get
    End Property

    Private _AllItemsTreeIsExpanded As Boolean

    Public Property AllItemsTreeIsExpanded As Boolean
        Get
            Return _AllItemsTreeIsExpanded
        End Get
        Set(value As Boolean)
            If Not _AllItemsTreeIsExpanded.Equals(value) Then
                _AllItemsTreeIsExpanded = value
                ' Pushes the new state onto each top-level item of AllItemsTree, so toggling this
                ' expands or collapses them together.
                For Each item In AllItemsTree.Items
                    item.IsExpanded = _AllItemsTreeIsExpanded
                Next
                NotifyPropertyChanged("AllItemsTreeIsExpanded")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tree for search results, also fixed at construction.
    ''' </summary>
    Private ReadOnly _SearchResultsTree As FilterTreeRoot

    Public ReadOnly Property SearchResultsTree As FilterTreeRoot
        Get
            Return _SearchResultsTree
        End Get
    End Property

    Private ReadOnly _ReloadDatabaseInformationCommand As DelegateCommand

    Public ReadOnly Property ReloadDatabaseInformationCommand As DelegateCommand
        Get
            Return _ReloadDatabaseInformationCommand
        End Get
    End Property

    ''' <summary>
    ''' Reload is possible only once MyriadDatabaseBasic has been set.
    ''' </summary>
    Private Function CanReloadDatabaseInformation() As Boolean
        Return Not MyriadDatabaseBasic Is Nothing
    End Function

    ''' <summary>
    ''' Single selection that is mirrored into SelectedFilters whenever it changes.
    ''' </summary>
    Private _SelectedFilter As Object
    Public Property SelectedFilter As Object
        Get
            Return _SelectedFilter
        End Get
        Set(value As Object)
            If _SelectedFilter Is Nothing OrElse Not _SelectedFilter.Equals(value) Then
                _SelectedFilter = value
                NotifyPropertyChanged("SelectedFilter")

                ' A fresh collection is built each time, so the SelectedFilters setter sees a new
                ' instance and always accepts it. It holds one item for a filter and is empty when
                ' the filter is Nothing.
                Dim temp = New ObservableCollection(Of Object)
                If Not _SelectedFilter Is Nothing Then
                    temp.Add(_SelectedFilter)
                End If
                SelectedFilters = temp
            End If
        End Set
    End Property

    Private WithEvents _SelectedFilters As ObservableCollection(Of Object)
    Public Property SelectedFilters As ObservableCollection(Of Object)
        Get
            Return _SelectedFilters
        End Get
        Set(value As ObservableCollection(Of Object))
            ' Reference comparison: only a different collection instance is stored.
            If _SelectedFilters Is Nothing OrElse Not _SelectedFilters.Equals(value) Then
                _SelectedFilters = value
                NotifyPropertyChanged("SelectedFilters")
                ' Replacing the collection raises no CollectionChanged event, so the handler is
                ' called directly to process the new contents. It receives Nothing for its event
                ' args and must cope with that.
                _SelectedFilters_CollectionChanged(_SelectedFilters, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with change-only notification.
    ''' </summary>
    Private _DidSearchForTimingDiscrepancy As Boolean

    Public Property DidSearchForTimingDiscrepancy As Boolean
        Get
            Return _DidSearchForTimingDiscrepancy
        End Get
        Set(value As Boolean)
            If Not _DidSearchForTimingDiscrepancy.Equals(value) Then
                _DidSearchForTimingDiscrepancy = value
                NotifyPropertyChanged("DidSearchForTimingDiscrepancy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with change-only notification.
    ''' </summary>
    Private _HasDoneFirstSearch As Boolean

    Public Property HasDoneFirstSearch As Boolean
        Get
            Return _HasDoneFirstSearch
        End Get
        Set(value As Boolean)
            If Not _HasDoneFirstSearch.Equals(value) Then
                _HasDoneFirstSearch = value
                NotifyPropertyChanged("HasDoneFirstSearch")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order matters here: attribute selections are updated from newParams before the parameters
    ''' are stored. Listeners reacting to the SearchMediaParams notification therefore already see
    ''' matching attribute selections.
    ''' </summary>
    Public Sub SetSearchMediaParams(newParams As SearchMediaParams)
        UpdateAttributesFromSearchParams(newParams)

        SearchMediaParams = newParams
    End Sub

    ''' <summary>
    ''' WithEvents ties _SearchMediaParams_PropertyChanged to the current instance: assigning the
    ''' field detaches the handler from the old object and attaches it to the new one.
    ''' </summary>
    Private WithEvents _SearchMediaParams As SearchMediaParams

    ''' <summary>
    ''' Property holding the media search parameters
    ''' </summary>
    Public Property SearchMediaParams As SearchMediaParams
        Get
            Return _SearchMediaParams
        End Get
        Set(value As SearchMediaParams)
            If _SearchMediaParams Is Nothing OrElse Not _SearchMediaParams.Equals(value) Then
                _SearchMediaParams = value
                If Not _SearchMediaParams Is Nothing Then
                    ' Station identifiers are stamped onto every incoming parameters object. Max
                    ' keeps the attribute station from going below 0, so -1 is stored as 0.
                    _SearchMediaParams.StationId = _StationId
                    _SearchMediaParams.AttributesStationId = Max(AttributesStationId, 0)
                    ' An existing attribute list is kept. A missing one is filled with the
                    ' station's attributes, or left as an empty collection when the database, its
                    ' attribute map or the station key is missing, so AllAttributes is never
                    ' Nothing afterwards.
                    If _SearchMediaParams.AllAttributes Is Nothing Then
                        Dim allAttrs As New ObservableCollection(Of StationAttribute)
                        If MyriadDatabaseBasic IsNot Nothing AndAlso
                           MyriadDatabaseBasic.StationsAttributes IsNot Nothing AndAlso
                           MyriadDatabaseBasic.StationsAttributes.ContainsKey(_SearchMediaParams.AttributesStationId) Then
                            allAttrs.AddRange(MyriadDatabaseBasic.StationsAttributes(_SearchMediaParams.AttributesStationId))
                        End If
                        _SearchMediaParams.AllAttributes = allAttrs
                    End If

                    ' In external playout mode AvailableContentTypes does not offer Myriad, so a
                    ' Myriad search is switched to CloudLibraries to match.
                    If Not MyriadDatabaseBasic Is Nothing AndAlso
                        MyriadDatabaseBasic.DatabaseSettings.Media.IsDatabasePlayoutModeExternal AndAlso
                        SearchMediaParams.SearchContentType = MediaContentTypesEnum.Myriad Then
                        SearchMediaParams.SearchContentType = MediaContentTypesEnum.CloudLibraries
                    End If
                End If
                ' These notifications are raised even when the new value is Nothing. The
                ' Show...SearchFields group is raised again from the handler below when the item
                ' type changes inside the parameters.
                NotifyPropertyChanged("AvailableContentTypes")
                NotifyPropertyChanged("SearchMediaParams")
                NotifyPropertyChanged("ShowTypeSearchFields")
                NotifyPropertyChanged("ShowGenderSearchFields")
                NotifyPropertyChanged("ShowEraSearchFields")
                NotifyPropertyChanged("ShowTagSearchFields")
                NotifyPropertyChanged("ShowEnergySearchFields")
                NotifyPropertyChanged("ShowTempoSearchFields")
                NotifyPropertyChanged("ShowTextureSearchFields")
                NotifyPropertyChanged("ShowMoodSearchFields")
                NotifyPropertyChanged("ShowBurnoutSearchFields")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any property change on the parameters may affect whether a search can run, so the command's
    ''' can-execute is re-queried. Only UseItemType and ItemType changes also refresh the
    ''' Show...SearchFields properties.
    ''' </summary>
    Private Sub _SearchMediaParams_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _SearchMediaParams.PropertyChanged
        SearchMediaCommand.RaiseCanExecuteChanged()
        If e.PropertyName = "UseItemType" OrElse
           e.PropertyName = "ItemType" Then
            NotifyPropertyChanged("ShowTypeSearchFields")
            NotifyPropertyChanged("ShowGenderSearchFields")
            NotifyPropertyChanged("ShowEraSearchFields")
            NotifyPropertyChanged("ShowTagSearchFields")
            NotifyPropertyChanged("ShowEnergySearchFields")
            NotifyPropertyChanged("ShowTempoSearchFields")
            NotifyPropertyChanged("ShowTextureSearchFields")
            NotifyPropertyChanged("ShowMoodSearchFields")
            NotifyPropertyChanged("ShowBurnoutSearchFields")
        End If
    End Sub

    Public Property ResetMediaIdsCommand As DelegateCommand

    ''' <summary>
    ''' Requires SearchMediaParams to be set. It clears the override IDs, turns off advanced ID
    ''' search and resets the advanced range to 1 through the database's MaxMediaId, or to 0 through
    ''' 0 without a database. For example, a MaxMediaId of 50000 gives the range 1 to 50000.
    ''' </summary>
    Private Sub ResetMediaIds()
        With SearchMediaParams
            .OverrideFirstMediaId = 0
            .OverrideLastMediaId = 0

            If (MyriadDatabaseBasic Is Nothing) Then
                .OverrideFirstMediaId = 0
                .OverrideLastMediaId = 0
                .SearchMediaIdAdvanced = False
                .FirstMediaIdAdvanced = 0
                .LastMediaIdAdvanced = 0
            Else
                .SearchMediaIdAdvanced = False
                .FirstMediaIdAdvanced = 1
                .LastMediaIdAdvanced = MyriadDatabaseBasic.DatabaseSettings.Media.MaxMediaId
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stored separately from the parameters; the getter does not read back from them.
    ''' </summary>
    Private _SearchDurationTimeRange As SearchDurationRangesEnum

    Public Property SearchDurationTimeRange As SearchDurationRangesEnum
        Get
            Return _SearchDurationTimeRange
        End Get
        Set(value As SearchDurationRangesEnum)
            If Not _SearchDurationTimeRange.Equals(value) Then
                _SearchDurationTimeRange = value
                ' The enum's underlying number is taken as seconds, so a member with value 30
                ' becomes a 30-second TimeSpan. _SearchMediaParams must already be set, or this
                ' line throws.
                _SearchMediaParams.SearchDurationRange = TimeSpan.FromSeconds(_SearchDurationTimeRange)
                NotifyPropertyChanged("SearchDurationTimeRange")
            End If
        End Set
    End Property

    Private _SearchDurationRanges As ObservableCollection(Of EnumComboItem)

    ''' <summary>
    ''' Built on first read with one item per enum member, in the order Enum.GetValues returns them,
    ''' which is sorted by value. The private setter raises a notification during that first read.
    ''' </summary>
    Public Property SearchDurationRanges As ObservableCollection(Of EnumComboItem)
        Get
            If _SearchDurationRanges Is Nothing Then
                Dim r As New ObservableCollection(Of EnumComboItem)
                For Each value As Object In System.Enum.GetValues(GetType(SearchDurationRangesEnum))
                    r.Add(New EnumComboItem(value))
                Next
                SearchDurationRanges = r
            End If
            Return _SearchDurationRanges
        End Get
        Private Set(value As ObservableCollection(Of EnumComboItem))
            If _SearchDurationRanges Is Nothing OrElse Not _SearchDurationRanges.Equals(value) Then
                _SearchDurationRanges = value
                NotifyPropertyChanged("SearchDurationRanges")
            End If
        End Set
    End Property

    Private _AvailableContentTypes As List(Of EnumerationMember)
    Public ReadOnly Property AvailableContentTypes As List(Of EnumerationMember)
        Get
            ' The list is built once on first read and reused afterwards, so later changes to
            ' database settings or the enabler code do not rebuild it.
            If _AvailableContentTypes Is Nothing Then
                Dim availableTypes As New List(Of EnumerationMember)
                For Each value As MediaContentTypesEnum In System.Enum.GetValues(GetType(MediaContentTypesEnum))
                    ' Myriad is offered when no database settings are available or the database is
                    ' in Myriad playout mode. CloudLibraries is offered only when settings exist
                    ' and the mode is external. Local libraries, the stream types and Directory
                    ' are always offered, and multi-station voice tracking needs a
                    ' StationEnablerCode with that feature. Any member not listed here is never
                    ' offered.
                    Select Case value
                        Case MediaContentTypesEnum.Myriad
                            ' The ?. operator yields Nothing when the database object is Nothing,
                            ' so a missing database counts as having no settings.
                            If _MyriadDatabaseBasic?.DatabaseSettings Is Nothing OrElse
                                        _MyriadDatabaseBasic.DatabaseSettings.Media.IsDatabasePlayoutModeMyriadPlayout Then
                                availableTypes.Add(New EnumerationMember(value))
                            End If
                        Case MediaContentTypesEnum.CloudLibraries
                            If Not _MyriadDatabaseBasic?.DatabaseSettings Is Nothing AndAlso
                                        _MyriadDatabaseBasic.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Then
                                availableTypes.Add(New EnumerationMember(value))
                            End If
                        Case MediaContentTypesEnum.LocalLibraries
                            availableTypes.Add(New EnumerationMember(value))
                        Case MediaContentTypesEnum.SmoothStreams, MediaContentTypesEnum.AirTimeStreams, MediaContentTypesEnum.LiveMixStreams
                            availableTypes.Add(New EnumerationMember(value))
                        Case MediaContentTypesEnum.VoiceTrackingMultiStation
                            If Not StationEnablerCode Is Nothing AndAlso
                               StationEnablerCode.MultiStationVoiceTracking Then
                                availableTypes.Add(New EnumerationMember(value))
                            End If
                        Case MediaContentTypesEnum.Directory
                            availableTypes.Add(New EnumerationMember(value))
                    End Select
                Next

                _AvailableContentTypes = availableTypes
            End If
            Return _AvailableContentTypes
        End Get
    End Property

    Private _IsBusy As Boolean

    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            ' Raising can-execute changes on both search commands makes their bindings re-evaluate
            ' whenever the busy state flips.
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged("IsBusy")
                SearchMediaCommand.RaiseCanExecuteChanged()
                AdvancedSearchCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Its can-execute is re-queried whenever the search parameters or IsBusy change.
    ''' </summary>
    Public Property SearchMediaCommand As DelegateCommand

End Class
