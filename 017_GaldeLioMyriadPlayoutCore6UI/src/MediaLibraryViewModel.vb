' Holds the state behind a media library view: a database, the attributes and licence information
' of a station, and media searches filtered through a tree of filter nodes. Setting
' MyriadDatabaseBasic or AttributesStationId calls ReloadDatabaseInformation, which sets
' AllAttributes; that setter pushes the attributes to the search parameters, drops cached category
' lists and rebuilds one SearchMediaParamsAttribute group per attribute kind. SearchMediaAsync
' copies the attribute selections into SearchMediaParams, runs the search and passes the results
' on, and changes to the selected filters then narrow them into FilteredDisplayItems.
' UpdateAttributesFromSearchParams turns stored alternative attributes back into selections.
Imports System.ComponentModel
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Partial Public Class MediaLibraryViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given name with no check that such a property exists, so a
    ''' renamed property needs its string literal changed in every caller as well.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Backing field of MyriadDatabaseBasic, read directly by the Show properties, the attribute
    ''' sort keys and the reload; it is Nothing until a database is assigned.
    ''' </summary>
    Private _MyriadDatabaseBasic As IMyriadDatabaseBase
    ''' <summary>
    ''' Used as the StationsAttributes key exactly as stored, even when negative, while every call
    ''' into the database passes Max(value, 0) instead.
    ''' </summary>
    Private _AttributesStationId As Integer
    ''' <summary>
    ''' Category lists cached per item type; the AllAttributes setter clears it whenever the
    ''' attributes change.
    ''' </summary>
    Private _CategoriesByItemType As Dictionary(Of MediaItemTypes, ObjectModel.ObservableCollection(Of StationAttribute))

    ''' <summary>
    ''' Returns true if the Mood fields should be shown
    ''' </summary>
    Public ReadOnly Property ShowMoodFields As Boolean
        Get
            ' With no database the null-conditional yields Nothing, so the method returns False.
            ' The key check then avoids a lookup failure for a station that has no attribute
            ' entry.
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            ' True as soon as one attribute of the station has the mood type; a station with an
            ' empty attribute list gives False.
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeMoodType)
        End Get
    End Property

    ''' <summary>
    ''' Needs the mood fields to be visible. When search parameters exist they must also allow
    ''' characteristic searches; with no parameters the result is ShowMoodFields alone.
    ''' </summary>
    Public ReadOnly Property ShowMoodSearchFields() As Boolean
        Get
            If Not ShowMoodFields Then Return False
            If _SearchMediaParams IsNot Nothing AndAlso Not _SearchMediaParams.CanSearchCharacteristics Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ShowMoodFields, for burnout attributes.
    ''' </summary>
    Public ReadOnly Property ShowBurnoutFields As Boolean
        Get
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.BurnoutType)
        End Get
    End Property

    ''' <summary>
    ''' Gated by CanSearchCharacteristics, like the mood search fields.
    ''' </summary>
    Public ReadOnly Property ShowBurnoutSearchFields() As Boolean
        Get
            If Not ShowBurnoutFields Then Return False
            If _SearchMediaParams IsNot Nothing AndAlso Not _SearchMediaParams.CanSearchCharacteristics Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ShowMoodFields, for tag attributes.
    ''' </summary>
    Public ReadOnly Property ShowTagFields As Boolean
        Get
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TagType)
        End Get
    End Property

    Public ReadOnly Property ShowTagSearchFields() As Boolean
        Get
            If Not ShowTagFields Then Return False
            ' Tags are gated by CanSearchTags, not by CanSearchCharacteristics as mood and burnout
            ' are.
            If _SearchMediaParams IsNot Nothing AndAlso Not _SearchMediaParams.CanSearchTags Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The qae used to render and search media
    ''' </summary>
    Private _Qae As QnxtAudioEngine
    ''' <summary>
    ''' While the field is Nothing, any assignment, even Nothing, counts as a change and raises the
    ''' notification.
    ''' </summary>
    Public Property Qae As QnxtAudioEngine
        Get
            Return _Qae
        End Get
        Set(value As QnxtAudioEngine)
            If _Qae Is Nothing OrElse Not _Qae.Equals(value) Then
                _Qae = value
                NotifyPropertyChanged("Qae")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    ''' <summary>
    ''' A real change first updates the My Media filter node's id range and only then notifies, so
    ''' handlers of CurrentUser already see the new range.
    ''' </summary>
    Public Property CurrentUser() As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                UpdateMyMediaFilterItem()
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the top-level items of AllItemsTree are searched, and only the first FilterMyMedia is
    ''' updated; if the tree holds none, the call does nothing.
    ''' </summary>
    Private Sub UpdateMyMediaFilterItem()
        Dim myMediaItem = AllItemsTree.Items.Where(Function(i) TypeOf i Is FilterMyMedia).FirstOrDefault()
        If myMediaItem IsNot Nothing Then
            ' With no user the range collapses to StartId 0 and EndId 0.
            If _CurrentUser Is Nothing Then
                CType(myMediaItem, FilterMyMedia).StartId = 0
                CType(myMediaItem, FilterMyMedia).EndId = 0
            Else
                ' The range comes from the user's personal media item permissions.
                CType(myMediaItem, FilterMyMedia).StartId = _CurrentUser.MyriadPermissions.MediaItems.PersonalMediaRangeStartId
                CType(myMediaItem, FilterMyMedia).EndId = _CurrentUser.MyriadPermissions.MediaItems.PersonalMediaRangeEndId
            End If
        End If
    End Sub

    Private _AllAttributes As ObjectModel.ObservableCollection(Of StationAttribute)
    ''' <summary>
    ''' The setter's order matters: store, notify, pass to the search parameters, drop the category
    ''' cache, notify the four category properties, then rebuild the attribute groups. Assigning
    ''' Nothing leaves the existing groups untouched.
    ''' </summary>
    Public Property AllAttributes() As ObjectModel.ObservableCollection(Of StationAttribute)
        Get
            Return _AllAttributes
        End Get
        Set(value As ObjectModel.ObservableCollection(Of StationAttribute))
            If _AllAttributes Is Nothing OrElse Not _AllAttributes.Equals(value) Then
                _AllAttributes = value
                NotifyPropertyChanged("AllAttributes")
                ' Keeps the search parameters working from the same attribute collection the view
                ' shows.
                If _SearchMediaParams IsNot Nothing Then
                    _SearchMediaParams.AllAttributes = value
                End If

                ' Lists cached from the old attributes are dropped before the notifications below,
                ' so readers reacting to them do not get stale categories.
                If _CategoriesByItemType IsNot Nothing Then
                    _CategoriesByItemType.Clear()
                End If
                NotifyPropertyChanged("SongCategories")
                NotifyPropertyChanged("LinkCategories")
                NotifyPropertyChanged("AdvertCategories")
                NotifyPropertyChanged("NewsMediaCategories")

                If _AllAttributes IsNot Nothing Then
                    ' Each group keeps the attributes of one type with AttributeNumber above 0 and
                    ' sorts them by number or by description, depending on the database setting.
                    ' Example: Type attributes 0 "None", 1 "Rock", 2 "Jazz" become Rock, Jazz by
                    ' number, or Jazz, Rock alphabetically, and "None" is dropped in both cases.
                    TypeAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Type",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeType AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     ' The setting is read inside the key selector, once
                                                                                     ' per element while ToList runs the sort. The
                                                                                     ' selector dereferences _MyriadDatabaseBasic without
                                                                                     ' a check, so a database must be set whenever
                                                                                     ' non-null attributes are assigned, as
                                                                                     ' ReloadDatabaseInformation ensures.
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Gender group: same number filter and ordering, for the SubTypeGender type.
                    GenderAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Gender",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeGender AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Era group, built from SubTypeEra attributes.
                    EraAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Era",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeEra AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Tag group, built from TagType attributes, the same type that ShowTagFields
                    ' looks for.
                    TagAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Tag",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TagType AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Energy group, built from SubTypeEnergy attributes.
                    EnergyAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Energy",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeEnergy AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Tempo group, built from SubTypeBpmSpeed attributes.
                    TempoAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Tempo",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeBpmSpeed AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Texture group, built from SubTypeTexture attributes.
                    TextureAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Texture",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeTexture AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Mood group, built from SubTypeMoodType attributes, the same type that
                    ' ShowMoodFields looks for.
                    MoodAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Mood",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeMoodType AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                    ' Burnout group, built from BurnoutType attributes.
                    BurnoutAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Burnout",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.BurnoutType AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
                End If
            End If
        End Set
    End Property

#End Region

#Region "Database and station"

    ''' <summary>
    ''' Both filter trees exist before any command or the SearchMediaParams setter runs. Basic and
    ''' advanced search share SearchMediaAsync and differ only in their CanExecute tests. Clear
    ''' search has no CanExecute test, so it is always enabled. No database is set yet, so no reload
    ''' happens during construction.
    ''' </summary>
    Public Sub New()
        _AllItemsTree = New FilterTreeRoot()
        _SearchResultsTree = New FilterTreeRoot()
        _ReloadDatabaseInformationCommand = New Prism.Commands.DelegateCommand(AddressOf ReloadDatabaseInformation, AddressOf CanReloadDatabaseInformation)
        SearchMediaCommand = New Prism.Commands.DelegateCommand(AddressOf SearchMediaAsync, AddressOf CanSearchMedia)
        ' The advanced search is enabled only when it is not busy and both a database and search
        ' parameters exist.
        _AdvancedSearchCommand = New Prism.Commands.DelegateCommand(AddressOf SearchMediaAsync, Function() Not _IsBusy AndAlso MyriadDatabaseBasic IsNot Nothing AndAlso SearchMediaParams IsNot Nothing)
        ResetMediaIdsCommand = New Prism.Commands.DelegateCommand(AddressOf ResetMediaIds, Function() SearchMediaParams IsNot Nothing)
        ' Takes a nullable search-type value as its command parameter.
        _SearchSimilarCommand = New Prism.Commands.DelegateCommand(Of MediaSimilarViewSearchTypeEnum?)(AddressOf SearchSimilarMedia, AddressOf CanSearchSimilarMedia)
        _ClearSearchCommand = New Prism.Commands.DelegateCommand(AddressOf ClearSearch)
        _RefreshDisplayCommand = New Prism.Commands.DelegateCommand(AddressOf RefreshDisplay, AddressOf CanRefreshDisplay)
        SearchMediaParams = New SearchMediaParams()
    End Sub

    ''' <summary>
    ''' The database searched and whose attributes and settings are shown. A new database reloads
    ''' the attributes and the station's licence information.
    ''' </summary>
    Public Property MyriadDatabaseBasic As IMyriadDatabaseBase
        Get
            Return _MyriadDatabaseBasic
        End Get
        Set(value As IMyriadDatabaseBase)
            ' The shared Equals handles Nothing on either side, so assigning the same database
            ' again does nothing.
            If Not Equals(_MyriadDatabaseBasic, value) Then
                _MyriadDatabaseBasic = value
                NotifyPropertyChanged("MyriadDatabaseBasic")
                NotifyPropertyChanged("MyriadMedia")
                ' The three commands whose CanExecute depends on the database are told to query it
                ' again.
                _ReloadDatabaseInformationCommand.RaiseCanExecuteChanged()
                SearchMediaCommand.RaiseCanExecuteChanged()
                _AdvancedSearchCommand.RaiseCanExecuteChanged()
                ' ReloadDatabaseInformation is an Async Sub, so control returns at its first
                ' Await. When the setter returns, AllAttributes is already set, but
                ' StationEnablerCode may still be pending.
                ReloadDatabaseInformation()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The media interface of the current database, or Nothing without one.
    ''' </summary>
    Public ReadOnly Property MyriadMedia As Media.IMedia
        Get
            ' Nothing when no database is set.
            Return _MyriadDatabaseBasic?.MediaBasic
        End Get
    End Property

    ''' <summary>
    ''' When set, the view follows media change events of the database.
    ''' </summary>
    Public Property AttachToMediaEvents As Boolean

    ''' <summary>
    ''' These auto-properties raise no change notification, unlike most properties here, so a later
    ''' change is not seen by bindings.
    ''' </summary>
    Public Property ShowMostRecentPlay As Boolean
    Public Property ShowCopyright As Boolean

    Private _StationId As Integer
    ''' <summary>
    ''' Forwarded to the search parameters. Unlike AttributesStationId, a change does not reload;
    ''' the licence read uses the new id only at the next ReloadDatabaseInformation.
    ''' </summary>
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
                If _SearchMediaParams IsNot Nothing Then _SearchMediaParams.StationId = value
            End If
        End Set
    End Property

    Public Property AttributesStationId As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                NotifyPropertyChanged("AttributesStationId")
                ' The search parameters get the clamped value: -1 is stored here as -1 but sent as
                ' 0.
                If _SearchMediaParams IsNot Nothing Then _SearchMediaParams.AttributesStationId = Max(value, 0)
                ' The attributes belong to this station, so they are read again.
                ReloadDatabaseInformation()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The category whose node is selected when search results are shown; Nothing selects the tree root.
    ''' </summary>
    Public Property DefaultSelectedStationAttribute As StationAttribute

    Private _StationEnablerCode As Stations.StationEnablerCodeInfo
    ''' <summary>
    ''' The licence information of the station, read with the database information.
    ''' </summary>
    Public Property StationEnablerCode As Stations.StationEnablerCodeInfo
        Get
            Return _StationEnablerCode
        End Get
        Set(value As Stations.StationEnablerCodeInfo)
            ' A real change resets the cached _AvailableContentTypes to Nothing and notifies it
            ' together with the licence.
            If Not Equals(_StationEnablerCode, value) Then
                _StationEnablerCode = value
                _AvailableContentTypes = Nothing
                NotifyPropertyChanged("StationEnablerCode")
                NotifyPropertyChanged("AvailableContentTypes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the station's attributes and licence information from the database again.
    ''' </summary>
    Private Async Sub ReloadDatabaseInformation()
        ' Without a database both values are cleared. NotifyShowFieldsChanged is not called on
        ' this path.
        If _MyriadDatabaseBasic Is Nothing Then
            AllAttributes = Nothing
            StationEnablerCode = Nothing
            Return
        End If
        Try
            ' A Nothing result from the database becomes an empty collection. Each reload wraps
            ' the result in a new ObservableCollection, which uses reference equality, so the
            ' AllAttributes setter always treats it as a change and rebuilds every attribute
            ' group.
            AllAttributes = New ObjectModel.ObservableCollection(Of StationAttribute)(If(_MyriadDatabaseBasic.GetAllStationAttributes(Max(_AttributesStationId, 0), True), New List(Of StationAttribute)))
            ' The Show properties read StationsAttributes rather than AllAttributes; they are
            ' notified once the attributes are loaded.
            NotifyShowFieldsChanged()
            ' If the attribute read throws, this read is skipped and the previous licence
            ' information stays in place.
            StationEnablerCode = Await _MyriadDatabaseBasic.ReadStationEnablerCodeAsync(Max(_StationId, 0), False, False, True)
        Catch ex As Exception
            ' The error is reported, not rethrown; an exception escaping an Async Sub would go to
            ' the synchronization context.
            ReportError(My.Resources.PlayoutStringResources.ReadingListAvailableDatabasesText, ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the names by concatenation, for example "Show" &amp; "Mood" &amp; "Fields" gives
    ''' ShowMoodFields and ShowMoodSearchFields: 18 notifications for the nine kinds. A new
    ''' attribute kind must be added to this array.
    ''' </summary>
    Private Sub NotifyShowFieldsChanged()
        For Each name In {"Type", "Gender", "Era", "Energy", "Tempo", "Texture", "Mood", "Burnout", "Tag"}
            NotifyPropertyChanged("Show" & name & "Fields")
            NotifyPropertyChanged("Show" & name & "SearchFields")
        Next
    End Sub

    ''' <summary>
    ''' True when the station has attributes of the given type.
    ''' </summary>
    Private Function StationHasAttributeType(attributeType As AttributeTypeInfo.AttributesTypeEnum) As Boolean
        ' Same lookup as the mood, burnout and tag checks above, with the attribute type passed
        ' in; a missing database or station gives False.
        If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
        If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
        Return _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId).Any(Function(a) a.AttributeType = attributeType)
    End Function

    ''' <summary>
    ''' The six properties from here on each pass one attribute type to StationHasAttributeType.
    ''' </summary>
    Public ReadOnly Property ShowTypeFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Type)
        End Get
    End Property

    Public ReadOnly Property ShowGenderFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Gender)
        End Get
    End Property

    Public ReadOnly Property ShowEraFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Era)
        End Get
    End Property

    Public ReadOnly Property ShowEnergyFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Energy)
        End Get
    End Property

    Public ReadOnly Property ShowTempoFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Tempo)
        End Get
    End Property

    ''' <summary>
    ''' Texture is the last kind checked through the helper.
    ''' </summary>
    Public ReadOnly Property ShowTextureFields As Boolean
        Get
            Return StationHasAttributeType(AttributeTypeInfo.AttributesTypeEnum.Texture)
        End Get
    End Property

    ''' <summary>
    ''' The categories listed for an item type: the station's category attributes of that type.
    ''' </summary>
    Private Function CheckAttributePlayoutTypeVisibility(attr As StationAttribute, itemType As MediaItemTypes) As Boolean
        ' AndAlso short-circuits, so a Nothing attribute returns False before any member is read.
        ' Example: a Song category tested against itemType Link gives False.
        Return attr IsNot Nothing AndAlso attr.ItemType = itemType AndAlso attr.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category
    End Function

#End Region

#Region "Search"

    ''' <summary>
    ''' The full result set of the last search. Selection changes filter this list again without
    ''' searching; before the first search it is Nothing.
    ''' </summary>
    Private _AllSearchResults As List(Of MediaItemViewModel)

    ''' <summary>
    ''' Runs the search with the current parameters and shows its results.
    ''' </summary>
    Private Async Sub SearchMediaAsync()
        ' Returns silently, without touching IsBusy, when there is no media interface or no
        ' parameters.
        If _MyriadDatabaseBasic?.MediaBasic Is Nothing OrElse SearchMediaParams Is Nothing Then Return
        ' The advanced search's CanExecute checks _IsBusy. IsBusy is cleared in Finally, so a
        ' failed search does not leave the view busy.
        IsBusy = True
        Try
            ' The current attribute selections are copied into the parameters before they are
            ' sent.
            UpdateSearchParamsFromAttributes(SearchMediaParams)
            Dim results = Await _MyriadDatabaseBasic.MediaBasic.SearchMediaAsync(SearchMediaParams)
            ' True only for a non-empty message. When results is Nothing, the left side is
            ' Nothing, which VB compares as an empty string, so no box is shown.
            If results?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(results.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            ' Results are passed on even after a failure message, and also when they are Nothing.
            SetSearchResults(results)
            ' Not set when the search throws.
            HasDoneFirstSearch = True
        Catch ex As Exception
            ReportError(My.Resources.GeneralResources.SearchText, ex, False)
        Finally
            IsBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the search results that fall under the selected filter nodes; the tree root, an
    ''' item-type node or an attribute group shows all results of its kind.
    ''' </summary>
    Private Sub _SelectedFilters_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _SelectedFilters.CollectionChanged
        ' A new collection is built each time and assigned, rather than the old one being edited.
        ' An item is shown when any selected filter accepts it, so an empty selection shows
        ' nothing.
        Dim shown As New MyriadDatabaseCore6.UI.MediaItemsViewModel()
        If _AllSearchResults IsNot Nothing AndAlso _SelectedFilters IsNot Nothing Then
            ' Each result is tested against each selected filter until one accepts it.
            For Each item In _AllSearchResults.Where(Function(i) _SelectedFilters.Any(Function(f) IsInFilter(i, f)))
                shown.Add(item)
            Next
        End If
        FilteredDisplayItems = shown
    End Sub

    ''' <summary>
    ''' Select Case True takes the first TypeOf that matches, so the order of the cases decides the
    ''' outcome for a filter that matches more than one. Any other object, such as the tree root,
    ''' accepts every item.
    ''' </summary>
    Private Shared Function IsInFilter(item As MediaItemViewModel, filter As Object) As Boolean
        Select Case True
            Case TypeOf filter Is FilterStationAttribute
                Dim attribute = CType(filter, FilterStationAttribute).Attribute
                ' An attribute only matches items of its own item type.
                If attribute Is Nothing OrElse item.MediaItem.ItemType <> attribute.ItemType Then Return False
                ' Collects the item's single attributes plus its tags. Nothing entries are skipped
                ' by the test below.
                Dim itemAttributes As New List(Of Object) From {item.CategoryAttribute, item.TypeAttribute, item.GenderAttribute, item.EraAttribute, item.EnergyAttribute,
                                                                item.TempoAttribute, item.TextureAttribute, item.MoodAttribute, item.BurnoutAttribute}
                If item.TagAttributes IsNot Nothing Then itemAttributes.AddRange(item.TagAttributes)
                ' Type and number must both match, because numbers repeat across types: Era 3 does
                ' not match Energy 3.
                Return itemAttributes.Any(Function(a) a IsNot Nothing AndAlso a.AttributeType = attribute.AttributeType AndAlso a.AttributeNumber = attribute.AttributeNumber)
            Case TypeOf filter Is MediaFilterYear
                Dim yearFilter = CType(filter, MediaFilterYear)
                If item.MediaItem.ItemType <> yearFilter.ItemType Then Return False
                ' Year 0 accepts every item of the item type. Example: Year 1999 accepts only
                ' items whose FirstReleaseYear is 1999.
                Return yearFilter.Year = 0 OrElse item.MediaItem.FirstReleaseYear = yearFilter.Year
            ' An attribute group node accepts every result of its item type.
            Case TypeOf filter Is FilterAttributeType
                Return item.MediaItem.ItemType = CType(filter, FilterAttributeType).ItemType
            Case TypeOf filter Is MediaFilterItemType
                Return item.MediaItem.ItemType = CType(filter, MediaFilterItemType).ItemType
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Sets the attribute selections from search parameters, the reverse of
    ''' UpdateSearchParamsFromAttributes: each group of alternative attributes selects its numbers
    ''' in the category list or the attribute list of its type, for the parameters' item type.
    ''' </summary>
    Public Sub UpdateAttributesFromSearchParams(params As SearchMediaParams)
        ' Does nothing when the parameters or their AlternativeAttributes are Nothing.
        If params?.AlternativeAttributes Is Nothing Then Return
        For Each group In params.AlternativeAttributes
            ' Empty groups are skipped, and the first attribute's type decides the kind of the
            ' whole group.
            If group Is Nothing OrElse Not group.Any Then Continue For
            ' Only the numbers are kept; matching is then by number within the target list.
            Dim numbers = group.Select(Function(a) a.AttributeNumber).ToList()
            Select Case group(0).AttributeType
                Case AttributeTypeInfo.AttributesTypeEnum.Category
                    ' Keeps the categories whose number is in the group; a Nothing list gives an
                    ' empty selection. Example: numbers {2, 5} against categories 1, 2 and 3
                    ' select only category 2, and 5 is ignored.
                    Dim selected = Function(categories As ObjectModel.ObservableCollection(Of StationAttribute)) New ObjectModel.ObservableCollection(Of StationAttribute)(If(categories, New ObjectModel.ObservableCollection(Of StationAttribute)).Where(Function(c) numbers.Contains(c.AttributeNumber)))
                    ' Item types other than these four select nothing.
                    Select Case params.ItemType
                        Case MediaItemTypes.Song : SelectedSongCategories = selected(SongCategories)
                        Case MediaItemTypes.Link : SelectedLinkCategories = selected(LinkCategories)
                        Case MediaItemTypes.Advert : SelectedAdvertCategories = selected(AdvertCategories)
                        Case MediaItemTypes.News : SelectedNewsMediaCategories = selected(NewsMediaCategories)
                    End Select
                ' The remaining kinds go to the attribute group of their type, for the parameters'
                ' item type.
                Case AttributeTypeInfo.AttributesTypeEnum.Type : SelectAttributes(TypeAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Gender : SelectAttributes(GenderAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Era : SelectAttributes(EraAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Energy : SelectAttributes(EnergyAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Tempo : SelectAttributes(TempoAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Texture : SelectAttributes(TextureAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Mood : SelectAttributes(MoodAttributes, params.ItemType, numbers)
                Case AttributeTypeInfo.AttributesTypeEnum.Burnout : SelectAttributes(BurnoutAttributes, params.ItemType, numbers)
                ' Tag groups are identified by the Tags type value.
                Case AttributeTypeInfo.AttributesTypeEnum.Tags : SelectAttributes(TagAttributes, params.ItemType, numbers)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Ignores a Nothing group. Otherwise it switches the group on even when no number matches, and
    ''' replaces only the selection for the given item type.
    ''' </summary>
    Private Shared Sub SelectAttributes(target As SearchMediaParamsAttribute, itemType As MediaItemTypes, numbers As List(Of Integer))
        If target Is Nothing Then Return
        target.UseAttribute = True
        Dim selected = Function(attributes As List(Of StationAttribute)) New ObjectModel.ObservableCollection(Of StationAttribute)(If(attributes, New List(Of StationAttribute)).Where(Function(a) numbers.Contains(a.AttributeNumber)))
        Select Case itemType
            Case MediaItemTypes.Song : target.SelectedSongAttributes = selected(target.SongAttributes)
            Case MediaItemTypes.Link : target.SelectedLinkAttributes = selected(target.LinkAttributes)
            Case MediaItemTypes.Advert : target.SelectedAdvertAttributes = selected(target.AdvertAttributes)
            Case MediaItemTypes.News : target.SelectedNewsMediaAttributes = selected(target.NewsMediaAttributes)
        End Select
    End Sub

#End Region

End Class
