' Defines three data types. MediaRange holds an id range with an item type, a sweeper flag and
' settings, and its setters keep StartId no greater than EndId. SearchMediaParamsAttribute holds
' which station attributes are chosen per media item type: it builds a per-type list from
' AllAttributes on first read, caches it, puts a number-0 "none" entry first, and picks a default
' selection as it does so. ClearAllSelections later re-applies that default. AllAttributes must be
' set before any per-type list is read, because a built list is cached and never rebuilt.
' InitialDatabaseSetupParams only carries inputs for initial database setup.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml.Serialization
Imports GaldeLio.MyriadDatabaseCore6.Strings
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabase


''' <summary>
''' Serialized by data contract. Members marked EmitDefaultValue:=False are left out of the output
''' when they hold their type's default, such as 0 or False.
''' </summary>
<DataContract>
Public Class MediaRange
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _StartId As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property StartId As Integer
        Get
            Return Me._StartId
        End Get
        Set(ByVal value As Integer)
            If Not Me._StartId.Equals(value) Then
                Me._StartId = value
                NotifyPropertyChanged("StartId")
                ' Pulls EndId up when the start passes it. For example, with a range of 10..20,
                ' setting StartId to 25 makes EndId 25 and raises PropertyChanged for both. The
                ' EndId setter then sees 25 < 25 as false, so the two setters do not call each
                ' other again.
                If Me._StartId > Me.EndId Then Me.EndId = Me._StartId
            End If
        End Set
    End Property

    Private _EndId As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property EndId As Integer
        Get
            Return Me._EndId
        End Get
        Set(ByVal value As Integer)
            If Not Me._EndId.Equals(value) Then
                Me._EndId = value
                NotifyPropertyChanged("EndId")
                ' Mirror of the StartId rule. With a range of 10..20, setting EndId to 5 pulls
                ' StartId down to 5.
                If Me._EndId < Me.StartId Then Me.StartId = Me._EndId
            End If
        End Set
    End Property

    Private _ItemType As MediaItemTypes = MediaItemTypes.Other

    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(MediaItemTypes.Other)>
    Public Property ItemType As MediaItemTypes
        Get
            Return Me._ItemType
        End Get
        Set(ByVal value As MediaItemTypes)
            Me._ItemType = value
        End Set
    End Property

    Private _IsSweeper As Boolean

    <DataMember(EmitDefaultValue:=False)>
    Public Property IsSweeper As Boolean
        Get
            Return Me._IsSweeper
        End Get
        Set(ByVal value As Boolean)
            Me._IsSweeper = value
        End Set
    End Property

    ''' <summary>
    ''' Created with the instance so that Settings has an object before any setter runs.
    ''' </summary>
    Private _Settings As New MediaRangeSettings

    <DataMember>
    Public Property Settings As MediaRangeSettings
        Get
            Return Me._Settings
        End Get
        Set(ByVal value As MediaRangeSettings)
            ' Assigning Nothing is ignored, so the existing settings object stays in place.
            If value IsNot Nothing Then
                Me._Settings = value
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' StartId is assigned before EndId, and the clamping rules mean reversed arguments collapse to
    ''' a single id. Tracing New(30, 10, ...) from 0..0: StartId=30 raises EndId to 30, then
    ''' EndId=10 pulls StartId down to 10, which leaves 10..10.
    ''' </summary>
    Public Sub New(newStartId As Integer, newEndId As Integer, newItemType As MediaItemTypes)
        Me.New
        StartId = newStartId
        EndId = newEndId
        ItemType = newItemType
    End Sub

    ''' <summary>
    ''' Writes the normalisation mode and level into the Settings object created by the field
    ''' initializer. Nothing else is replaced.
    ''' </summary>
    Public Sub New(newStartId As Integer, newEndId As Integer, newItemType As MediaItemTypes, newNormaliseMode As NormaliseModeEnum, newNormaliseLeveldB As Double)
        Me.New(newStartId, newEndId, newItemType)
        With Me._Settings
            .Normalisation.Mode = newNormaliseMode
            .Normalisation.LeveldB = newNormaliseLeveldB
        End With
    End Sub

End Class

