' Defines three bindable view-model classes: a serializable description of a favourites set, the
' display settings for favourites tiles, and a log item view model that also holds a Qae item.
' Every property setter compares the new value with the stored one and raises PropertyChanged only
' when it differs, so bound views refresh once per real change. FavouritesSetListItem derives its
' Title from Filename, and only the members marked DataMember are written when it is serialized.
' FavouritesTilePreferences exports its settings as numeric metrics and string properties.
' QaeLogItemViewModel keeps its log item and Qae item in step through SetQaeAndLogItem.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared

''' <summary>
''' DataContractSerializer creates instances without running a constructor. When staticItems is
''' absent from the data, StaticItems therefore stays Nothing after deserialization. Filename has no
''' DataMember, so a reloaded item keeps its saved Title but has an empty Filename.
''' </summary>
<DataContract(Name:="favouritesSetListItem")>
Public Class FavouritesSetListItem : Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter routes its change notification through here, passing the property name as a
    ''' literal string. Renaming a property therefore needs the matching string changed too.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
        StaticItems = New List(Of FavouriteItemViewModel)
    End Sub

    ''' <summary>
    ''' Filename is assigned through its property, so the Title is derived from it during
    ''' construction.
    ''' </summary>
    Public Sub New(ByVal filename As String, setType As FavouritesTypeEnum, isEditable As Boolean)
        StaticItems = New List(Of FavouriteItemViewModel)
        Me.Filename = filename
        Me.SetType = setType
        Me.IsEditable = isEditable
    End Sub

    Public Sub New(ByVal filename As String, setType As FavouritesTypeEnum, isEditable As Boolean, ByVal itemReference As Integer)
        ' Chaining to the three-argument constructor creates the StaticItems list before
        ' ItemReference is set.
        Me.New(filename, setType, isEditable)
        Me.ItemReference = itemReference
    End Sub

    Private _Filename As String = ""

    Public Property Filename As String
        Get
            Return Me._Filename
        End Get
        Set(value As String)
            ' The shared String.Equals accepts Nothing on either side, so setting Nothing while
            ' the stored value is empty counts as a change.
            If String.Equals(Me._Filename, value) = False Then
                Me._Filename = value
                ' After this notification the setter derives Title from the file name without
                ' folder or extension. For example "sets\Morning.fav" gives "Morning". A Nothing
                ' or empty filename compares as not greater than "" and clears Title, and the
                ' Title setter raises its own notification.
                Me.NotifyPropertyChanged("Filename")
                'Update Title with Filename
                If Me._Filename > "" Then Title = Path.GetFileNameWithoutExtension(Me._Filename) Else Title = ""
            End If
        End Set
    End Property

    Private _Title As String = ""
    <DataMember(Name:="title")> _
    Public Property Title As String
        Get
            Return Me._Title
        End Get
        Set(value As String)
            ' The Nothing check comes first because Equals cannot be called on a Nothing title. A
            ' Nothing title is always replaced and announced.
            If Me._Title Is Nothing OrElse Me._Title.Equals(value) = False Then
                Me._Title = value
                Me.NotifyPropertyChanged("Title")
            End If
        End Set
    End Property

    Private _SetType As FavouritesTypeEnum = FavouritesTypeEnum.Undefined
    <DataMember(Name:="setType")> _
    Public Property SetType As FavouritesTypeEnum
        Get
            Return Me._SetType
        End Get
        Set(value As FavouritesTypeEnum)
            If Me._SetType.Equals(value) = False Then
                Me._SetType = value
                Me.NotifyPropertyChanged("SetType")
            End If
        End Set
    End Property

    Private _IsEditable As Boolean = False
    <DataMember(Name:="isEditable")> _
    Public Property IsEditable As Boolean
        Get
            Return Me._IsEditable
        End Get
        Set(value As Boolean)
            If Me._IsEditable.Equals(value) = False Then
                Me._IsEditable = value
                Me.NotifyPropertyChanged("IsEditable")
            End If
        End Set
    End Property

    Private _StaticItems As List(Of FavouriteItemViewModel)
    ''' <summary>
    ''' This setter raises no notification, so replacing the list does not refresh bindings. With
    ''' EmitDefaultValue False, a Nothing list is left out of the serialized output.
    ''' </summary>
    <DataMember(Name:="staticItems", EmitDefaultValue:=False, IsRequired:=False)>
    Public Property StaticItems As List(Of FavouriteItemViewModel)
        Get
            Return Me._StaticItems
        End Get
        Set(value As List(Of FavouriteItemViewModel))
            Me._StaticItems = value
        End Set
    End Property

    Private _ItemReference As Integer
    ''' <summary>
    ''' An ItemReference of 0 is not written. Because it is not required, a missing value reads back
    ''' as 0.
    ''' </summary>
    <DataMember(Name:="itemReference", EmitDefaultValue:=False, IsRequired:=False)>
    Public Property ItemReference As Integer
        Get
            Return Me._ItemReference
        End Get
        Set(value As Integer)
            Me._ItemReference = value
        End Set
    End Property

