Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' One node of the filter trees of the media library, the clock editor and the rules editor.
''' IntegerTag and Tag carry what the screen that built the node needs back when it is selected
''' or dropped; Items holds its child nodes, and ParentFilterItem points back at the node a
''' child was found under.
''' </summary>
Public Class FilterItemBase
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(caption As String)
        _Caption = caption
    End Sub

    Private _Caption As String
    Public Overridable Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            If _Caption <> value Then
                _Caption = value
                NotifyPropertyChanged(NameOf(Caption))
            End If
        End Set
    End Property

    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            If _IsSelected <> value Then
                _IsSelected = value
                NotifyPropertyChanged(NameOf(IsSelected))
            End If
        End Set
    End Property

    Private _IsExpanded As Boolean
    Public Property IsExpanded As Boolean
        Get
            Return _IsExpanded
        End Get
        Set(value As Boolean)
            If _IsExpanded <> value Then
                _IsExpanded = value
                NotifyPropertyChanged(NameOf(IsExpanded))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A node of the media library's "search results" tree, built from the last search.
    ''' </summary>
    Public Property IsSearchResults As Boolean
    Public Property IntegerTag As Integer
    Public Property Tag As Object
    Public Property ItemCount As Integer
    Public Property Items As New ObservableCollection(Of FilterItemBase)

    ''' <summary>
    ''' The node this one was found under; weak, so a child does not keep a discarded tree alive.
    ''' </summary>
    Public Property ParentFilterItem As WeakReference(Of FilterItemBase)

    ''' <summary>
    ''' Nothing when no parent was set or it has been collected.
    ''' </summary>
    Public Function GetParentFilterItem() As FilterItemBase
        Dim parent As FilterItemBase = Nothing
        If ParentFilterItem IsNot Nothing AndAlso ParentFilterItem.TryGetTarget(parent) Then Return parent
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return Caption
    End Function

End Class

''' <summary>
''' A heading node; its children are the selectable entries.
''' </summary>
Public Class FilterItemCaption
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(caption As String)
        MyBase.New(caption)
    End Sub

    Public Sub New(caption As String, integerTag As Integer)
        MyBase.New(caption)
        Me.IntegerTag = integerTag
    End Sub

    Public Sub New(caption As String, integerTag As Integer, tag As Object)
        Me.New(caption, integerTag)
        Me.Tag = tag
    End Sub

End Class

''' <summary>
''' A log item type; with no caption given, the caption is the type's description.
''' </summary>
Public Class FilterItemType
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(itemType As MyriadItemTypes)
        Me.New(itemType, Nothing)
    End Sub

    Public Sub New(itemType As MyriadItemTypes, caption As String)
        MyBase.New(caption)
        _ItemType = itemType
        If caption Is Nothing Then Me.Caption = ItemDescription
    End Sub

    Public ReadOnly Property ItemType As MyriadItemTypes

    Public ReadOnly Property ItemDescription As String
        Get
            Return EnumDescription(_ItemType)
        End Get
    End Property

End Class

''' <summary>
''' A release year of items of one log item type.
''' </summary>
Public Class FilterYear
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(caption As String, year As Short, itemType As MyriadItemTypes)
        MyBase.New(caption)
        _Year = year
        _ItemType = itemType
    End Sub

    Public ReadOnly Property Year As Short
    Public ReadOnly Property ItemType As MyriadItemTypes

End Class

''' <summary>
''' A station attribute (category, type, genre...); the caption is the attribute's description.
''' </summary>
Public Class FilterStationAttribute
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(attribute As StationAttribute)
        MyBase.New(attribute?.Description)
        _Attribute = attribute
    End Sub

    Public Sub New(attribute As StationAttribute, integerTag As Integer)
        Me.New(attribute)
        Me.IntegerTag = integerTag
    End Sub

    Public ReadOnly Property Attribute As StationAttribute

    ''' <summary>
    ''' Whether the attribute's media items have been read into Items.
    ''' </summary>
    Public Property ItemsLoaded As Boolean

End Class

''' <summary>
''' All the attributes of one type, of media items of one type.
''' </summary>
Public Class FilterAttributeType
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(itemType As MediaItemTypes, attributeType As AttributeTypeInfo)
        MyBase.New(attributeType?.Description)
        _ItemType = itemType
        _AttributeType = attributeType
    End Sub

    Public ReadOnly Property ItemType As MediaItemTypes
    Public ReadOnly Property AttributeType As AttributeTypeInfo

End Class

''' <summary>
''' The current user's own range of media ids.
''' </summary>
Public Class FilterMyMedia
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Sub New(caption As String)
        MyBase.New(caption)
    End Sub

    Public Property StartId As Integer
    Public Property EndId As Integer

End Class

''' <summary>
''' The root of a filter tree: its Items are the top-level nodes the tree view shows.
''' </summary>
Public Class FilterTreeRoot
    Inherits FilterItemBase

    Public Sub ClearItems()
        Items.Clear()
    End Sub

End Class
