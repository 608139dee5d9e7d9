' This code lets the user edit one StationRules object for a station. Assigning StationRules
' builds an AttributeTypeViewModel for each item type and attribute type from the database's
' station attributes and the saved criteria, then PopulateAllItemsTree fills each model's Items
' with caption and attribute nodes. Picking a tree node goes through SelectNode, which sets
' SelectedNodeType, SelectedAttributeTypeVM, SelectedAttribute and SelectedRuleSet for the
' bindings. The virtual category's source categories and required attributes are held in two
' observable collections, and every edit to them schedules a delayed media search that fills the
' example items. OK validates every category rule set, copies the view models' criteria and the
' virtual selections back into StationRules.Settings, and writes them through ScheduleStorage. The
' public constructor must run before StationRules is set, because building the view models reads
' MyriadDatabase, StationInfo and both feature flags.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo

Namespace Schedule.Rules

  Partial Public Class StationRulesWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Property setters in this class call this only when a value changes, and the property name
    ''' strings they pass must match the bound property names exactly.
    ''' </summary>
    Protected Friend Overloads Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The window is passed in when the field is initialised. It is typed as Object, so
    ''' UserClickedOk and UserClickedCancel are late-bound calls. OK calls UserClickedOk only after
    ''' a successful write.
    ''' </summary>
    Private ReadOnly _WindowWatcher As Object = New WindowWatcher(Me)

    ''' <summary>
    ''' Set only through its backing field in the public constructor, together with StationInfo;
    ''' every database lookup in this class goes through it.
    ''' </summary>
    Public ReadOnly Property MyriadDatabase As MyriadDatabase

    Public ReadOnly Property StationInfo As StationInfo

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser
      Get
        Return _CurrentUser
      End Get
      Set(value As MyriadUser)
        ' The Is Nothing test avoids calling Equals on a null field. While the field is Nothing,
        ' every assignment raises the notification, even an assignment of Nothing. The
        ' reference-type setters below all use the same pattern.
        If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
          _CurrentUser = value
          NotifyPropertyChanged("CurrentUser")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that _StationRules_PropertyChanged can retitle the window when
    ''' RulesName changes. Assigning a new object moves the handler from the old instance to the new
    ''' one.
    ''' </summary>
    Private WithEvents _StationRules As StationRules
    Public Property StationRules As StationRules
      Get
        Return _StationRules
      End Get
      Set(value As StationRules)
        ' This setter is the main entry point: a different rules object rebuilds every attribute
        ' view model and the whole tree from scratch.
        If _StationRules Is Nothing OrElse Not _StationRules.Equals(value) Then
          _StationRules = value
          If Not _StationRules Is Nothing Then
            UpdateWindowTitle()
            ' The song categories model is built first and receives the song category rule-set
            ' dictionary. GetNewAttributeVM therefore creates any missing category rule set and
            ' adds it into StationRules itself.
            SongCategories = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Category, _StationRules.SongCategoriesRuleSet, _StationRules.Settings.SongCategoryCriteria)
            If Not SongCategories Is Nothing Then
              SongCategories.IsExpanded = True
            End If
            ' Type, Gender and Era models, and the virtual category, are built only with Schedule
            ' Plus. Otherwise those properties keep their previous value, which is Nothing on the
            ' first assignment. PopulateAllItemsTree and OkButton_Click test the same flag before
            ' touching them.
            If _SchedulePlusFeaturesEnabled Then
              ' Both flags must be on. IsExpanded is set without a null check because
              ' GetNewVirtualCategoryVM always returns a new object; it also replaces the two
              ' virtual selection collections.
              If _VirtualCategoriesEnabled Then
                VirtualSongCategory = GetNewVirtualCategoryVM(MediaItemTypes.Song, _StationRules.SongCategoriesRuleSet, _StationRules.Settings.VirtualSongCategoryCategories, _StationRules.Settings.VirtualSongCategoryAttributes, _StationRules.Settings.SongCategoryCriteria)
                VirtualSongCategory.IsExpanded = True
              End If
              ' Non-category models get Nothing for the rules dictionary, so they carry criteria
              ' only and no RuleSet.
              SongTypes = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Type, Nothing, _StationRules.Settings.SongTypeCriteria)
              SongGenders = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Gender, Nothing, _StationRules.Settings.SongGenderCriteria)
              SongEras = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Era, Nothing, _StationRules.Settings.SongEraCriteria)
            End If
            SongEnergys = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Energy, Nothing, _StationRules.Settings.SongEnergyCriteria)
            SongTempos = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Tempo, Nothing, _StationRules.Settings.SongTempoCriteria)
            SongTextures = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Texture, Nothing, _StationRules.Settings.SongTextureCriteria)
            SongMoods = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Mood, Nothing, _StationRules.Settings.SongMoodCriteria)
            SongBurnouts = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Burnout, Nothing, _StationRules.Settings.SongBurnoutCriteria)
            SongTags = GetNewAttributeVM(MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Tag, Nothing, _StationRules.Settings.SongTagCriteria)
            ' Link categories get their own rule-set dictionary, so missing link category sets are
            ' registered in StationRules in the same way as the song ones.
            LinkCategories = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Category, _StationRules.LinkCategoriesRuleSet, _StationRules.Settings.LinkCategoryCriteria)

            If _SchedulePlusFeaturesEnabled Then
              LinkTypes = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Type, Nothing, _StationRules.Settings.LinkTypeCriteria)
              LinkGenders = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Gender, Nothing, _StationRules.Settings.LinkGenderCriteria)
              LinkEras = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Era, Nothing, _StationRules.Settings.LinkEraCriteria)
            End If
            LinkEnergys = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Energy, Nothing, _StationRules.Settings.LinkEnergyCriteria)
            LinkTempos = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Tempo, Nothing, _StationRules.Settings.LinkTempoCriteria)
            LinkTextures = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Texture, Nothing, _StationRules.Settings.LinkTextureCriteria)
            LinkMoods = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Mood, Nothing, _StationRules.Settings.LinkMoodCriteria)
            LinkBurnouts = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Burnout, Nothing, _StationRules.Settings.LinkBurnoutCriteria)
            LinkTags = GetNewAttributeVM(MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Tag, Nothing, _StationRules.Settings.LinkTagCriteria)
            ' The tree is built only after every model exists, because it clears and refills each
            ' model's Items and reads its AllAttributes. Running it earlier would dereference
            ' models that are still Nothing.
            PopulateAllItemsTree()
            ' This points the detail panel at the song categories regardless of which tree node
            ' ended up selected.
            SelectedAttributeTypeVM = SongCategories
          End If
          ' The notification and the delayed example search run for any changed value, including
          ' Nothing. The search proceeds only when the virtual category node is the selected node.
          NotifyPropertyChanged("StationRules")
          UpdateVirtualCategoryItemsResultsDelayedAsync()
        End If
      End Set
    End Property

    ''' <summary>
    ''' Called from the constructor, from the StationRules setter and on every RulesName change, so
    ''' the title always reflects the current name.
    ''' </summary>
    Private Sub UpdateWindowTitle()
      Dim windowTitle As String = RuleResources.StationRulesText

      ' VB string comparison treats Nothing as an empty string, so a missing StationRules and an
      ' empty name both fail this test. For a name of Weekday, the text becomes the resource text
      ' followed by a space and "Weekday" in quotes, and GetWindowTitle then combines that with
      ' the station.
      If StationRules?.RulesName > "" Then
        windowTitle = windowTitle & " """ & StationRules.RulesName & """"
      End If
      Me.Title = GetWindowTitle(windowTitle, Me.StationInfo)
    End Sub

    ''' <summary>
    ''' Builds one AttributeDetails for each station attribute of the requested item and attribute
    ''' type, seeded from saved criteria. Category attributes also get item counts and a RuleSet,
    ''' and any RuleSet missing from the passed dictionary is created and stored back into it.
    ''' </summary>
    Private Function GetNewAttributeVM(itemType As MyriadCore6.MediaItemTypes,
                                       attributeType As AttributeTypeInfo.AttributesTypeEnum,
                                       rules As Dictionary(Of Integer, RuleSet),
                                       attributeCriteria As Dictionary(Of Integer, PerAttributeCriteria)) As AttributeTypeViewModel
      Dim stationAttributesId As Integer = Me.MyriadDatabase.GetStationAttributesId(Me.StationInfo.StationId)
      Dim result As New AttributeTypeViewModel() With {.ItemType = itemType, .AttributeType = attributeType}
      With result
        ' If the database is missing or returns no attributes, the caller still gets a non-null
        ' model, but its AllAttributes is empty.
        Dim stationAttributes = MyriadDatabase?.GetStationAttributes(stationAttributesId, itemType, attributeType, True)
        If Not stationAttributes Is Nothing Then
          ' Only song categories get the virtual category appended to the fetched list. It then
          ' receives an AttributeDetails, criteria and a rule set exactly like a real category.
          If VirtualCategoriesEnabled AndAlso itemType = MediaItemTypes.Song AndAlso attributeType = AttributeTypeInfo.AttributesTypeEnum.Category Then
            stationAttributes.Add(DbCoreShared.GetNewVirtualCategoryStationAttribute(stationAttributesId, itemType))
          End If

          For Each stationAttribute In stationAttributes
            Dim Attribute1 As New AttributeDetails(stationAttribute)

            Dim criteriaEntry As PerAttributeCriteria = Nothing
            ' attributeCriteria must not be Nothing; it is keyed by attribute number. Attributes
            ' with no saved entry keep AttributeDetails defaults. Tag criteria are applied without
            ' the station attribute list.
            If attributeCriteria.TryGetValue(stationAttribute.AttributeNumber, criteriaEntry) Then
              ' Copy the old criteria to the AttributeDetails
              Attribute1.SetFromCriteria(criteriaEntry, If(attributeType = AttributeTypeInfo.AttributesTypeEnum.Tag, Nothing, stationAttributes))
            End If
            ' Only categories get counts and rule sets; every other attribute type skips straight
            ' to being added.
            If attributeType = AttributeTypeInfo.AttributesTypeEnum.Category Then
              ' Numbers 1 and up get their schedulable count and average length from
              ' ScheduleStorage. Number -101 gets an ItemCount of -1 without a lookup;
              ' GetNewVirtualCategoryVM uses the same number as its criteria key. Zero and other
              ' negative numbers keep the default counts.
              If stationAttribute.AttributeNumber >= 1 Then
                Dim countInfo = Me.MyriadDatabase.ScheduleStorage.GetItemCountInfoForCategory(stationAttribute.StationId, itemType, stationAttribute.AttributeNumber)
                Attribute1.ItemCount = countInfo.SchedulableItemCount
                Attribute1.AverageLength = countInfo.SchedulableAverageLength
              ElseIf stationAttribute.AttributeNumber = -101 Then
                Attribute1.ItemCount = -1
              End If
              If Not rules Is Nothing Then
                ' VB writes the out value back into the RuleSet property after the call, so a hit
                ' attaches the stored set directly. For example, attribute 7 with no entry gets a
                ' new set built for item type, Attribute, 0 and 7, is filled with all rules, and
                ' is stored at rules(7).
                If Not rules.TryGetValue(stationAttribute.AttributeNumber, Attribute1.RuleSet) Then
                  ' The new RuleSet is also added to the rules dictionary, so the save-time checks
                  ' and the save itself include it.
                  Attribute1.RuleSet = New RuleSet(itemType, RuleSet.SetTypeEnum.Attribute, 0, stationAttribute.AttributeNumber)
                  Attribute1.RuleSet.EnsureHasAllRules(_SchedulePlusFeaturesEnabled)
                  rules(stationAttribute.AttributeNumber) = Attribute1.RuleSet
                End If
              End If
            End If
            ' Every attribute is added, whether or not it had saved criteria or a count.
            .AllAttributes.Add(Attribute1)
          Next
        End If
      End With
      Return result
    End Function

    ''' <summary>
    ''' Builds the single model for the song virtual category node, with its own AttributeDetails,
    ''' criteria read under key -101, and a RuleSet. As a side effect, it replaces the two virtual
    ''' selection properties with the saved lists, each resolved against the station's current
    ''' attributes.
    ''' </summary>
    Private Function GetNewVirtualCategoryVM(itemType As MyriadCore6.MediaItemTypes,
                                             rules As Dictionary(Of Integer, RuleSet),
                                             selectedCategories As List(Of SimpleItemAttribute),
                                             selectedAttributes As List(Of SimpleItemAttribute),
                                             attributeCriteria As Dictionary(Of Integer, PerAttributeCriteria)) As VirtualCategoryViewModel
      ' IntegerTag carries SongVirtualCategorySelectionCriteria. Through SelectNode this becomes
      ' the node type for which the delayed example search is allowed to run.
      Dim result As New VirtualCategoryViewModel() With {.ItemType = itemType, .AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category, .IntegerTag = SelectedNodeTypeEnum.SongVirtualCategorySelectionCriteria}
      With result
        Dim virtualCatDetails As New AttributeDetails(DbCoreShared.GetNewVirtualCategoryStationAttribute(Me.StationInfo.StationId, itemType))
        ' The description is overwritten so that the node shows the virtual category rules caption
        ' instead of the attribute's own text.
        virtualCatDetails.Attribute.Description = RuleResources.VirtualCategoryRulesText

        Dim criteriaEntry As PerAttributeCriteria = Nothing
        If attributeCriteria.TryGetValue(-101, criteriaEntry) Then
          ' Copy the old criteria to the AttributeDetails
          virtualCatDetails.SetFromCriteria(criteriaEntry, Nothing)
        End If

        .AttributeDetails = virtualCatDetails
        If Not rules Is Nothing Then
          ' A set found here is the one held in the dictionary. A set created here stays only on
          ' these details and is not added to the dictionary, unlike in GetNewAttributeVM.
          If Not rules.TryGetValue(virtualCatDetails.Attribute.AttributeNumber, virtualCatDetails.RuleSet) Then
            virtualCatDetails.RuleSet = New RuleSet(itemType, RuleSet.SetTypeEnum.Attribute, 0, virtualCatDetails.Attribute.AttributeNumber)
            virtualCatDetails.RuleSet.EnsureHasAllRules(_SchedulePlusFeaturesEnabled)
          End If
        End If
        ' Fetches the station's attributes of every type, because saved selections can reference
        ' any attribute type, not just categories.
        Dim stationAttributes = MyriadDatabase?.GetAllStationAttributes(Me.StationInfo.StationId, True)
        If Not stationAttributes Is Nothing Then
          If HasItems(selectedCategories) Then
            Dim tmpList = New List(Of StationAttribute)
            ' Each saved entry is matched to a current song station attribute by type and number.
            ' An entry with no match is dropped from the list.
            tmpList.AddRange(From attribute In selectedCategories Select stationAttributes.Where(Function(a) a.ItemType = MyriadCore6.MediaItemTypes.Song AndAlso
                                                                                                 a.AttributeType = attribute.AttributeType AndAlso
                                                                                                 a.AttributeNumber = attribute.AttributeNumber).FirstOrDefault())
            tmpList.RemoveAll(Function(a) a Is Nothing)
            ' When no categories were saved, the property keeps its current collection, which is
            ' the empty one created by the field initialiser on first load.
            VirtualSongCategorySelectedCategories = New ObjectModel.ObservableCollection(Of StationAttribute)(tmpList)
          End If

          If HasItems(selectedAttributes) Then
            Dim tmpList = New List(Of StationAttribute)
            ' Required attributes are matched against current song attributes in the same way as
            ' the source categories, and unmatched entries are dropped the same way.
            tmpList.AddRange(From attribute In selectedAttributes Select stationAttributes.Where(Function(a) a.ItemType = MyriadCore6.MediaItemTypes.Song AndAlso
                                                                                                 a.AttributeType = attribute.AttributeType AndAlso
                                                                                                 a.AttributeNumber = attribute.AttributeNumber).FirstOrDefault())
            tmpList.RemoveAll(Function(a) a Is Nothing)

            ' Groups the matches by attribute type in saved order. For example, saved Tempo 2,
            ' Mood 1 and Tempo 5 produce a Tempo group holding 2 and 5 and a Mood group holding 1,
            ' and each becomes one AttributesGroup in the dictionary.
            Dim tmp2AA = From a In tmpList
                         Group By a.AttributeType Into Group

            Dim tmpDict = New ObservableDictionary(Of AttributeTypeInfo.AttributesTypeEnum, AttributesGroup)

            For Each keyValue In tmp2AA
              Dim newGroup = New AttributesGroup() With {
                .AttributeType = New AttributeTypeInfo(keyValue.AttributeType, EnumFunctions.EnumDescription(keyValue.AttributeType)),
                .SelectedAttributes = New ObjectModel.ObservableCollection(Of StationAttribute)(keyValue.Group.ToList)}
              tmpDict.Add(keyValue.AttributeType, newGroup)
            Next
            VirtualSongCategorySelectedAttributes = tmpDict
          End If
        End If
      End With
      Return result
    End Function

    Private _VirtualCategoriesEnabled As Boolean
    ''' <summary>
    ''' Read only when StationRules is assigned and inside GetNewAttributeVM, so changing it later
    ''' does not rebuild existing models.
    ''' </summary>
    Public Property VirtualCategoriesEnabled As Boolean
      Get
        Return _VirtualCategoriesEnabled
      End Get
      Set(value As Boolean)
        If Not _VirtualCategoriesEnabled.Equals(value) Then
          _VirtualCategoriesEnabled = value
          NotifyPropertyChanged("VirtualCategoriesEnabled")
        End If
      End Set
    End Property

    Private _SchedulePlusFeaturesEnabled As Boolean
    ''' <summary>
    ''' Set once by the constructor. It decides which models and tree branches are built, which
    ''' rules are allowed at save, and whether the virtual selections are written back.
    ''' </summary>
    Public Property SchedulePlusFeaturesEnabled As Boolean
      Get
        Return _SchedulePlusFeaturesEnabled
      End Get
      Private Set(value As Boolean)
        If Not _SchedulePlusFeaturesEnabled.Equals(value) Then
          _SchedulePlusFeaturesEnabled = value
          NotifyPropertyChanged("SchedulePlusFeaturesEnabled")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Validates every category rule set, copies edits back into StationRules.Settings, and then
    ''' writes. Any failed check shows one message and returns before anything is copied or written.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object,
                               e As RoutedEventArgs) Handles OkButton.Click
      ' Assumes StationRules has been assigned. A blank or whitespace-only name blocks the save.
      Dim rules = _StationRules

      If String.IsNullOrWhiteSpace(rules.RulesName) Then
        MessageBox.Show(RuleResources.YouMustEnterNameForThisSetStationRulesText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If

      For Each aRuleSet In rules.SongCategoriesRuleSet.Values
        Dim attribute = SongCategories.AllAttributes.FirstOrDefault(Function(a) a.Attribute.AttributeNumber = aRuleSet.AttributeNumber)
        ' Zero means the rule list has no conflict. Any other value is shown as the conflicting
        ' id, alongside the category description, or the bare attribute number if no loaded
        ' attribute matches.
        Dim conflictId = StationRulesShared.CheckStationRulesListForConflicts(aRuleSet.Rules.ToList)
        If Not conflictId = 0 Then
          MessageBox.Show(String.Format(RuleResources.SongCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText, If(attribute Is Nothing, CType(aRuleSet.AttributeNumber, Object), attribute.Attribute.Description), conflictId), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
        ' Without Schedule Plus, any rule flagged as a Schedule Plus rule blocks the save. Names
        ' are gathered one per line with five leading spaces, so rules A and B give two indented
        ' lines that are passed, with vbLf, into the message format.
        If Not SchedulePlusFeaturesEnabled Then
          Dim SchedulePlusRulesFound As New Text.StringBuilder("")
          For Each attributeRule In aRuleSet.Rules
            If attributeRule.IsSchedulePlusRule Then
              SchedulePlusRulesFound.AppendLine(String.Format("     {0}", attributeRule.RuleName))
            End If
          Next
          If SchedulePlusRulesFound.Length > 0 Then
            MessageBox.Show(String.Format(RuleResources.SongCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeatureText, If(attribute Is Nothing, CType(aRuleSet.AttributeNumber, Object), attribute.Attribute.Description), SchedulePlusRulesFound.ToString(), vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
          End If
        End If
      Next

      ' Link category rule sets go through the same conflict and Schedule Plus checks, with
      ' link-specific messages.
      For Each aRuleSet In rules.LinkCategoriesRuleSet.Values
        Dim attribute = LinkCategories.AllAttributes.FirstOrDefault(Function(a) a.Attribute.AttributeNumber = aRuleSet.AttributeNumber)
        Dim conflictId = StationRulesShared.CheckStationRulesListForConflicts(aRuleSet.Rules.ToList)
        If Not conflictId = 0 Then
          MessageBox.Show(String.Format(RuleResources.LinkCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText, If(attribute Is Nothing, CType(aRuleSet.AttributeNumber, Object), attribute.Attribute.Description), conflictId), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
        If Not SchedulePlusFeaturesEnabled Then
          Dim SchedulePlusRulesFound As New Text.StringBuilder("")
          For Each attributeRule In aRuleSet.Rules
            If attributeRule.IsSchedulePlusRule Then
              SchedulePlusRulesFound.AppendLine(String.Format("     {0}", attributeRule.RuleName))
            End If
          Next
          If SchedulePlusRulesFound.Length > 0 Then
            MessageBox.Show(String.Format(RuleResources.LinkCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeatureText, If(attribute Is Nothing, CType(aRuleSet.AttributeNumber, Object), attribute.Attribute.Description), SchedulePlusRulesFound.ToString(), vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
          End If
        End If
      Next

      ' The virtual selections are written back only with Schedule Plus. Both lists are rebuilt
      ' from scratch each time, and the attribute groups are flattened into a single list of type
      ' and number pairs.
      If _SchedulePlusFeaturesEnabled Then
        _StationRules.Settings.VirtualSongCategoryCategories = New List(Of SimpleItemAttribute)
        _StationRules.Settings.VirtualSongCategoryCategories.AddRange(From attribute In VirtualSongCategorySelectedCategories Select New SimpleItemAttribute With {.AttributeType = attribute.AttributeType, .AttributeNumber = attribute.AttributeNumber})
        _StationRules.Settings.VirtualSongCategoryAttributes = New List(Of SimpleItemAttribute)
        For Each attribute In VirtualSongCategorySelectedAttributes.Values
          _StationRules.Settings.VirtualSongCategoryAttributes.AddRange(From a In attribute.SelectedAttributes Select New SimpleItemAttribute With {.AttributeType = a.AttributeType, .AttributeNumber = a.AttributeNumber})
        Next
      End If

      ' For each item type and each attribute model, every attribute whose number already has an
      ' entry in Settings is passed to SetIntoCriteria. Attributes with no entry are skipped, and
      ' the ?. skips a whole type when GetAttributeTypeCriteria returns Nothing.
      For Each itemType In {MyriadItemTypes.Song, MyriadItemTypes.Link}
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongCategories, _LinkCategories).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Category)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        ' This guard mirrors the one in the StationRules setter. Without Schedule Plus these
        ' models are Nothing, and reading AllAttributes on them would throw.
        If _SchedulePlusFeaturesEnabled Then
          For Each attribute In If(itemType = MyriadItemTypes.Song, _SongTypes, _LinkTypes).AllAttributes
            Dim criteria As PerAttributeCriteria = Nothing
            If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Type)?.
                                 TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
              attribute.SetIntoCriteria(criteria, Nothing)
            End If
          Next
          For Each attribute In If(itemType = MyriadItemTypes.Song, _SongGenders, _LinkGenders).AllAttributes
            Dim criteria As PerAttributeCriteria = Nothing
            If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Gender)?.
                                 TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
              attribute.SetIntoCriteria(criteria, Nothing)
            End If
          Next
          For Each attribute In If(itemType = MyriadItemTypes.Song, _SongEras, _LinkEras).AllAttributes
            Dim criteria As PerAttributeCriteria = Nothing
            If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Era)?.
                                 TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
              attribute.SetIntoCriteria(criteria, Nothing)
            End If
          Next
        End If
        ' Energy, Tempo, Texture, Mood, Burnout and Tag models are always built, so they are
        ' copied back unconditionally.
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongEnergys, _LinkEnergys).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Energy)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongTempos, _LinkTempos).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Tempo)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongTextures, _LinkTextures).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Texture)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongMoods, _LinkMoods).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Mood)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongBurnouts, _LinkBurnouts).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Burnout)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
        For Each attribute In If(itemType = MyriadItemTypes.Song, _SongTags, _LinkTags).AllAttributes
          Dim criteria As PerAttributeCriteria = Nothing
          If _StationRules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Tag)?.
                               TryGetValue(attribute.Attribute.AttributeNumber, criteria) Then
            attribute.SetIntoCriteria(criteria, Nothing)
          End If
        Next
      Next

      ' OK is disabled around the write and re-enabled whatever the outcome, so a failed save
      ' leaves the window open and usable for another attempt.
      Me.OkButton.IsEnabled = False

      Dim status = Me.MyriadDatabase.ScheduleStorage.WriteStationRules(_StationRules, WriteFlags.None)

      Me.OkButton.IsEnabled = True

      ' A Nothing status or a False result leaves the window open. Only success reports OK to the
      ' watcher and closes the window.
      If status?.Result Then
        _WindowWatcher.UserClickedOk()
        Me.Close()
      End If
    End Sub

    Private Sub CancelButton_Click(sender As Object,
                                   e As RoutedEventArgs) Handles CancelButton.Click
      ' Closes without writing. The Closing handler still runs and saves the tree's expanded
      ' states.
      _WindowWatcher.UserClickedCancel()
      Me.Close()
    End Sub

    Private Sub New()
      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Stores the database and station before setting the flags and user. Nothing here loads rules,
    ''' so the caller must assign StationRules afterwards to build the view models and the tree.
    ''' </summary>
    Public Sub New(database As MyriadDatabase,
                   stationInfo As StationInfo,
                   currentUser As MyriadUser,
                   schedulePlusEnabled As Boolean,
                   virtualCategoriesEnabled As Boolean)
      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      _MyriadDatabase = database
      NotifyPropertyChanged("MyriadDatabase")
      _StationInfo = stationInfo
      NotifyPropertyChanged("stationInfo")
      ' Both flags must be set before StationRules is assigned, because the setter reads them to
      ' decide which models to build.
      Me.VirtualCategoriesEnabled = virtualCategoriesEnabled
      Me.SchedulePlusFeaturesEnabled = schedulePlusEnabled
      Me.CurrentUser = currentUser
      ' StationRules is still Nothing at this point, so the title has no rules name until rules
      ' are assigned.
      UpdateWindowTitle()
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
      ' The background hook is added only for the dark theme.
      If TelerikMethods.Current.IsDarkTheme Then
        BackgroundColourManager.HookWindowForBackground(Me)
      End If
    End Sub


    Private Sub StationRulesWindow_Loaded(sender As Object,
                                          e As RoutedEventArgs) Handles Me.Loaded
      ' This allows the WPF binding of DateTime objects to display
      ' based on the current culture instead of an unchangeable en-US culture
      Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    ''' <summary>
    ''' When a tree regains focus, SelectNode runs again on its current selection, so the detail
    ''' panel follows the focused tree.
    ''' </summary>
    Private Sub TreeView_GotFocus(sender As Object,
                                  e As RoutedEventArgs)
      If TypeOf (sender) Is Telerik.Windows.Controls.RadTreeView Then
        Dim treeView As Telerik.Windows.Controls.RadTreeView = DirectCast(sender, Telerik.Windows.Controls.RadTreeView)
        SelectNode(treeView.SelectedItem)
      End If
    End Sub

    ''' <summary>
    ''' Only the first newly added item is used. A change that only removes items leaves the
    ''' selection properties unchanged.
    ''' </summary>
    Private Sub TreeView_SelectionChanged(sender As Object,
                                          e As SelectionChangedEventArgs)
      If Not e.AddedItems Is Nothing AndAlso Not e.AddedItems.Count = 0 Then
        Dim selectedItem As Object = e.AddedItems(0)
        SelectNode(selectedItem)
      End If
    End Sub

    Private _SelectedNode As Object
    ''' <summary>
    ''' Set only by PopulateAllItemsTree for the song goals caption; SelectNode does not update it.
    ''' </summary>
    Public Property SelectedNode As Object
      Get
        Return _SelectedNode
      End Get
      Set(value As Object)
        If _SelectedNode Is Nothing OrElse Not _SelectedNode.Equals(value) Then
          _SelectedNode = value
          NotifyPropertyChanged("SelectedNode")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Maps a tree node to the four selection properties the detail panel binds to. For
    ''' FilterItemBase nodes, the type of the node's Tag is tested first, then the type of the node
    ''' itself.
    ''' </summary>
    Private Sub SelectNode(selectedItem As Object)
      If Not selectedItem Is Nothing Then
        If TypeOf selectedItem Is FilterItemBase Then
          With CType(selectedItem, FilterItemBase)
            ' Every FilterItemBase node sets the node type from its IntegerTag before its Tag is
            ' examined.
            SelectedNodeType = CType(.IntegerTag, SelectedNodeTypeEnum)
            ' Caption nodes tagged with a view model select the whole attribute type and clear any
            ' single attribute and rule set.
            If TypeOf .Tag Is AttributeTypeViewModel Then
              SelectedAttributeTypeVM = CType(.Tag, AttributeTypeViewModel)
              SelectedAttribute = Nothing
              SelectedRuleSet = Nothing
            ElseIf TypeOf .Tag Is VirtualCategoryViewModel Then
              SelectedAttributeTypeVM = CType(.Tag, AttributeTypeViewModel)
              SelectedAttribute = Nothing
              SelectedRuleSet = Nothing
            ElseIf TypeOf .Tag Is AttributeDetails Then
              Dim details As AttributeDetails = CType(.Tag, AttributeDetails)
              SelectedAttribute = details
              SelectedRuleSet = details.RuleSet
              SelectedAttributeTypeVM = Nothing
            ElseIf TypeOf .Tag Is RuleSet Then
              SelectedRuleSet = CType(.Tag, RuleSet)
              SelectedAttributeTypeVM = Nothing
              SelectedAttribute = Nothing
            ElseIf TypeOf (selectedItem) Is VirtualCategoryViewModel Then
              SelectedAttributeTypeVM = CType(.Tag, AttributeTypeViewModel)
              SelectedAttribute = Nothing
              SelectedRuleSet = Nothing
              If Not HasItems(VirtualCategoryExampleItems) Then
                UpdateVirtualCategoryItemsResultsDelayedAsync()
              End If
            ElseIf TypeOf (selectedItem) Is FilterItemCaption AndAlso .Items.Count > 0 Then
              .Items.FirstOrDefault().IsSelected = True
              SelectedAttributeTypeVM = Nothing
              SelectedAttribute = Nothing
              SelectedRuleSet = Nothing
              SelectedNodeType = SelectedNodeTypeEnum.None
            End If
          End With
        Else
          ' Nodes that are not FilterItemBase clear everything. A plain TreeViewItem additionally
          ' hands selection to its first child when that child is a FilterItemBase.
          SelectedNodeType = SelectedNodeTypeEnum.None
          SelectedRuleSet = Nothing
          SelectedAttributeTypeVM = Nothing
          SelectedAttribute = Nothing
          If TypeOf (selectedItem) Is Controls.TreeViewItem Then
            With CType(selectedItem, Controls.TreeViewItem)
              If Not .Items Is Nothing AndAlso
                  .Items.Count > 0 AndAlso
                  TypeOf (.Items(0)) Is FilterItemBase Then
                CType(.Items(0), FilterItemBase).IsSelected = True
              End If
            End With
          End If
        End If
      Else
        ' A Nothing node clears the node type, rule set and attribute type model;
        ' SelectedAttribute keeps its previous value.
        SelectedNodeType = SelectedNodeTypeEnum.None
        SelectedRuleSet = Nothing
        SelectedAttributeTypeVM = Nothing
      End If
    End Sub

    ''' <summary>
    ''' Values travel as an Integer in FilterItemBase.IntegerTag and are cast back in SelectNode.
    ''' PopulateAllItemsTree assigns follow types only to Type, Gender and Era, never
    ''' LinkTemposFollow.
    ''' </summary>
    Public Enum SelectedNodeTypeEnum As Integer
      None = 0
      SongCategoryGoals = 1
      SongCategoryRules = 2
      SongVirtualCategorySelectionCriteria = 3
      LinkCategoryGoals = 4
      LinkCategoryRules = 5
      SongTypesMinMax = 6
      SongTypesFollow = 7
      LinkTypesMinMax = 8
      LinkTypesFollow = 9
      SongGendersMinMax = 10
      SongGendersFollow = 11
      LinkGendersMinMax = 12
      LinkGendersFollow = 13
      SongErasMinMax = 14
      SongErasFollow = 15
      LinkErasMinMax = 16
      LinkErasFollow = 17
      SongEnergys = 18
      LinkEnergys = 19
      SongTempos = 20
      LinkTempos = 21
      LinkTemposFollow = 22
      SongTextures = 23
      LinkTextures = 24
      SongMoods = 25
      LinkMoods = 26
      SongBurnouts = 27
      LinkBurnouts = 28
      SongTagsMax = 29
      LinkTagsMax = 30
    End Enum

    Private _SelectedNodeType As SelectedNodeTypeEnum
    Public Property SelectedNodeType As SelectedNodeTypeEnum
      Get
        Return _SelectedNodeType
      End Get
      Set(value As SelectedNodeTypeEnum)
        ' The two read-only properties derived from the node type are notified along with it.
        If Not _SelectedNodeType.Equals(value) Then
          _SelectedNodeType = value
          NotifyPropertyChanged("SelectedNodeType")
          NotifyPropertyChanged("ShowWeightingColumn")
          NotifyPropertyChanged("SelectedNodeIsCharacteristic")
        End If
      End Set
    End Property

    ''' <summary>
    ''' True for exactly ten node types: the Energy, Tempo, Texture, Mood and Burnout nodes of songs
    ''' and links. Tag, category and min/max type, gender and era nodes give False.
    ''' </summary>
    Public ReadOnly Property SelectedNodeIsCharacteristic As Boolean
      Get
        With _SelectedNodeType
          If .Equals(SelectedNodeTypeEnum.SongEnergys) OrElse
              .Equals(SelectedNodeTypeEnum.LinkEnergys) OrElse
              .Equals(SelectedNodeTypeEnum.SongTempos) OrElse
              .Equals(SelectedNodeTypeEnum.LinkTempos) OrElse
              .Equals(SelectedNodeTypeEnum.SongTextures) OrElse
              .Equals(SelectedNodeTypeEnum.LinkTextures) OrElse
              .Equals(SelectedNodeTypeEnum.SongMoods) OrElse
              .Equals(SelectedNodeTypeEnum.LinkMoods) OrElse
              .Equals(SelectedNodeTypeEnum.SongBurnouts) OrElse
              .Equals(SelectedNodeTypeEnum.LinkBurnouts) Then
            Return True
          End If
        End With
        Return False
      End Get
    End Property

    Private _SelectedAttributeTypeVM As AttributeTypeViewModel
    Public Property SelectedAttributeTypeVM As AttributeTypeViewModel
      Get
        Return _SelectedAttributeTypeVM
      End Get
      Set(value As AttributeTypeViewModel)
        If _SelectedAttributeTypeVM Is Nothing OrElse Not _SelectedAttributeTypeVM.Equals(value) Then
          _SelectedAttributeTypeVM = value
          NotifyPropertyChanged("SelectedAttributeTypeVM")
          ' Makes controls bound to ZeroWeightingsCommand re-run CanZeroWeightings, so the button
          ' follows the newly selected attribute type.
          ZeroWeightingsCommand.RaiseCanExecuteChanged()
        End If
      End Set
    End Property

    Private _SelectedRuleSet As RuleSet
    Public Property SelectedRuleSet As RuleSet
      Get
        Return _SelectedRuleSet
      End Get
      Set(value As RuleSet)
        If _SelectedRuleSet Is Nothing OrElse Not _SelectedRuleSet.Equals(value) Then
          _SelectedRuleSet = value
          NotifyPropertyChanged("SelectedRuleSet")
        End If
      End Set
    End Property

    Private _SelectedAttribute As AttributeDetails
    Public Property SelectedAttribute As AttributeDetails
      Get
        Return _SelectedAttribute
      End Get
      Set(value As AttributeDetails)
        If _SelectedAttribute Is Nothing OrElse Not _SelectedAttribute.Equals(value) Then
          _SelectedAttribute = value
          NotifyPropertyChanged("SelectedAttribute")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Only the song and link Category Goals nodes show the weighting column.
    ''' </summary>
    Public ReadOnly Property ShowWeightingColumn As Boolean
      Get
        With SelectedNodeType
          If .Equals(SelectedNodeTypeEnum.SongCategoryGoals) OrElse
              .Equals(SelectedNodeTypeEnum.LinkCategoryGoals) Then
            Return True
          End If
        End With
        Return False
      End Get
    End Property

    ''' <summary>
    ''' Rebuilds the Items of every attribute model: for each item type, a goals caption, an
    ''' optional virtual category node and a rules caption with one leaf per category, then a
    ''' min/max caption per other attribute type plus follow-rule leaves for Type, Gender and Era.
    ''' </summary>
    Private Sub PopulateAllItemsTree()
      Dim stationId As Integer 'The station whose Attributes we wish to obtain
      Dim budgetsTitleFound As Boolean
      Dim stationAttributesId As Integer

      ' Without a database the tree is left as it was.
      If Not Me.MyriadDatabase Is Nothing Then
        stationId = Me.StationInfo.FamilyStationId
        stationAttributesId = Me.MyriadDatabase.GetStationAttributesId(stationId)

        ' Tracks whether a node has already been marked selected, so only one node starts
        ' selected. The song goals caption is created first and always takes that selection.
        budgetsTitleFound = False
        For Each itemType In {MediaItemTypes.Song, MediaItemTypes.Link}
          Dim attributeTypeVM = If(itemType = MediaItemTypes.Song, SongCategories, LinkCategories)
          ' Items are cleared first, so assigning StationRules again rebuilds the tree instead of
          ' duplicating it.
          With attributeTypeVM.Items
            .Clear()
            ' The caption's Tag is the model, so SelectNode selects the whole category model and
            ' the goals node type.
            Dim caption As New FilterMinMaxItemCaption(DatabaseResources.CategoryGoalsText, If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongCategoryGoals, SelectedNodeTypeEnum.LinkCategoryGoals), attributeTypeVM)
            If Not budgetsTitleFound Then
              caption.IsSelected = True
              budgetsTitleFound = True
            End If
            .Add(caption)
            ' SelectNode is called directly so that the selection properties match the song goals
            ' caption as soon as the tree exists.
            If itemType = MediaItemTypes.Song Then
              SelectedNode = caption
              SelectNode(caption)
            End If
            ' The virtual category node sits between the goals caption and the rules caption, and
            ' only for songs.
            If SchedulePlusFeaturesEnabled AndAlso itemType = MediaItemTypes.Song AndAlso Not VirtualSongCategory Is Nothing Then
              .Add(VirtualSongCategory)
            End If

            Dim rulesTitleFilterItemCaption As New FilterItemCaption(RuleResources.CategoryRulesText)
            With rulesTitleFilterItemCaption
              If Not _CurrentUser Is Nothing Then
                ' This preference key must equal the literal key that StationRulesWindow_Closing
                ' writes back, for example RulesEditorSongCategoryRulesIsExpanded for songs.
                ' Without a user, the default expansion applies.
                .IsExpanded = CBool(_CurrentUser.Preferences.ScheduleEdit.CustomPreference($"RulesEditor{itemType.EnumName}CategoryRulesIsExpanded", True))
              End If
              For Each attributeDetails In attributeTypeVM.AllAttributes
                Dim stationAttribute As StationAttribute = attributeDetails.Attribute
                If Not stationAttribute Is Nothing Then
                  ' Each category leaf carries the category rules node type and the count found by
                  ' GetNewAttributeVM. Its Tag is the details, so selecting it exposes that
                  ' category's RuleSet.
                  Dim newItem = New FilterStationAttribute(stationAttribute, If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongCategoryRules, SelectedNodeTypeEnum.LinkCategoryRules)) With {.ItemCount = attributeDetails.ItemCount}
                  Dim attributeRuleSet = If(itemType = MediaItemTypes.Link, _StationRules.LinkCategoriesRuleSet, _StationRules.SongCategoriesRuleSet)

                  newItem.Tag = attributeDetails
                  .Items.Add(newItem)
                  If budgetsTitleFound = False AndAlso .Items.Count = 1 Then
                    newItem.IsSelected = True
                    budgetsTitleFound = True
                  End If
                End If
              Next
            End With
            ' The rules caption is added last. StationRulesWindow_Closing reads the last item to
            ' save its expanded state, so nothing may be appended after it.
            .Add(rulesTitleFilterItemCaption)
          End With
          Dim attributeTypes As New List(Of AttributeTypeInfo.AttributesTypeEnum)
          ' Type, Gender and Era come first and only with Schedule Plus; the other six types
          ' follow in fixed order.
          If _SchedulePlusFeaturesEnabled Then
            attributeTypes.AddRange({AttributeTypeInfo.AttributesTypeEnum.Type, AttributeTypeInfo.AttributesTypeEnum.Gender, AttributeTypeInfo.AttributesTypeEnum.Era})
          End If
          attributeTypes.AddRange({AttributeTypeInfo.AttributesTypeEnum.Energy, AttributeTypeInfo.AttributesTypeEnum.Tempo, AttributeTypeInfo.AttributesTypeEnum.Texture, AttributeTypeInfo.AttributesTypeEnum.Mood, AttributeTypeInfo.AttributesTypeEnum.Burnout, AttributeTypeInfo.AttributesTypeEnum.Tag})
          For Each attrType In attributeTypes
            Dim minMaxSelectedNodeType = SelectedNodeTypeEnum.None
            Dim followSelectedNodeType = SelectedNodeTypeEnum.None
            Dim typeViewModel As AttributeTypeViewModel = Nothing
            Select Case attrType
              Case AttributeTypeInfo.AttributesTypeEnum.Type
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongTypesMinMax, SelectedNodeTypeEnum.LinkTypesMinMax)
                followSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongTypesFollow, SelectedNodeTypeEnum.LinkTypesFollow)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongTypes, LinkTypes)
              Case AttributeTypeInfo.AttributesTypeEnum.Gender
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongGendersMinMax, SelectedNodeTypeEnum.LinkGendersMinMax)
                followSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongGendersFollow, SelectedNodeTypeEnum.LinkGendersFollow)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongGenders, LinkGenders)
              Case AttributeTypeInfo.AttributesTypeEnum.Era
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongErasMinMax, SelectedNodeTypeEnum.LinkErasMinMax)
                followSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongErasFollow, SelectedNodeTypeEnum.LinkErasFollow)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongEras, LinkEras)
              Case AttributeTypeInfo.AttributesTypeEnum.Energy
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongEnergys, SelectedNodeTypeEnum.LinkEnergys)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongEnergys, LinkEnergys)
              Case AttributeTypeInfo.AttributesTypeEnum.Tempo
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongTempos, SelectedNodeTypeEnum.LinkTempos)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongTempos, LinkTempos)
              Case AttributeTypeInfo.AttributesTypeEnum.Texture
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongTextures, SelectedNodeTypeEnum.LinkTextures)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongTextures, LinkTextures)
              Case AttributeTypeInfo.AttributesTypeEnum.Mood
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongMoods, SelectedNodeTypeEnum.LinkMoods)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongMoods, LinkMoods)
              Case AttributeTypeInfo.AttributesTypeEnum.Burnout
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongBurnouts, SelectedNodeTypeEnum.LinkBurnouts)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongBurnouts, LinkBurnouts)
              Case AttributeTypeInfo.AttributesTypeEnum.Tag
                minMaxSelectedNodeType = If(itemType = MediaItemTypes.Song, SelectedNodeTypeEnum.SongTagsMax, SelectedNodeTypeEnum.LinkTagsMax)
                typeViewModel = If(itemType = MediaItemTypes.Song, SongTags, LinkTags)
            End Select

            With typeViewModel.Items
              .Clear()
              Dim wantsMax As Boolean
              wantsMax = False
              ' Only the song Energy caption gets the extra Rules suffix in its formatted caption.
              If minMaxSelectedNodeType = SelectedNodeTypeEnum.SongEnergys Then
                wantsMax = True
              End If

              Dim minMaxFilter = New FilterMinMaxItemCaption(String.Format(DatabaseResources.FilterMinMaxItemCaptionText, typeViewModel.AttributeType.EnumName, If(wantsMax, "/Rules", "")), minMaxSelectedNodeType, typeViewModel)

              .Add(minMaxFilter)

              ' Only Type, Gender and Era receive a follow node type, so only they get a
              ' follow-rules caption, again added last so Closing can read its expanded state.
              If Not attrType = AttributeTypeInfo.AttributesTypeEnum.Tag And followSelectedNodeType <> SelectedNodeTypeEnum.None Then
                Dim followTypes As New FilterItemCaption(String.Format(RuleResources.ValueFollowRulesText, typeViewModel.AttributeType.EnumName), followSelectedNodeType)
                If Not Me._CurrentUser Is Nothing Then
                  followTypes.IsExpanded = CBool(Me._CurrentUser.Preferences.ScheduleEdit.CustomPreference($"RulesEditor{itemType.EnumName}{attrType.EnumName}FollowRulesIsExpanded", True))
                End If
                With followTypes
                  Dim ruleType = followSelectedNodeType

                  ' Follow leaves are sorted by attribute number, so numbers 3, 1 and 2 appear as
                  ' 1, 2 and 3.
                  For Each attributeDetails In typeViewModel.AllAttributes.OrderBy(Function(i) i.Attribute.AttributeNumber).
                                                                                     Select(Function(i) i)
                    Dim attribute = attributeDetails?.Attribute
                    If Not attribute Is Nothing Then
                      Dim newItem = New FilterStationAttribute(attribute, ruleType) With {.Tag = attributeDetails}
                      .Items.Add(newItem)
                      If budgetsTitleFound = False AndAlso .Items.Count = 1 Then
                        newItem.IsSelected = True
                        budgetsTitleFound = True
                      End If
                    End If
                  Next
                End With
                .Add(followTypes)
              End If
            End With
          Next 'AttributeType
        Next
      End If
    End Sub


    Private _SongCategories As AttributeTypeViewModel
    ''' <summary>
    ''' These model properties are replaced wholesale each time StationRules is assigned; tree nodes
    ''' refer to them through their Tag values.
    ''' </summary>
    Public Property SongCategories As AttributeTypeViewModel
      Get
        Return _SongCategories
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongCategories Is Nothing OrElse Not _SongCategories.Equals(value) Then
          _SongCategories = value
          NotifyPropertyChanged("SongCategories")
        End If
      End Set
    End Property

    Private _LinkCategories As AttributeTypeViewModel
    Public Property LinkCategories As AttributeTypeViewModel
      Get
        Return _LinkCategories
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkCategories Is Nothing OrElse Not _LinkCategories.Equals(value) Then
          _LinkCategories = value
          NotifyPropertyChanged("LinkCategories")
        End If
      End Set
    End Property

    Private _SongTypes As AttributeTypeViewModel
    Public Property SongTypes As AttributeTypeViewModel
      Get
        Return _SongTypes
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongTypes Is Nothing OrElse Not _SongTypes.Equals(value) Then
          _SongTypes = value
          NotifyPropertyChanged("SongTypes")
        End If
      End Set
    End Property

    Private _LinkTypes As AttributeTypeViewModel
    Public Property LinkTypes As AttributeTypeViewModel
      Get
        Return _LinkTypes
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkTypes Is Nothing OrElse Not _LinkTypes.Equals(value) Then
          _LinkTypes = value
          NotifyPropertyChanged("LinkTypes")
        End If
      End Set
    End Property

    Private _SongGenders As AttributeTypeViewModel
    Public Property SongGenders As AttributeTypeViewModel
      Get
        Return _SongGenders
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongGenders Is Nothing OrElse Not _SongGenders.Equals(value) Then
          _SongGenders = value
          NotifyPropertyChanged("SongGenders")
        End If
      End Set
    End Property

    Private _LinkGenders As AttributeTypeViewModel
    Public Property LinkGenders As AttributeTypeViewModel
      Get
        Return _LinkGenders
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkGenders Is Nothing OrElse Not _LinkGenders.Equals(value) Then
          _LinkGenders = value
          NotifyPropertyChanged("LinkGenders")
        End If
      End Set
    End Property

    Private _SongEras As AttributeTypeViewModel
    Public Property SongEras As AttributeTypeViewModel
      Get
        Return _SongEras
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongEras Is Nothing OrElse Not _SongEras.Equals(value) Then
          _SongEras = value
          NotifyPropertyChanged("SongEras")
        End If
      End Set
    End Property

    Private _LinkEras As AttributeTypeViewModel
    Public Property LinkEras As AttributeTypeViewModel
      Get
        Return _LinkEras
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkEras Is Nothing OrElse Not _LinkEras.Equals(value) Then
          _LinkEras = value
          NotifyPropertyChanged("LinkEras")
        End If
      End Set
    End Property

    Private _SongTags As AttributeTypeViewModel
    Public Property SongTags As AttributeTypeViewModel
      Get
        Return _SongTags
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongTags Is Nothing OrElse Not _SongTags.Equals(value) Then
          _SongTags = value
          NotifyPropertyChanged("SongTags")
        End If
      End Set
    End Property

    Private _LinkTags As AttributeTypeViewModel
    Public Property LinkTags As AttributeTypeViewModel
      Get
        Return _LinkTags
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkTags Is Nothing OrElse Not _LinkTags.Equals(value) Then
          _LinkTags = value
          NotifyPropertyChanged("LinkTags")
        End If
      End Set
    End Property

    Private _VirtualSongCategory As VirtualCategoryViewModel
    Public Property VirtualSongCategory As VirtualCategoryViewModel
      Get
        Return _VirtualSongCategory
      End Get
      Set(value As VirtualCategoryViewModel)
        If _VirtualSongCategory Is Nothing OrElse Not _VirtualSongCategory.Equals(value) Then
          _VirtualSongCategory = value
          NotifyPropertyChanged("VirtualSongCategory")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Starts as an empty collection, so Any, Add and HasItems work before any rules are loaded.
    ''' GetNewVirtualCategoryVM replaces it only when saved categories exist.
    ''' </summary>
    Private _VirtualSongCategorySelectedCategories As New Collections.ObjectModel.ObservableCollection(Of StationAttribute)
    Public Property VirtualSongCategorySelectedCategories As Collections.ObjectModel.ObservableCollection(Of StationAttribute)
      Get
        Return _VirtualSongCategorySelectedCategories
      End Get
      Set(value As Collections.ObjectModel.ObservableCollection(Of StationAttribute))
        If _VirtualSongCategorySelectedCategories Is Nothing OrElse Not _VirtualSongCategorySelectedCategories.Equals(value) Then
          _VirtualSongCategorySelectedCategories = value
          NotifyPropertyChanged("VirtualSongCategorySelectedCategories")
        End If
      End Set
    End Property

    Private Sub AddVirtualCategorySelectedCategoryButton_Click(sender As Object,
                                                               e As RoutedEventArgs) Handles AddVirtualCategorySelectedCategoryButton.Click
      Dim stationId As Integer = ModGeneral.Max(Me.StationInfo.StationId, 0)
      Dim stationAttributesId As Integer = Me.MyriadDatabase.GetStationAttributesId(stationId)

      ' Category is passed in the fifth argument here, while the attribute handler passes it in
      ' the sixth.
      Dim stationAttributeSearch As New SelectStationAttributeWindow(Me.MyriadDatabase, MediaItemTypes.Song, Nothing, stationAttributesId, New List(Of AttributeTypeInfo.AttributesTypeEnum)({AttributeTypeInfo.AttributesTypeEnum.Category}), Nothing) With {.Owner = Me}

      ' ShowDialog returns a nullable Boolean; Nothing or False means the pick was not confirmed.
      If stationAttributeSearch.ShowDialog Then
        Dim selectedAttribute = stationAttributeSearch.SelectedAttribute
        If Not selectedAttribute Is Nothing Then
          ' Duplicates are detected by attribute number only. A duplicate shows a message and adds
          ' nothing.
          If VirtualSongCategorySelectedCategories.Any(Function(attribute) attribute.AttributeNumber = selectedAttribute.AttributeNumber) Then
            MessageBox.Show(String.Format(DatabaseResources.ValueAlreadyInListOfSourceCategoriesText, selectedAttribute.Description), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Else
            ' Every successful change restarts the delayed example search.
            VirtualSongCategorySelectedCategories.Add(selectedAttribute)
            UpdateVirtualCategoryItemsResultsDelayedAsync()
          End If
        End If
      End If
    End Sub

    Private Sub RemoveVirtualCategorySelectedCategoryButton_Click(sender As Object,
                                                                  e As RoutedEventArgs)
      ' The button's DataContext must be the StationAttribute row it removes; any other sender or
      ' context is ignored.
      Dim button = TryCast(sender, Button)
      If Not button Is Nothing Then
        Dim stationAttributeToRemove = TryCast(button.DataContext, StationAttribute)
        If Not stationAttributeToRemove Is Nothing Then
          Try
            ' Any exception during removal is swallowed, and the delayed search is then not
            ' restarted.
            VirtualSongCategorySelectedCategories.Remove(stationAttributeToRemove)
            UpdateVirtualCategoryItemsResultsDelayedAsync()
          Catch ex As Exception
          End Try
        End If
      End If
    End Sub

    ''' <summary>
    ''' Holds one AttributesGroup per attribute type. It starts empty and is replaced by
    ''' GetNewVirtualCategoryVM when saved attributes exist.
    ''' </summary>
    Private _VirtualSongCategorySelectedAttributes As New ObservableDictionary(Of AttributeTypeInfo.AttributesTypeEnum, AttributesGroup)
    Public Property VirtualSongCategorySelectedAttributes As ObservableDictionary(Of AttributeTypeInfo.AttributesTypeEnum, AttributesGroup)
      Get
        Return _VirtualSongCategorySelectedAttributes
      End Get
      Set(value As ObservableDictionary(Of AttributeTypeInfo.AttributesTypeEnum, AttributesGroup))
        If _VirtualSongCategorySelectedAttributes Is Nothing OrElse Not _VirtualSongCategorySelectedAttributes.Equals(value) Then
          _VirtualSongCategorySelectedAttributes = value
          NotifyPropertyChanged("VirtualSongCategorySelectedAttributes")
        End If
      End Set
    End Property

    Private Sub AddVirtualCategoryAttributeButton_Click(sender As Object,
                                                        e As RoutedEventArgs) Handles AddVirtualCategoryAttributeButton.Click
      Dim stationId As Integer = ModGeneral.Max(Me.StationInfo.StationId, 0)
      Dim stationAttributesId As Integer = Me.MyriadDatabase.GetStationAttributesId(stationId)

      Dim stationAttributeSearch As New SelectStationAttributeWindow(Me.MyriadDatabase, MediaItemTypes.Song, Nothing, stationAttributesId, Nothing, New List(Of AttributeTypeInfo.AttributesTypeEnum)({AttributeTypeInfo.AttributesTypeEnum.Category})) With {.Owner = Me}

      If stationAttributeSearch.ShowDialog Then
        Dim selectedAttribute = stationAttributeSearch.SelectedAttribute
        If Not selectedAttribute Is Nothing Then
          Dim selectedGroup As AttributesGroup = Nothing
          ' A group is created the first time an attribute of a given type is picked.
          If Not VirtualSongCategorySelectedAttributes.TryGetValue(selectedAttribute.AttributeType, selectedGroup) Then
            selectedGroup = New AttributesGroup() With {
              .AttributeType = New AttributeTypeInfo(selectedAttribute.AttributeType,
                                                     EnumFunctions.EnumDescription(selectedAttribute.AttributeType))}
            VirtualSongCategorySelectedAttributes.Add(selectedAttribute.AttributeType, selectedGroup)
          End If
          ' Duplicates are checked only within the same type's group, by attribute number.
          If selectedGroup.SelectedAttributes.Any(Function(attribute) attribute.AttributeNumber = selectedAttribute.AttributeNumber) Then
            MessageBox.Show(String.Format(DatabaseResources.ValueAlreadyInListOfRequiredAttributesText, selectedAttribute.Description), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Else
            selectedGroup.SelectedAttributes.Add(selectedAttribute)
            UpdateVirtualCategoryItemsResultsDelayedAsync()
          End If
        End If
      End If
    End Sub

    Private Sub RemoveVirtualCategoryAttributeButton_Click(sender As Object,
                                                           e As RoutedEventArgs)
      Dim button = TryCast(sender, Button)
      If Not button Is Nothing Then
        Dim stationAttributeToRemove = TryCast(button.DataContext, StationAttribute)
        If Not stationAttributeToRemove Is Nothing Then
          Try
            ' The indexer throws if no group exists for the type, and the empty catch turns that
            ' into a no-op. Removing the last member also removes its group, so no empty groups
            ' remain.
            With VirtualSongCategorySelectedAttributes(stationAttributeToRemove.AttributeType)
              .SelectedAttributes.Remove(stationAttributeToRemove)
              If .SelectedAttributes.Count = 0 Then
                VirtualSongCategorySelectedAttributes.Remove(stationAttributeToRemove.AttributeType)
              End If
            End With
            UpdateVirtualCategoryItemsResultsDelayedAsync()
          Catch ex As Exception
          End Try
        End If
      End If
    End Sub

    ''' <summary>
    ''' The first source cancels the debounce wait; the second cancels a running media search.
    ''' </summary>
    Private _UpdateVirtualCategoryItemsResultsDelayedCts As System.Threading.CancellationTokenSource
    Private _UpdateVirtualItemsCts As System.Threading.CancellationTokenSource
    ''' <summary>
    ''' Cancels both and drops them, so a later call always starts with fresh sources, and clears
    ''' the pending flag.
    ''' </summary>
    Private Sub CancelAnyPendingVirtualCategorySearch()
      _UpdateVirtualCategoryItemsResultsDelayedCts?.Cancel()
      _UpdateVirtualCategoryItemsResultsDelayedCts = Nothing
      _UpdateVirtualItemsCts?.Cancel()
      _UpdateVirtualItemsCts = Nothing
      VirtualCategoryExampleItemsPendingUpdate = False
    End Sub

    ''' <summary>
    ''' Debounces search requests: each call cancels the previous wait and any running search. A
    ''' silent search starts only after 1500 ms with no newer call, so three edits 500 ms apart
    ''' produce a single search, 1500 ms after the third edit.
    ''' </summary>
    Private Async Sub UpdateVirtualCategoryItemsResultsDelayedAsync()
      CancelAnyPendingVirtualCategorySearch()
      _UpdateVirtualCategoryItemsResultsDelayedCts = New System.Threading.CancellationTokenSource

      ' SHOW SEARCHING
      If Me.SelectedNodeType = SelectedNodeTypeEnum.SongVirtualCategorySelectionCriteria Then
        VirtualCategoryExampleItemsPendingUpdate = True
      Else
        Exit Sub
      End If
      Try
        Await Task.Delay(1500, _UpdateVirtualCategoryItemsResultsDelayedCts.Token)
        ' START NEW SEARCH
        UpdateVirtualCategoryItemsResultsAsync(True)
      Catch ex As System.Threading.Tasks.TaskCanceledException
      Catch ex As Exception
      End Try
    End Sub

    Private Sub SeeVirtualCategoryItemsButton_Click(sender As Object,
                                                    e As RoutedEventArgs) Handles SeeVirtualCategoryItemsButton.Click
      ' Searches at once and is not silent, so an empty category list produces a message.
      UpdateVirtualCategoryItemsResultsAsync(False)
    End Sub

    Private Async Sub UpdateVirtualCategoryItemsResultsAsync(silent As Boolean)
      ' Old examples are cleared first, so an empty or failed search leaves no stale items shown.
      Me.VirtualCategoryExampleItems = Nothing

      ' CANCEL PENDING SEARCH
      CancelAnyPendingVirtualCategorySearch()

      ' CHECK VALID WE HAVE SOMETHING TO SEARCH FOR
      If Not HasItems(VirtualSongCategorySelectedCategories) Then
        VirtualCategoryExampleItemsPendingUpdate = False
        If Not silent Then
          MessageBox.Show(DatabaseResources.YouNeedToSelectAtLeast1SourceCategoryToBeIncludedInVirtualCategoryText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
        Exit Sub
      End If

      Dim stationId As Integer = ModGeneral.Max(Me.StationInfo.StationId, 0)
      Dim stationAttributesId As Integer = Me.MyriadDatabase.GetStationAttributesId(stationId)

      Dim searchMediaParams As New SearchMediaParams()

      With searchMediaParams
        .AdvancedMode = True
        .AttributesStationId = stationAttributesId
        .UseItemType = True
        .ItemType = MediaItemTypes.Song
        .AdditionalInfo = MediaItemAdditionalInfoEnum.Song Or MediaItemAdditionalInfoEnum.Link

        ' DON'T LIMIT OUR EXAMPLE ITEMS ANY FURTHER THAN THE RULES WE ARE CREATING
        ' THIS SHOOULD STOP UNUSED ITEMS FROM SHOWING
        .UseSchedulingInhibited = True
        .SchedulingInhibited = False
        .BypassDateHourRestrictions = False
        ' The date and hour restrictions are evaluated at the current UTC time.
        .DateHourRestrictionsDateUtc = Date.UtcNow

        .LimitNumberOfResults = 0

        ' The first list holds the source categories, followed by one list per attribute-type
        ' group. Categories 4 and 9 with Tempo 2 and 5 and Mood 1 give three lists: categories 4
        ' and 9, tempos 2 and 5, and mood 1.
        Dim alternativeAttributes As New List(Of List(Of ItemAttribute))
        Dim sourceCategories = New List(Of ItemAttribute)

        sourceCategories.AddRange(From stationAttribute In VirtualSongCategorySelectedCategories
                                  Select New ItemAttribute(stationAttributesId,
                                                           stationAttribute.AttributeType,
                                                           0,
                                                           stationAttribute.AttributeNumber))

        alternativeAttributes.Add(sourceCategories)

        For Each stationAttributeGroup In VirtualSongCategorySelectedAttributes
          Dim requiredAttributes = New List(Of ItemAttribute)

          requiredAttributes.AddRange(From stationAttribute In stationAttributeGroup.Value.SelectedAttributes
                                      Select New ItemAttribute(stationAttributesId,
                                                               stationAttribute.AttributeType,
                                                               0,
                                                               stationAttribute.AttributeNumber))
          alternativeAttributes.Add(requiredAttributes)

        Next
        .AlternativeAttributes = alternativeAttributes

        ' The new source is stored so that CancelAnyPendingVirtualCategorySearch can stop this
        ' search when a newer request arrives.
        _UpdateVirtualItemsCts = New System.Threading.CancellationTokenSource
        .CancellationToken = _UpdateVirtualItemsCts.Token

        Using cursor = New WaitCursor()
          Dim results = Await Me.MyriadDatabase.Media.SearchMediaAsync(searchMediaParams)

          ' Items are converted to view models only when results exist; otherwise the examples
          ' stay Nothing and the count keeps its previous value.
          If Not results?.Items Is Nothing AndAlso HasItems(results.Items) Then
            Dim tmpList As New List(Of MediaItemViewModel)

            For Each item In results.Items
              ' Conversion stops as soon as a newer search or the closing window cancels the
              ' token.
              If .CancellationToken.IsCancellationRequested Then
                Exit For
              End If
              Dim itemVm = New MediaItemViewModel(item, False)
              DbCoreShared.SetMediaItemViewModelFromDatabase(itemVm, Me._MyriadDatabase, stationId, ModGeneral.Max(stationAttributesId, 0))
              tmpList.Add(itemVm)
            Next
            Me.VirtualCategoryExampleItems = tmpList

            ' The count is taken from the search results themselves.
            Me.VirtualCategoryExampleItemsCount = results.Items.Count
            VirtualCategoryExampleItemsPendingUpdate = False

            cursor.DisableCursorOverride = True
          End If
        End Using
      End With
    End Sub

    Private _VirtualCategoryExampleItems As List(Of MediaItemViewModel)
    ''' <summary>
    ''' A plain list that is replaced as a whole on each search, so the setter's notification is
    ''' what refreshes the view.
    ''' </summary>
    Public Property VirtualCategoryExampleItems As List(Of MediaItemViewModel)
      Get
        Return _VirtualCategoryExampleItems
      End Get
      Set(value As List(Of MediaItemViewModel))
        If _VirtualCategoryExampleItems Is Nothing OrElse Not _VirtualCategoryExampleItems.Equals(value) Then
          _VirtualCategoryExampleItems = value
          NotifyPropertyChanged("VirtualCategoryExampleItems")
        End If
      End Set
    End Property

    Private _VirtualCategoryExampleItemsCount As Integer
    Public Property VirtualCategoryExampleItemsCount As Integer
      Get
        Return _VirtualCategoryExampleItemsCount
      End Get
      Set(value As Integer)
        If Not _VirtualCategoryExampleItemsCount.Equals(value) Then
          _VirtualCategoryExampleItemsCount = value
          NotifyPropertyChanged("VirtualCategoryExampleItemsCount")
        End If
      End Set
    End Property

    Private _VirtualCategoryExampleItemsPendingUpdate As Boolean
    ''' <summary>
    ''' True while a debounced search is waiting or pending; every cancellation and every completed
    ''' search resets it.
    ''' </summary>
    Public Property VirtualCategoryExampleItemsPendingUpdate As Boolean
      Get
        Return _VirtualCategoryExampleItemsPendingUpdate
      End Get
      Set(value As Boolean)
        If Not _VirtualCategoryExampleItemsPendingUpdate.Equals(value) Then
          _VirtualCategoryExampleItemsPendingUpdate = value
          NotifyPropertyChanged("VirtualCategoryExampleItemsPendingUpdate")
        End If
      End Set
    End Property

    Private _SongEnergys As AttributeTypeViewModel
    Public Property SongEnergys As AttributeTypeViewModel
      Get
        Return _SongEnergys
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongEnergys Is Nothing OrElse Not _SongEnergys.Equals(value) Then
          _SongEnergys = value
          NotifyPropertyChanged("SongEnergys")
        End If
      End Set
    End Property

    Private _LinkEnergys As AttributeTypeViewModel
    Public Property LinkEnergys As AttributeTypeViewModel
      Get
        Return _LinkEnergys
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkEnergys Is Nothing OrElse Not _LinkEnergys.Equals(value) Then
          _LinkEnergys = value
          NotifyPropertyChanged("LinkEnergys")
        End If
      End Set
    End Property

    Private _SongTempos As AttributeTypeViewModel
    Public Property SongTempos As AttributeTypeViewModel
      Get
        Return _SongTempos
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongTempos Is Nothing OrElse Not _SongTempos.Equals(value) Then
          _SongTempos = value
          NotifyPropertyChanged("SongTempos")
        End If
      End Set
    End Property

    Private _LinkTempos As AttributeTypeViewModel
    Public Property LinkTempos As AttributeTypeViewModel
      Get
        Return _LinkTempos
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkTempos Is Nothing OrElse Not _LinkTempos.Equals(value) Then
          _LinkTempos = value
          NotifyPropertyChanged("LinkTempos")
        End If
      End Set
    End Property

    Private _SongTextures As AttributeTypeViewModel
    Public Property SongTextures As AttributeTypeViewModel
      Get
        Return _SongTextures
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongTextures Is Nothing OrElse Not _SongTextures.Equals(value) Then
          _SongTextures = value
          NotifyPropertyChanged("SongTextures")
        End If
      End Set
    End Property

    Private _LinkTextures As AttributeTypeViewModel
    Public Property LinkTextures As AttributeTypeViewModel
      Get
        Return _LinkTextures
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkTextures Is Nothing OrElse Not _LinkTextures.Equals(value) Then
          _LinkTextures = value
          NotifyPropertyChanged("LinkTextures")
        End If
      End Set
    End Property

    Private _SongMoods As AttributeTypeViewModel
    Public Property SongMoods As AttributeTypeViewModel
      Get
        Return _SongMoods
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongMoods Is Nothing OrElse Not _SongMoods.Equals(value) Then
          _SongMoods = value
          NotifyPropertyChanged("SongMoods")
        End If
      End Set
    End Property

    Private _LinkMoods As AttributeTypeViewModel
    Public Property LinkMoods As AttributeTypeViewModel
      Get
        Return _LinkMoods
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkMoods Is Nothing OrElse Not _LinkMoods.Equals(value) Then
          _LinkMoods = value
          NotifyPropertyChanged("LinkMoods")
        End If
      End Set
    End Property

    Private _SongBurnouts As AttributeTypeViewModel
    Public Property SongBurnouts As AttributeTypeViewModel
      Get
        Return _SongBurnouts
      End Get
      Set(value As AttributeTypeViewModel)
        If _SongBurnouts Is Nothing OrElse Not _SongBurnouts.Equals(value) Then
          _SongBurnouts = value
          NotifyPropertyChanged("SongBurnouts")
        End If
      End Set
    End Property

    Private _LinkBurnouts As AttributeTypeViewModel
    Public Property LinkBurnouts As AttributeTypeViewModel
      Get
        Return _LinkBurnouts
      End Get
      Set(value As AttributeTypeViewModel)
        If _LinkBurnouts Is Nothing OrElse Not _LinkBurnouts.Equals(value) Then
          _LinkBurnouts = value
          NotifyPropertyChanged("LinkBurnouts")
        End If
      End Set
    End Property

    ''' <summary>
    ''' A Prism command whose parameter is the attribute type model to act on; CanZeroWeightings
    ''' gates it.
    ''' </summary>
    Private _ZeroWeightingsCommand As New Prism.Commands.DelegateCommand(Of AttributeTypeViewModel)(AddressOf ZeroWeightings, AddressOf CanZeroWeightings)
    Public ReadOnly Property ZeroWeightingsCommand As Prism.Commands.DelegateCommand(Of AttributeTypeViewModel)
      Get
        Return _ZeroWeightingsCommand
      End Get
    End Property

    ''' <summary>
    ''' Enabled only for a non-null category model; other attribute types have no weightings to
    ''' clear.
    ''' </summary>
    Private Function CanZeroWeightings(item As AttributeTypeViewModel) As Boolean
      ' SHOULD THE BUTTON BE ABLE TO BE CLICKED
      Return Not item Is Nothing AndAlso
              item.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category
    End Function

    ''' <summary>
    ''' Sets every attribute's weighting in the model to zero; nothing is saved until OK copies the
    ''' criteria back and writes them.
    ''' </summary>
    Private Sub ZeroWeightings(item As AttributeTypeViewModel)
      ' ZERO ALL THE WEIGHTINGS
      If Not item?.AllAttributes Is Nothing Then
        For Each attribute In item.AllAttributes
          attribute.Criteria.Weighting = 0
        Next
      End If
    End Sub

    Private Sub StationRulesWindow_Closing(sender As Object,
                                           e As CancelEventArgs) Handles Me.Closing
      ' Pending and running example searches are cancelled first, so none completes against a
      ' closing window.
      CancelAnyPendingVirtualCategorySearch()

      If Not _CurrentUser Is Nothing Then
        Try
          ' Each model's last item is the rules or follow caption built by PopulateAllItemsTree,
          ' and its expanded state is stored under the key that PopulateAllItemsTree reads. If an
          ' exception occurs, for example an empty Items, the empty catch skips all remaining
          ' writes.
          If Not _SongCategories Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorSongCategoryRulesIsExpanded", True) = _SongCategories.Items.LastOrDefault.IsExpanded
          End If
          If Not _SongTypes Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorSongTypeFollowRulesIsExpanded", True) = _SongTypes.Items.LastOrDefault.IsExpanded
          End If
          If Not _SongGenders Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorSongGenderFollowRulesIsExpanded", True) = _SongGenders.Items.LastOrDefault.IsExpanded
          End If
          If Not _SongEras Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorSongEraFollowRulesIsExpanded", True) = _SongEras.Items.LastOrDefault.IsExpanded
          End If
          If Not _LinkCategories Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorLinkCategoryRulesIsExpanded", True) = _LinkCategories.Items.LastOrDefault.IsExpanded
          End If
          If Not _LinkTypes Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorLinkTypeFollowRulesIsExpanded", True) = _LinkTypes.Items.LastOrDefault.IsExpanded
          End If
          If Not _LinkGenders Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorLinkGenderFollowRulesIsExpanded", True) = _LinkGenders.Items.LastOrDefault.IsExpanded
          End If
          If Not _LinkEras Is Nothing Then
            _CurrentUser.Preferences.ScheduleEdit.CustomPreference("RulesEditorLinkEraFollowRulesIsExpanded", True) = _LinkEras.Items.LastOrDefault.IsExpanded
          End If
        Catch ex As Exception
        End Try
      End If
    End Sub

    Private Sub _StationRules_PropertyChanged(sender As Object,
                                               e As PropertyChangedEventArgs) Handles _StationRules.PropertyChanged
      ' Only a name change matters here; the title shows the rules name.
      If e.PropertyName = "RulesName" Then
        UpdateWindowTitle()
      End If

    End Sub

  End Class

End Namespace
