' Turns a media search result into a flat list of MediaItemViewModel objects in _AllSearchResults
' and a "Search Results" filter tree. The tree has one top-level node per media item type found,
' broken down by the attributes those items use and then by first release year. Each attribute
' number taken from the items is resolved to a StationAttribute for _AttributesStationId, and
' numbers that resolve to Nothing get no node. A node matching DefaultSelectedStationAttribute
' becomes the selected filter, else the tree root does. A missing result set clears the list and
' resets the display items and the result limit. An empty outcome raises
' SelectedMediaItemChangedEvent with Nothing.
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6.UI.ViewModels
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MediaLibraryViewModel

#Region "Property Functions"

    ''' <summary>
    ''' Rebuilds all search-derived state from searchResults in one pass, and each call discards the
    ''' previous list and tree rather than merging into them. Passing Nothing, or results whose
    ''' Items is Nothing, takes the reset branch at the end instead of building anything.
    ''' </summary>
    Private Sub SetSearchResults(searchResults As IMedia.SearchMediaResults)

        ' Set the station to all stations if the station id isn't set (< 0)
        If _AttributesStationId < 0 Then
            ' Goes through the AttributesStationId property rather than the field, so the setter's
            ' own handling runs. Every station attribute lookup further down reads the field
            ' _AttributesStationId, and the view models are filled using
            ' ModGeneral.Max(_AttributesStationId, 0).
            AttributesStationId = 0
        End If

        ' The null-conditional sends a Nothing searchResults and a searchResults whose Items is
        ' Nothing to the same Else branch, so neither case throws here.
        If searchResults?.Items Is Nothing = False Then

            ' Get the items returned in the search results
            Dim foundItems As MediaItems = searchResults.Items

            If _AllSearchResults Is Nothing = False Then
                ' Clearing before replacing empties the old list object itself, so anything still
                ' holding that same instance sees it empty rather than showing stale results. The
                ' field then gets a brand-new list either way.
                _AllSearchResults.Clear()
            End If
            ' Make sure the collection is initialised
            _AllSearchResults = New List(Of MediaItemViewModel)

            ' Use the settings for the station we're showing
            If _MyriadDatabaseBasic?.GetStationSettings(ModGeneral.Max(StationId, 0), True) Is Nothing = False Then
                ' Create a media item view model for each item returned - we use this as it contains the play count, date last played etc
                For Each item As MediaItem In foundItems
                    ' Each MediaItem is wrapped one to one, so _AllSearchResults keeps the order
                    ' and count of foundItems whenever settings are available.
                    Dim itemViewModel As New MediaItemViewModel(item, False)
                    ' The database call receives _StationId and
                    ' ModGeneral.Max(_AttributesStationId, 0). Every attribute property queried
                    ' further down (CategoryAttribute, HasTypeAttribute and the rest) is read from
                    ' these view models rather than from the raw MediaItem.
                    DbCoreShared.SetMediaItemViewModelFromDatabase(itemViewModel, _MyriadDatabaseBasic, _StationId, ModGeneral.Max(_AttributesStationId, 0))
                    _AllSearchResults.Add(itemViewModel)
                Next
            End If

            ' The filter item to select once the tree has been built
            Dim selectedFilterItem As FilterItemBase = Nothing

            ' Now build up the "Search Results" tree, listing each media Type in the search results and the attributes of those items

            Dim searchResultsItems As ObservableCollection(Of FilterItemBase) = SearchResultsTree.Items
            ' Clearing the bound collection first means the tree only ever shows nodes from this
            ' call. Type nodes are then appended one at a time as each is completed.
            searchResultsItems.Clear()

            ' We'll loop through each of the media item types and find any items of that Type
            For Each itemType As MediaItemTypes In {MediaItemTypes.Song,
                                                    MediaItemTypes.Commercial,
                                                    MediaItemTypes.Advertisement,
                                                    MediaItemTypes.Teaser,
                                                    MediaItemTypes.ProgrammeSegment,
                                                    MediaItemTypes.UnsignedMic}

                ' Where is deferred, so this query and every query built on it re-scan
                ' _AllSearchResults each time they are enumerated. The list is not modified again
                ' in this method, so each scan sees the same items.
                Dim searchResultsOfThisType As IEnumerable(Of MediaItemViewModel) = _AllSearchResults.Where(Function(i) i.MediaItem.ItemType = itemType)

                ' Check that we actually have some items of this Type
                If HasItems(searchResultsOfThisType) Then
                    ' Create a node to find items of this Type
                    Dim parentFilterItem As New MediaFilterItemType(itemType, String.Format(My.Resources.PlayoutStringResources.AllValueText, MediaEngineCoreMethods.MediaItemTypeEnumDescription(itemType)))
                    ' IsSearchResults is set on the type node, on the attribute nodes and their
                    ' children, and on the release-year nodes.
                    parentFilterItem.IsSearchResults = True

                    ' Now add a node for each attribute in the search results for items of this Type
                    Dim filterNode As FilterItemBase = parentFilterItem

                    ' List the attributes used by these items
                    Dim categoriesUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.CategoryAttribute Is Nothing = False).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct

                    ' Computed even when ShowTypeFields is off, because groupByTypes needs to know
                    ' whether any item of this type carries a Type attribute.
                    Dim typesUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasTypeAttribute).OrderBy(Function(i) i.TypeAttribute.AttributeNumber).Select(Function(i) i.TypeAttribute.AttributeNumber).Distinct

                    ' Categories only get their own group node when Types will also appear as a
                    ' sibling group; otherwise they sit straight under the type node. For example,
                    ' if ShowTypeFields is on but no item has a type, groupByTypes is False and
                    ' categories stay ungrouped.
                    Dim groupByTypes As Boolean = ShowTypeFields AndAlso typesUsed.Any

                    ' The gender, era, energy, tempo, texture, mood and burnout numbers all follow
                    ' the category pattern: keep items flagged as having the attribute, order by
                    ' number, then de-duplicate.
                    Dim gendersUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasGenderAttribute).OrderBy(Function(i) i.GenderAttribute.AttributeNumber).Select(Function(i) i.GenderAttribute.AttributeNumber).Distinct

                    Dim erasUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasEraAttribute).OrderBy(Function(i) i.EraAttribute.AttributeNumber).Select(Function(i) i.EraAttribute.AttributeNumber).Distinct

                    ' Tags come from a list per item, so the query flattens every item's
                    ' TagAttributes, skips Nothing entries and keeps each number once. With no
                    ' OrderBy, the numbers stay in order of first appearance; for example, items
                    ' tagged {7, 3} and {3, 9} give 7, 3, 9.
                    Dim tagsUsed As IEnumerable(Of Integer) = (From i In searchResultsOfThisType
                                                               Where i.HasTagAttributes
                                                               From a In i.TagAttributes
                                                               Where a Is Nothing = False
                                                               Select a.AttributeNumber
                                                               Distinct)

                    Dim energiesUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasEnergyAttribute).OrderBy(Function(i) i.EnergyAttribute.AttributeNumber).Select(Function(i) i.EnergyAttribute.AttributeNumber).Distinct

                    Dim temposUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasTempoAttribute).OrderBy(Function(i) i.TempoAttribute.AttributeNumber).Select(Function(i) i.TempoAttribute.AttributeNumber).Distinct

                    Dim texturesUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasTextureAttribute).OrderBy(Function(i) i.TextureAttribute.AttributeNumber).Select(Function(i) i.TextureAttribute.AttributeNumber).Distinct

                    Dim moodsUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasMoodAttribute).OrderBy(Function(i) i.MoodAttribute.AttributeNumber).Select(Function(i) i.MoodAttribute.AttributeNumber).Distinct

                    Dim burnoutsUsed As IEnumerable(Of Integer) = searchResultsOfThisType.Where(Function(i) i.HasBurnoutAttribute).OrderBy(Function(i) i.BurnoutAttribute.AttributeNumber).Select(Function(i) i.BurnoutAttribute.AttributeNumber).Distinct

                    ' Now list any Categories used by these items
                    If HasItems(categoriesUsed) Then
                        ' Only in the grouped case is a separate Categories header created; the
                        ' ungrouped case adds category nodes directly to the type node through
                        ' filterNode.
                        If groupByTypes Then
                            ' Put the categories in their own group when we are also showing the Types
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Category, True)
                            ' The header caption is AllValueText formatted with the database's
                            ' description of the Category attribute type.
                            Dim allCategoriesGroup As New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Category, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            allCategoriesGroup.IsSearchResults = True
                            ' This is the only attribute group created already expanded; the other
                            ' group headers keep their default IsExpanded.
                            allCategoriesGroup.IsExpanded = True
                            ' Re-pointing filterNode here sends the category nodes built below
                            ' into this group instead of directly under the type node.
                            filterNode = allCategoriesGroup
                            parentFilterItem.Items.Add(filterNode)
                        End If

                        ' Category nodes are gathered in a list first, so the whole set can be
                        ' sorted by caption before being attached in one AddRange.
                        Dim filterItems As New List(Of FilterItemBase)

                        For Each attributeNumber As Integer In categoriesUsed
                            ' The lookup uses _AttributesStationId. A number the station does not
                            ' define comes back as Nothing, so that category gets no node and
                            ' cannot become the default selection.
                            Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, attributeNumber)
                            If attribute Is Nothing = False Then
                                Dim foundFilterItem As New FilterStationAttribute(attribute)
                                foundFilterItem.IsSearchResults = True
                                foundFilterItem.ItemsLoaded = True

                                ' When Types are shown, each category node gets children for the
                                ' Types used by items in that category, giving a
                                ' category-then-type drill-down. For example, category 2 held by
                                ' items of types 4, 1 and 4 gets children for types 1 and 4, in
                                ' that order.
                                If ShowTypeFields Then
                                    ' Add the Types used by the items in this Category
                                    For Each subTypeId As Integer In searchResultsOfThisType.Where(Function(i) i.HasTypeAttribute AndAlso i.CategoryAttribute Is Nothing = False AndAlso i.CategoryAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.TypeAttribute.AttributeNumber).Select(Function(i) i.TypeAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            ' The Type attribute is looked up for the same station
                                            ' and item type as its parent category, keyed by the
                                            ' child type number.
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Type, subTypeId))
                                            foundSubItem.IsSearchResults = True
                                            ' The child stores its parent through a WeakReference,
                                            ' so this back-link alone does not keep the parent
                                            ' node alive. The parent holds the child strongly
                                            ' through its Items.
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                End If
                                ' The node is added to the pending list only after its children
                                ' are in place, and only when its attribute lookup succeeded.
                                filterItems.Add(foundFilterItem)

                                ' A match needs the item type, attribute type and attribute number
                                ' to agree. Each number appears once per group, so at most one
                                ' node in the whole tree can match, and sub-nodes are never
                                ' candidates.
                                If Not DefaultSelectedStationAttribute Is Nothing Then
                                    ' Select the default node if there is one
                                    If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                        DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso
                                        DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                        selectedFilterItem = foundFilterItem
                                    End If
                                End If
                            End If
                        Next

                        ' Sorting is by displayed Caption when the database setting asks for it.
                        ' Otherwise the nodes keep the ascending attribute-number order of
                        ' categoriesUsed.
                        If filterItems.Any Then
                            ' Sort the Categories
                            If _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically = True Then
                                filterNode.Items.AddRange(filterItems.OrderBy(Function(item) item.Caption))
                            Else
                                filterNode.Items.AddRange(filterItems)
                            End If
                        End If
                    End If

                    ' Now list any Types used by these items
                    If ShowTypeFields Then
                        ' This reset matters because the category block may have left filterNode
                        ' pointing at the Categories group. Without it, the Types group would land
                        ' inside that group.
                        filterNode = parentFilterItem

                        ' Unlike categories, Types always get their own group node when any are
                        ' used, placed after the categories within the type node.
                        If HasItems(typesUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Type, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Type, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)
                            Dim filterItems As New List(Of FilterItemBase)

                            ' Each Type node gets children for the categories used by items of
                            ' that Type, the reverse of the category-then-type drill-down above.
                            ' For example, type 1 on items in categories 3 and 2 gets children 2
                            ' and 3.
                            For Each attributeNumber As Integer In typesUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Type, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' Add the Categories used by the items of this Type
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasTypeAttribute AndAlso i.TypeAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' As with categories, Type nodes are held back in filterItems
                                    ' so the optional alphabetical sort can run before they are
                                    ' attached.
                                    filterItems.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Type AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                            If filterItems.Any Then
                                ' Sort the Types
                                If _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically = True Then
                                    filterNode.Items.AddRange(filterItems.OrderBy(Function(item) item.Caption))
                                Else
                                    filterNode.Items.AddRange(filterItems)
                                End If
                            End If
                        End If
                    End If

                    ' Now list any genders used by these items
                    If ShowGenderFields Then
                        ' Gender and each later section repeat the Types pattern: reset to the
                        ' type node, add a group only if the attribute is used, then give each
                        ' attribute node children for the categories its items carry.
                        filterNode = parentFilterItem

                        If HasItems(gendersUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Gender, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Gender, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)
                            Dim filterItems As New List(Of FilterItemBase)

                            For Each attributeNumber As Integer In gendersUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Gender, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' Only items with both a category and this gender contribute
                                    ' children, so a gender used solely by uncategorised items
                                    ' gets a node with no children.
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasGenderAttribute AndAlso i.GenderAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    filterItems.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Gender AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                            ' Genders, like Categories and Types, honour
                            ' SortAttributesAlphabetically. Because the sort compares Caption, the
                            ' order then depends on the station's attribute names rather than
                            ' their numbers.
                            If filterItems.Any Then
                                ' Sort the Genders
                                If _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically = True Then
                                    filterNode.Items.AddRange(filterItems.OrderBy(Function(item) item.Caption))
                                Else
                                    filterNode.Items.AddRange(filterItems)
                                End If
                            End If
                        End If
                    End If

                    ' Now list any Eras used by these items
                    If ShowEraFields Then
                        ' Reset to the type node so the Era group becomes a sibling of the Gender
                        ' group rather than a child of it.
                        filterNode = parentFilterItem

                        If HasItems(erasUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Era, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Era, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)
                            Dim filterItems As New List(Of FilterItemBase)

                            For Each attributeNumber As Integer In erasUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Era, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' For example, era 4 used by items in categories 6, 2 and 6
                                    ' gets child nodes for categories 2 and 6.
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasEraAttribute AndAlso i.EraAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    filterItems.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Era AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                            ' Eras are the last section that gathers nodes in a list and can sort
                            ' them by caption.
                            If filterItems.Any Then
                                ' Sort the Eras
                                If _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically = True Then
                                    filterNode.Items.AddRange(filterItems.OrderBy(Function(item) item.Caption))
                                Else
                                    filterNode.Items.AddRange(filterItems)
                                End If
                            End If
                        End If
                    End If

                    ' Now list any Energies used by these items
                    If ShowEnergyFields Then
                        filterNode = parentFilterItem

                        If HasItems(energiesUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Energy, True)
                            ' From Energy onwards, nodes are added straight to the group as they
                            ' are built, with no intermediate list. These groups therefore stay in
                            ' ascending attribute-number order whatever
                            ' SortAttributesAlphabetically says.
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Energy, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In energiesUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Energy, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' Category children of an energy node are the distinct
                                    ' category numbers, ascending, of items that carry both a
                                    ' category and this energy number.
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasEnergyAttribute AndAlso i.EnergyAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' Because this is a direct add, siblings appear in the order
                                    ' of energiesUsed.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Energy AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' Now list any Tempos used by these items
                    If ShowTempoFields Then
                        ' Tempo follows the same direct-add pattern as Energy, so its group comes
                        ' after Energy within the type node.
                        filterNode = parentFilterItem

                        If HasItems(temposUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Tempo, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Tempo, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In temposUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Tempo, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' For example, tempo 3 on items in categories 9 and 1 gets
                                    ' children for categories 1 and 9.
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasTempoAttribute AndAlso i.TempoAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' Tempo nodes are added as built, in ascending tempo number.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Tempo AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' Now list any Textures used by these items
                    If ShowTextureFields Then
                        ' Texture follows the same direct-add pattern, placed after Tempo.
                        filterNode = parentFilterItem

                        If HasItems(texturesUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Texture, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Texture, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In texturesUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Texture, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasTextureAttribute AndAlso i.TextureAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' Textures whose station attribute lookup returned Nothing
                                    ' were skipped above, so the group may hold fewer nodes than
                                    ' texturesUsed has numbers.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Texture AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' Now list any Moods used by these items
                    If ShowMoodFields Then
                        ' Mood follows the same direct-add pattern, placed after Texture.
                        filterNode = parentFilterItem

                        If HasItems(moodsUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Mood, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Mood, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In moodsUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Mood, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasMoodAttribute AndAlso i.MoodAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' Mood nodes keep ascending mood-number order, since there is
                                    ' no sort step for this section.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Mood AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' Now list any Burnouts used by these items
                    If ShowBurnoutFields Then
                        ' Burnout is the last attribute group with category children, placed after
                        ' Mood.
                        filterNode = parentFilterItem

                        If HasItems(burnoutsUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Burnout, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Burnout, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In burnoutsUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Burnout, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    For Each subCategoryId As Integer In searchResultsOfThisType.Where(Function(i) i.HasCategoryAttribute AndAlso i.HasBurnoutAttribute AndAlso i.BurnoutAttribute.AttributeNumber = attributeNumber).OrderBy(Function(i) i.CategoryAttribute.AttributeNumber).Select(Function(i) i.CategoryAttribute.AttributeNumber).Distinct
                                        With foundFilterItem.Items
                                            Dim foundSubItem As New FilterStationAttribute(_MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, subCategoryId))
                                            foundSubItem.IsSearchResults = True
                                            foundSubItem.ParentFilterItem = New WeakReference(Of FilterItemBase)(foundFilterItem)
                                            .Add(foundSubItem)
                                        End With
                                    Next
                                    ' Burnout nodes are added in ascending burnout-number order,
                                    ' as built.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Burnout AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' Now list any Tags used by these items
                    If ShowTagFields Then
                        ' Put the tags in their own group after all the other attributes
                        filterNode = parentFilterItem

                        ' Tag nodes are leaves, so no category children are added. They appear in
                        ' the first-appearance order of tagsUsed, not sorted.
                        If HasItems(tagsUsed) Then
                            Dim description As String = _MyriadDatabaseBasic.GetAttributeTypeDescription(AttributeTypeInfo.AttributesTypeEnum.Tag, True)
                            filterNode = New FilterAttributeType(itemType, New AttributeTypeInfo(AttributeTypeInfo.AttributesTypeEnum.Tag, String.Format(My.Resources.PlayoutStringResources.AllValueText, description)))
                            parentFilterItem.Items.Add(filterNode)

                            For Each attributeNumber As Integer In tagsUsed
                                Dim attribute As StationAttribute = _MyriadDatabaseBasic.GetStationAttribute(_AttributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Tag, attributeNumber)
                                If attribute Is Nothing = False Then
                                    Dim foundFilterItem As New FilterStationAttribute(attribute)
                                    foundFilterItem.IsSearchResults = True
                                    foundFilterItem.ItemsLoaded = True
                                    ' Tags are added directly to their group, so
                                    ' SortAttributesAlphabetically has no effect on their order.
                                    filterNode.Items.Add(foundFilterItem)

                                    If Not DefaultSelectedStationAttribute Is Nothing Then
                                        ' Select the default node if there is one
                                        If DefaultSelectedStationAttribute.ItemType = itemType AndAlso
                                            DefaultSelectedStationAttribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Tag AndAlso
                                            DefaultSelectedStationAttribute.AttributeNumber = attributeNumber Then
                                            selectedFilterItem = foundFilterItem
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Finally, add the release years
                    filterNode = parentFilterItem

                    ' filterNode was just reset, so the years attach to the type node. The query
                    ' gives the distinct non-null FirstReleaseYear values, ascending; for example,
                    ' items with 1999, 1985, 1999 and Nothing give 1985, 1999.
                    Dim releaseYearsUsed As IEnumerable(Of Short?) = searchResultsOfThisType.Where(Function(i) (i.MediaItem.FirstReleaseYear Is Nothing) = False).OrderBy(Function(i) i.MediaItem.FirstReleaseYear).Select(Function(i) i.MediaItem.FirstReleaseYear).Distinct

                    If HasItems(releaseYearsUsed) Then
                        ' The "all years" node carries Nothing as its year, plus the item type.
                        ' Each actual year becomes a child under it.
                        Dim allYearsGroup As New MediaFilterYear(My.Resources.PlayoutStringResources.AllYearsText, Nothing, itemType)
                        allYearsGroup.IsSearchResults = True

                        With allYearsGroup.Items
                            For Each aYear As Short? In releaseYearsUsed
                                ' The caption is the year's text, so 1985 becomes "1985". Each
                                ' child also records itemType.
                                .Add(New MediaFilterYear(aYear.ToString, aYear, itemType) With {.IsSearchResults = True})
                            Next
                        End With

                        ' The years group always hangs from the type node itself, after every
                        ' attribute group.
                        filterNode.Items.Add(allYearsGroup)
                    End If


                    ' The type node is added to the tree only after all its children are in place,
                    ' so the bound collection gets one insert per media type.
                    searchResultsItems.Add(parentFilterItem)
                End If

            Next

            ' Only the local reference is dropped; SearchResultsTree.Items still holds the nodes
            ' just built.
            searchResultsItems = Nothing

            ' A new collection is built and assigned as a whole, rather than editing
            ' SelectedFilters in place.
            Dim newSelectedFilters As New ObservableCollection(Of Object)
            If selectedFilterItem Is Nothing = False Then
                ' The matched default node is expanded as well as selected.
                selectedFilterItem.IsExpanded = True
                newSelectedFilters.Add(selectedFilterItem)
            End If
            If newSelectedFilters.Count = 0 Then
                ' With no default match, the tree root itself becomes the selection, so
                ' SelectedFilters is never left empty on this path.
                newSelectedFilters.Add(SearchResultsTree)
            End If
            SelectedFilters = newSelectedFilters
            ' The limit reported by the search is copied as is. The reset branch sets it to 0
            ' instead.
            NumberOfResultsLimitedTo = searchResults.NumberOfResultsLimitedTo
        Else
            ' In this reset branch the list ends as Nothing, not empty; the check below treats
            ' both states alike.
            If _AllSearchResults Is Nothing = False Then
                _AllSearchResults.Clear()
            End If
            _AllSearchResults = Nothing

            ' The display items get a fresh, empty MediaItemsViewModel and the limit goes to 0.
            ' The search results tree and SelectedFilters are not changed in this branch.
            FilteredDisplayItems = New MediaItemsViewModel()
            NumberOfResultsLimitedTo = 0
        End If

        ' Covers three cases: the reset branch (Nothing), a search that matched no items, and
        ' missing station settings (empty list). In each case, listeners are told the selected
        ' media item is now Nothing.
        If _AllSearchResults Is Nothing OrElse _AllSearchResults.Count = 0 Then
            RaiseEvent SelectedMediaItemChangedEvent(Me, Nothing)
        End If

    End Sub

#End Region


End Class
