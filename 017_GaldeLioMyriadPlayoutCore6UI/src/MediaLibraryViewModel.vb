Imports System.ComponentModel
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Partial Public Class MediaLibraryViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Properties"

    Private _MyriadDatabaseBasic As IMyriadDatabaseBase
    ''' <summary>
    ''' Selects which station's attribute list the Show* properties inspect.
    ''' </summary>
    Private _AttributesStationId As Integer
    Private _CategoriesByItemType As Dictionary(Of MediaItemTypes, ObjectModel.ObservableCollection(Of StationAttribute))

    ''' <summary>
    ''' Returns true if the Mood fields should be shown
    ''' </summary>
    Public ReadOnly Property ShowMoodFields As Boolean
        Get
            ' This is false when there is no database, no attribute table, or no entry for
            ' _AttributesStationId. The key is checked before indexing so a station without
            ' attributes reads as hidden instead of failing. The burnout and tag checks follow the
            ' same pattern.
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeMoodType)
        End Get
    End Property

    ''' <summary>
    ''' Requires both a mood attribute for the station and, when search parameters exist, permission
    ''' to search characteristics. With no search parameters, the fields show whenever
    ''' ShowMoodFields does.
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

    Public ReadOnly Property ShowBurnoutFields As Boolean
        Get
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.BurnoutType)
        End Get
    End Property

    ''' <summary>
    ''' Burnout shares the characteristics permission with mood, not a separate flag.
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

    Public ReadOnly Property ShowTagFields As Boolean
        Get
            If _MyriadDatabaseBasic?.StationsAttributes Is Nothing Then Return False
            If Not _MyriadDatabaseBasic.StationsAttributes.ContainsKey(_AttributesStationId) Then Return False
            Dim attributes = _MyriadDatabaseBasic.StationsAttributes(_AttributesStationId)
            Return attributes.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TagType)
        End Get
    End Property

    ''' <summary>
    ''' Tags are gated by CanSearchTags instead of CanSearchCharacteristics, so tag search can be
    ''' allowed while mood and burnout search are hidden.
    ''' </summary>
    Public ReadOnly Property ShowTagSearchFields() As Boolean
        Get
            If Not ShowTagFields Then Return False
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
    Public Property Qae As QnxtAudioEngine
        Get
            Return _Qae
        End Get
        Set(value As QnxtAudioEngine)
            ' Assigning Nothing while the field is already Nothing still raises the notification;
            ' assigning an equal engine does not.
            If _Qae Is Nothing OrElse Not _Qae.Equals(value) Then
                _Qae = value
                NotifyPropertyChanged("Qae")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser() As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As MyriadUser)
            ' The filter range is updated before the change notification, so listeners reacting to
            ' CurrentUser already see the new user's range.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                UpdateMyMediaFilterItem()
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the first FilterMyMedia among the top-level items of AllItemsTree is updated, and
    ''' nothing happens if there is none. AllItemsTree must exist whenever CurrentUser is assigned.
    ''' A tree filled in later is not updated by this method.
    ''' </summary>
    Private Sub UpdateMyMediaFilterItem()
        Dim myMediaItem = AllItemsTree.Items.Where(Function(i) TypeOf i Is FilterMyMedia).FirstOrDefault()
        If myMediaItem IsNot Nothing Then
            ' With no user, the range collapses to 0 to 0 rather than keeping the previous user's
            ' range.
            If _CurrentUser Is Nothing Then
                CType(myMediaItem, FilterMyMedia).StartId = 0
                CType(myMediaItem, FilterMyMedia).EndId = 0
            Else
                ' MyriadPermissions and its MediaItems must be non-null for any user assigned
                ' here.
                CType(myMediaItem, FilterMyMedia).StartId = _CurrentUser.MyriadPermissions.MediaItems.PersonalMediaRangeStartId
                CType(myMediaItem, FilterMyMedia).EndId = _CurrentUser.MyriadPermissions.MediaItems.PersonalMediaRangeEndId
            End If
        End If
    End Sub

    Private _AllAttributes As ObjectModel.ObservableCollection(Of StationAttribute)
    Public Property AllAttributes() As ObjectModel.ObservableCollection(Of StationAttribute)
        Get
            Return _AllAttributes
        End Get
        Set(value As ObjectModel.ObservableCollection(Of StationAttribute))
            ' ObservableCollection does not override Equals, so this is a reference comparison.
            ' Adding or removing items in the current collection does not rebuild the lists below;
            ' only assigning a different instance does. Assigning Nothing while the field is
            ' already Nothing still raises the notifications.
            If _AllAttributes Is Nothing OrElse Not _AllAttributes.Equals(value) Then
                _AllAttributes = value
                NotifyPropertyChanged("AllAttributes")
                ' Passed on so the search parameters use the same collection. If
                ' _SearchMediaParams is Nothing at this point, it does not receive this value from
                ' here.
                If _SearchMediaParams IsNot Nothing Then
                    _SearchMediaParams.AllAttributes = value
                End If

                ' The per-item-type cache is cleared before the four category notifications below,
                ' so anything that re-reads those properties in response does not get entries
                ' built from the previous attribute set.
                If _CategoriesByItemType IsNot Nothing Then
                    _CategoriesByItemType.Clear()
                End If
                NotifyPropertyChanged("SongCategories")
                NotifyPropertyChanged("LinkCategories")
                NotifyPropertyChanged("AdvertCategories")
                NotifyPropertyChanged("NewsMediaCategories")

                ' When the new value is Nothing, the nine attribute lists keep their previous
                ' contents rather than being emptied.
                If _AllAttributes IsNot Nothing Then
                    ' Each list holds one attribute type, with AttributeNumber 0 and below
                    ' excluded. Order follows the database setting: with numbers 3, 1, 2 and
                    ' alphabetical sorting off, the list is 1, 2, 3. With it on, the list is
                    ' ordered by Description instead. Each list is a fresh copy, so later changes
                    ' to AllAttributes do not reach it.
                    TypeAttributes = New SearchMediaParamsAttribute With {
                        .AttributeDescription = "Type",
                        .AllAttributes = _AllAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubTypeType AndAlso
                                                                         a.AttributeNumber > 0).
                                                                         OrderBy(Function(a)
                                                                                     ' The sort setting is read once per element while
                                                                                     ' the list is sorted, so _MyriadDatabaseBasic and
                                                                                     ' its DatabaseSettings must already be set when
                                                                                     ' AllAttributes is assigned. Unlike the Show*
                                                                                     ' properties there is no null guard here. If no
                                                                                     ' attribute of a type passes the filter, the lambda
                                                                                     ' never runs for that list.
                                                                                     If (Not _MyriadDatabaseBasic.DatabaseSettings.Media.SortAttributesAlphabetically) Then
                                                                                         Return a.AttributeNumber
                                                                                     Else
                                                                                         Return a.Description
                                                                                     End If
                                                                                 End Function).ToList()}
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
                    ' Tag uses TagType, the same type ShowTagFields checks, so a station with no
                    ' TagType attributes hides the tag fields and gets an empty list here.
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

End Class