End Class
''' <summary>
''' Display settings for favourites tiles. Its setters notify through the base class's
''' NotifyPropertyChanged.
''' </summary>
Public Class FavouritesTilePreferences : Inherits TilePreferencesBase

    Private _ShowImages As Boolean = True
    Public Property ShowImages As Boolean
        Get
            Return Me._ShowImages
        End Get
        Set(value As Boolean)
            If Me._ShowImages <> value Then
                Me._ShowImages = value
                Me.NotifyPropertyChanged("ShowImages")
            End If
        End Set
    End Property

    Private _ShowItemTypeColors As Boolean = True
    Public Property ShowItemTypeColors As Boolean
        Get
            Return Me._ShowItemTypeColors
        End Get
        Set(value As Boolean)
            If Me._ShowItemTypeColors.Equals(value) = False Then
                Me._ShowItemTypeColors = value
                Me.NotifyPropertyChanged("ShowItemTypeColors")
            End If
        End Set
    End Property

    Private _FillEntireItemWithColor As Boolean
    Public Property FillEntireItemWithColor As Boolean
        Get
            Return Me._FillEntireItemWithColor
        End Get
        Set(value As Boolean)
            If Me._FillEntireItemWithColor.Equals(value) = False Then
                Me._FillEntireItemWithColor = value
                Me.NotifyPropertyChanged("FillEntireItemWithColor")
            End If
        End Set
    End Property

    Private _ShowCategoryColors As Boolean = True
    Public Property ShowCategoryColors As Boolean
        Get
            Return Me._ShowCategoryColors
        End Get
        Set(value As Boolean)
            If Me._ShowCategoryColors.Equals(value) = False Then
                Me._ShowCategoryColors = value
                Me.NotifyPropertyChanged("ShowCategoryColors")
            End If
        End Set
    End Property

    Private _ProgressBarType As ProgressBarTypeEnum = ProgressBarTypeEnum.Undefined
    Public Property ProgressBarType As ProgressBarTypeEnum
        Get
            Return Me._ProgressBarType
        End Get
        Set(value As ProgressBarTypeEnum)
            If Me._ProgressBarType.Equals(value) = False Then
                Me._ProgressBarType = value
                Me.NotifyPropertyChanged("ProgressBarType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default grid is 4 columns by 5 rows. The setter accepts any integer without range
    ''' checks.
    ''' </summary>
    Private _NumberColumns As Integer = 4
    Public Property NumberColumns As Integer
        Get
            Return Me._NumberColumns
        End Get
        Set(value As Integer)
            If value <> Me._NumberColumns Then
                Me._NumberColumns = value
                Me.NotifyPropertyChanged("NumberColumns")
            End If
        End Set
    End Property

    Private _NumberRows As Integer = 5
    Public Property NumberRows As Integer
        Get
            Return Me._NumberRows
        End Get
        Set(value As Integer)
            If value <> Me._NumberRows Then
                Me._NumberRows = value
                Me.NotifyPropertyChanged("NumberRows")
            End If
        End Set
    End Property

    Private _SetListIsExpanded As Boolean = True
    Public Property SetListIsExpanded As Boolean
        Get
            Return Me._SetListIsExpanded
        End Get
        Set(value As Boolean)
            If Me._SetListIsExpanded.Equals(value) = False Then
                Me._SetListIsExpanded = value
                Me.NotifyPropertyChanged("SetListIsExpanded")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The first five entries use Add, which throws ArgumentException if the caller's dictionary
    ''' already holds that key. The last two use the indexer, which overwrites an existing value.
    ''' CType turns True into -1 and False into 0, so ShowImages True stores -1. ProgressBarType is
    ''' stored as its enum name, for example "Undefined".
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("numberColumns", Me.NumberColumns)
        metrics.Add("numberRows", Me.NumberRows)
        metrics.Add("FillEntireItemWithColor", CType(Me.FillEntireItemWithColor, Integer))
        metrics.Add("showCategoryColors", CType(Me.ShowCategoryColors, Integer))
        metrics.Add("showItemTypeColors", CType(Me.ShowItemTypeColors, Integer))
        metrics("showImages") = CType(Me.ShowImages, Integer)
        metrics("setListIsExpanded") = CType(Me.SetListIsExpanded, Integer)
        'properties
        props("progressBarType") = Me.ProgressBarType.ToString
    End Sub

End Class
''' <summary>
''' Log item view model that also carries the Qae item the log item came from.
''' </summary>
Public Class QaeLogItemViewModel : Inherits LogItemViewModel : Implements IDisposable

    Private _QaeItem As QaeBaseItem

    Public Property QaeItem As QaeBaseItem
        Get
            Return Me._QaeItem
        End Get
        Set(value As QaeBaseItem)
            ' This setter changes only the Qae item and leaves the log item untouched. Use
            ' SetQaeAndLogItem to update both together.
            If Me._QaeItem Is Nothing OrElse Me._QaeItem.Equals(value) = False Then
                Me._QaeItem = value
                Me.NotifyPropertyChanged("QaeItem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Updates the log item and the Qae item from one Qae item, then raises at most one
    ''' notification. The flags record which of the two actually changed.
    ''' </summary>
    Public Sub SetQaeAndLogItem(ByVal qItem As QaeBaseItem)
        Dim fullRefresh As Boolean = False
        Dim qaeRefresh As Boolean = False
        ' A Nothing argument clears both items, and the category attribute is cleared with the log
        ' item. Nothing is raised when both were already empty.
        If qItem Is Nothing Then
            If Me._LogItem IsNot Nothing Then
                Me._LogItem = Nothing
                Me._CategoryAttribute = Nothing
                fullRefresh = True
            End If
            If Me._QaeItem IsNot Nothing Then
                Me._QaeItem = Nothing
                qaeRefresh = True
            End If
        Else
            ' The log item always comes from qItem.LogItem. A change here needs a full refresh
            ' because the base view model's displayed values depend on the log item.
            If Me._LogItem Is Nothing OrElse Me._LogItem.Equals(qItem.LogItem) = False Then
                Me._LogItem = qItem.LogItem
                fullRefresh = True
            End If
            If Me._QaeItem Is Nothing OrElse Me._QaeItem.Equals(qItem) = False Then
                Me._QaeItem = qItem
                qaeRefresh = True
            End If
        End If

        ' Passing Nothing as the property name tells bound views that all properties changed,
        ' which includes QaeItem. A second notification is therefore not needed.
        If fullRefresh Then
            'trigger updates to everything if any changes above.
            Me.NotifyPropertyChanged(Nothing)
        ElseIf qaeRefresh Then
            Me.NotifyPropertyChanged("QaeItem")
        End If
    End Sub

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' The item-type colour details are handed to the base view model.
    ''' </summary>
    Public Sub New(ByVal colorsDictionary As GaldeLio.Common6.UI.ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass))
        MyBase.New(colorsDictionary)
    End Sub

#Region "  Disposal  "

    ''' <summary>
    ''' Once this is True, later Dispose calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' References are cleared only when MyriadItemTypesDetails is still set, and the disposing
        ' argument is not consulted. The flag is set either way.
        If Not Me.disposedValue Then
            If Me.MyriadItemTypesDetails IsNot Nothing Then
                Me.MyriadItemTypesDetails = Nothing
                Me._LogItem = Nothing
                Me._CategoryAttribute = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

End Class
