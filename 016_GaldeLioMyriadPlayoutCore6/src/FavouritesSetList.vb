Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' The sets of one type (personal, shared, network...) as the set lists show them.
''' </summary>
<DataContract(Name:="favouritesSetList")>
Public Class FavouritesSetList

    Public Sub New()
    End Sub

    Public Sub New(setType As DbCoreShared.FavouritesTypeEnum)
        Me.SetType = setType
    End Sub

    <DataMember(Name:="setType")>
    Public Property SetType As DbCoreShared.FavouritesTypeEnum

    ''' <summary>
    ''' False for the sets read from another computer, which are shown and not changed here.
    ''' </summary>
    Public Property IsEditable As Boolean = True

    Private _Items As ObservableCollection(Of FavouritesSetListItem)
    <DataMember(Name:="items")>
    Public Property Items As ObservableCollection(Of FavouritesSetListItem)
        Get
            If _Items Is Nothing Then _Items = New ObservableCollection(Of FavouritesSetListItem)
            Return _Items
        End Get
        Set(value As ObservableCollection(Of FavouritesSetListItem))
            _Items = value
        End Set
    End Property

End Class