Public Class SearchMediaParamsAttribute
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _AttributeDescription As String

    Public Property AttributeDescription As String
        Get
            Return Me._AttributeDescription
        End Get
        Set(ByVal value As String)
            ' The Is Nothing test avoids calling Equals on Nothing. While the field is still
            ' Nothing, any assignment notifies, including assigning Nothing.
            If Me._AttributeDescription Is Nothing OrElse Not Me._AttributeDescription.Equals(value) Then
                Me._AttributeDescription = value
                Me.NotifyPropertyChanged("AttributeDescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Source for every per-type list. It is read only the first time a given item type's list is
    ''' built.
    ''' </summary>
    Public AllAttributes As List(Of StationAttribute)

    Private _AttributesByItemType As Dictionary(Of MediaItemTypes, List(Of StationAttribute))

    ''' <summary>
    ''' Returns the cached list for the type if there is one. If AllAttributes is Nothing, it
    ''' returns Nothing without caching, so a later call can still build the list. Otherwise it
    ''' keeps that type's attributes with AttributeNumber &gt; 0, inserts a number-0 "none" entry at
    ''' index 0, caches the list, and selects a default for Song, Link, Advert and NewsMedia.
    ''' SocialMedia and Location get a cached list but no default.
    ''' </summary>
    Private Function GetAttributesByItemType(itemType As MediaItemTypes) As List(Of StationAttribute)
        If Me._AttributesByItemType Is Nothing Then Me._AttributesByItemType = New Dictionary(Of MediaItemTypes, List(Of StationAttribute))
        If Me._AttributesByItemType.ContainsKey(itemType) Then
            GetAttributesByItemType = Me._AttributesByItemType(itemType)
        ElseIf Me.AllAttributes Is Nothing Then
            GetAttributesByItemType = Nothing
        Else
            Dim newList = Me.AllAttributes.Where(Function(item) item.ItemType = itemType AndAlso item.AttributeNumber > 0).ToList
            Dim newItem As New StationAttribute(0, itemType, AttributeTypeInfo.AttributesTypeEnum.UserDefined, 0, "<" & My.Resources.GeneralResources.NoneText & ">")
            newList.Insert(0, newItem)
            Me._AttributesByItemType.Add(itemType, newList)
            Select Case itemType
                Case MediaItemTypes.Song
                    ' Index Math.Min(Count, 2) - 1 chooses the first real attribute when there is
                    ' one. With the none entry plus 3 attributes (Count 4) the index is 1; with
                    ' only the none entry (Count 1) the index is 0, which selects none. Because of
                    ' this, reading SongAttributes for the first time replaces
                    ' SelectedSongAttributes.
                    Me.SelectedSongAttributes = New ObservableCollection(Of StationAttribute)({newList(Math.Min(newList.Count, 2) - 1)})
                Case MediaItemTypes.Link
                    Me.SelectedLinkAttributes = New ObservableCollection(Of StationAttribute)({newList(Math.Min(newList.Count, 2) - 1)})
                Case MediaItemTypes.Advert
                    Me.SelectedAdvertAttributes = New ObservableCollection(Of StationAttribute)({newList(Math.Min(newList.Count, 2) - 1)})
                Case MediaItemTypes.NewsMedia
                    Me.SelectedNewsMediaAttributes = New ObservableCollection(Of StationAttribute)({newList(Math.Min(newList.Count, 2) - 1)})
                Case MediaItemTypes.SocialMedia
                Case MediaItemTypes.Location
            End Select
            GetAttributesByItemType = newList
        End If
    End Function

    Private _UseAttribute As Boolean

    <DataMember(EmitDefaultValue:=False)>
    Public Property UseAttribute As Boolean
        Get
            Return Me._UseAttribute
        End Get
        Set(ByVal value As Boolean)
            If Not Me._UseAttribute.Equals(value) Then
                Me._UseAttribute = value
                Me.NotifyPropertyChanged("UseAttribute")
            End If
        End Set
    End Property

    Private _SongAttribute As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property SongAttribute As Integer
        Get
            Return Me._SongAttribute
        End Get
        Set(ByVal value As Integer)
            If Not Me._SongAttribute.Equals(value) Then
                Me._SongAttribute = value
                Me.NotifyPropertyChanged("SongAttribute")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter creates an empty collection on demand, so callers never receive Nothing from it.
    ''' </summary>
    Private _SelectedSongAttributes As ObservableCollection(Of StationAttribute)

    <DataMember(EmitDefaultValue:=False)>
    Public Property SelectedSongAttributes As ObservableCollection(Of StationAttribute)
        Get
            If Me._SelectedSongAttributes Is Nothing Then Me._SelectedSongAttributes = New ObservableCollection(Of StationAttribute)
            Return Me._SelectedSongAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of StationAttribute))
            ' Equals here compares references. When a different collection is assigned, the old
            ' one is cleared before being dropped, so any code still holding the old instance sees
            ' it emptied.
            If Me._SelectedSongAttributes Is Nothing OrElse Not Me._SelectedSongAttributes.Equals(value) Then
                If Me._SelectedSongAttributes IsNot Nothing Then
                    Me._SelectedSongAttributes.Clear()
                End If
                Me._SelectedSongAttributes = value
                Me.NotifyPropertyChanged("SelectedSongAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading this builds the Song list on its first read and can change SelectedSongAttributes.
    ''' Excluded from serialization.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property SongAttributes As List(Of StationAttribute)
        Get
            Return Me.GetAttributesByItemType(MediaItemTypes.Song)
        End Get
    End Property

    Private _LinkAttribute As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property LinkAttribute As Integer
        Get
            Return Me._LinkAttribute
        End Get
        Set(ByVal value As Integer)
            If Not Me._LinkAttribute.Equals(value) Then
                Me._LinkAttribute = value
                Me.NotifyPropertyChanged("LinkAttribute")
            End If
        End Set
    End Property

    Private _SelectedLinkAttributes As ObservableCollection(Of StationAttribute)

    <DataMember(EmitDefaultValue:=False)>
    Public Property SelectedLinkAttributes As ObservableCollection(Of StationAttribute)
        Get
            If Me._SelectedLinkAttributes Is Nothing Then Me._SelectedLinkAttributes = New ObservableCollection(Of StationAttribute)
            Return Me._SelectedLinkAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of StationAttribute))
            If Me._SelectedLinkAttributes Is Nothing OrElse Not Me._SelectedLinkAttributes.Equals(value) Then
                If Me._SelectedLinkAttributes IsNot Nothing Then
                    Me._SelectedLinkAttributes.Clear()
                End If
                Me._SelectedLinkAttributes = value
                Me.NotifyPropertyChanged("SelectedLinkAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same build-on-first-read and default-selection side effect as SongAttributes, for Link.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property LinkAttributes As List(Of StationAttribute)
        Get
            Return Me.GetAttributesByItemType(MediaItemTypes.Link)
        End Get
    End Property

    Private _AdvertAttribute As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property AdvertAttribute As Integer
        Get
            Return Me._AdvertAttribute
        End Get
        Set(ByVal value As Integer)
            If Not Me._AdvertAttribute.Equals(value) Then
                Me._AdvertAttribute = value
                Me.NotifyPropertyChanged("AdvertAttribute")
            End If
        End Set
    End Property

    Private _SelectedAdvertAttributes As ObservableCollection(Of StationAttribute)

    <DataMember(EmitDefaultValue:=False)>
    Public Property SelectedAdvertAttributes As ObservableCollection(Of StationAttribute)
        Get
            If Me._SelectedAdvertAttributes Is Nothing Then Me._SelectedAdvertAttributes = New ObservableCollection(Of StationAttribute)
            Return Me._SelectedAdvertAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of StationAttribute))
            If Me._SelectedAdvertAttributes Is Nothing OrElse Not Me._SelectedAdvertAttributes.Equals(value) Then
                If Me._SelectedAdvertAttributes IsNot Nothing Then
                    Me._SelectedAdvertAttributes.Clear()
                End If
                Me._SelectedAdvertAttributes = value
                Me.NotifyPropertyChanged("SelectedAdvertAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same build-on-first-read and default-selection side effect as SongAttributes, for Advert.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property AdvertAttributes As List(Of StationAttribute)
        Get
            Return Me.GetAttributesByItemType(MediaItemTypes.Advert)
        End Get
    End Property

    Private _NewsMediaAttribute As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property NewsMediaAttribute As Integer
        Get
            Return Me._NewsMediaAttribute
        End Get
        Set(ByVal value As Integer)
            If Not Me._NewsMediaAttribute.Equals(value) Then
                Me._NewsMediaAttribute = value
                Me.NotifyPropertyChanged("NewsMediaAttribute")
            End If
        End Set
    End Property

    Private _SelectedNewsMediaAttributes As ObservableCollection(Of StationAttribute)

    <DataMember(EmitDefaultValue:=False)>
    Public Property SelectedNewsMediaAttributes As ObservableCollection(Of StationAttribute)
        Get
            If Me._SelectedNewsMediaAttributes Is Nothing Then Me._SelectedNewsMediaAttributes = New ObservableCollection(Of StationAttribute)
            Return Me._SelectedNewsMediaAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of StationAttribute))
            If Me._SelectedNewsMediaAttributes Is Nothing OrElse Not Me._SelectedNewsMediaAttributes.Equals(value) Then
                If Me._SelectedNewsMediaAttributes IsNot Nothing Then
                    Me._SelectedNewsMediaAttributes.Clear()
                End If
                Me._SelectedNewsMediaAttributes = value
                Me.NotifyPropertyChanged("SelectedNewsMediaAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same build-on-first-read and default-selection side effect as SongAttributes, for NewsMedia.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property NewsMediaAttributes As List(Of StationAttribute)
        Get
            Return Me.GetAttributesByItemType(MediaItemTypes.NewsMedia)
        End Get
    End Property

    ''' <summary>
    ''' Maps the chosen StationAttribute objects to their AttributeNumber values. A selected none
    ''' entry yields 0. It reads the Selected* properties only, so it never triggers a list build or
    ''' a default selection. Item types without a selection collection return an empty list.
    ''' </summary>
    Public Function GetSelectedAttributes(itemType As MediaItemTypes) As List(Of Integer)
        If itemType = MediaItemTypes.Song Then
            Return Me.SelectedSongAttributes.Select(Function(item) item.AttributeNumber).ToList
        ElseIf itemType = MediaItemTypes.Link Then
            Return Me.SelectedLinkAttributes.Select(Function(item) item.AttributeNumber).ToList
        ElseIf itemType = MediaItemTypes.Advert Then
            Return Me.SelectedAdvertAttributes.Select(Function(item) item.AttributeNumber).ToList
        ElseIf itemType = MediaItemTypes.NewsMedia Then
            Return Me.SelectedNewsMediaAttributes.Select(Function(item) item.AttributeNumber).ToList
        End If
        Return New List(Of Integer)
    End Function

    ''' <summary>
    ''' Returns the single stored attribute number for Song, Link, Advert or NewsMedia, and 0 for
    ''' any other type.
    ''' </summary>
    Public Function GetSelectedAttribute(itemType As MediaItemTypes) As Integer
        If itemType = MediaItemTypes.Song Then
            Return Me.SongAttribute
        ElseIf itemType = MediaItemTypes.Link Then
            Return Me.LinkAttribute
        ElseIf itemType = MediaItemTypes.Advert Then
            Return Me.AdvertAttribute
        ElseIf itemType = MediaItemTypes.NewsMedia Then
            Return Me.NewsMediaAttribute
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Clears through the fields so that collections never created are not created here. It then
    ''' re-applies the same default rule as GetAttributesByItemType, but only for types whose lists
    ''' are already cached. Types never built stay empty, and the integer attribute properties are
    ''' left unchanged.
    ''' </summary>
    Public Sub ClearAllSelections()
        Me.UseAttribute = False
        Me._SelectedSongAttributes?.Clear()
        Me._SelectedLinkAttributes?.Clear()
        Me._SelectedAdvertAttributes?.Clear()
        Me._SelectedNewsMediaAttributes?.Clear()
        If Me._AttributesByItemType IsNot Nothing Then
            If Me._AttributesByItemType.ContainsKey(MediaItemTypes.Song) AndAlso Me._AttributesByItemType(MediaItemTypes.Song).Any Then
                Me.SelectedSongAttributes = New ObservableCollection(Of StationAttribute)({Me._AttributesByItemType(MediaItemTypes.Song)(Math.Min(Me._AttributesByItemType(MediaItemTypes.Song).Count, 2) - 1)})
            End If
            If Me._AttributesByItemType.ContainsKey(MediaItemTypes.Link) AndAlso Me._AttributesByItemType(MediaItemTypes.Link).Any Then
                Me.SelectedLinkAttributes = New ObservableCollection(Of StationAttribute)({Me._AttributesByItemType(MediaItemTypes.Link)(Math.Min(Me._AttributesByItemType(MediaItemTypes.Link).Count, 2) - 1)})
            End If
            If Me._AttributesByItemType.ContainsKey(MediaItemTypes.Advert) AndAlso Me._AttributesByItemType(MediaItemTypes.Advert).Any Then
                Me.SelectedAdvertAttributes = New ObservableCollection(Of StationAttribute)({Me._AttributesByItemType(MediaItemTypes.Advert)(Math.Min(Me._AttributesByItemType(MediaItemTypes.Advert).Count, 2) - 1)})
            End If
            ' Because the key is already present, NewsMediaAttributes returns the cached list
            ' here. This test therefore matches the dictionary checks used for the other types.
            If Me._AttributesByItemType.ContainsKey(MediaItemTypes.NewsMedia) AndAlso Me.NewsMediaAttributes.Any Then
                Me.SelectedNewsMediaAttributes = New ObservableCollection(Of StationAttribute)({Me._AttributesByItemType(MediaItemTypes.NewsMedia)(Math.Min(Me._AttributesByItemType(MediaItemTypes.NewsMedia).Count, 2) - 1)})
            End If
        End If
    End Sub

End Class

''' <summary>
''' Plain holder of inputs for initial database setup; it has no logic of its own.
''' </summary>
Public Class InitialDatabaseSetupParams
    Public DefaultSongCategorySets As MyriadDatabase.DefaultSongCategorySets
    Public ImportCategoriesDatabaseFilename As String
    Public ImportIxdeLinConnectionString As String
End Class
