Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A favourites set: its title (the file name without extension), type and keys. The keys are numbered
''' from 1; SetFavourite assigns or clears one, SaveToFile writes the set to its file.
''' </summary>
<DataContract(Name:="favouritesSet")>
Public Class FavouritesSet
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Raised with the key's index when a key is assigned or cleared.
    ''' </summary>
    Public Event FavouriteChanged(sender As FavouritesSet, favouriteIndex As Integer)

    Public Sub New()
    End Sub

    Public Sub New(filename As String, setType As DbCoreShared.FavouritesTypeEnum, isEditable As Boolean)
        Me.Filename = filename
        Me.SetType = setType
        Me.IsEditable = isEditable
    End Sub

    Private _Filename As String = ""
    Public Property Filename As String
        Get
            Return _Filename
        End Get
        Set(value As String)
            If Not String.Equals(_Filename, value) Then
                _Filename = value
                Title = If(String.IsNullOrEmpty(value), "", Path.GetFileNameWithoutExtension(value))
                NotifyPropertyChanged(NameOf(Filename))
            End If
        End Set
    End Property

    <DataMember(Name:="title")>
    Public Property Title As String = ""

    <DataMember(Name:="setType")>
    Public Property SetType As DbCoreShared.FavouritesTypeEnum

    Public Property IsEditable As Boolean

    Private _FavouritesList As List(Of FavouriteItemViewModel)
    ''' <summary>
    ''' The keys in index order.
    ''' </summary>
    <DataMember(Name:="favourites")>
    Public Property FavouritesList As List(Of FavouriteItemViewModel)
        Get
            If _FavouritesList Is Nothing Then _FavouritesList = New List(Of FavouriteItemViewModel)
            Return _FavouritesList
        End Get
        Set(value As List(Of FavouriteItemViewModel))
            _FavouritesList = value
            NotifyPropertyChanged(NameOf(FavouritesList))
        End Set
    End Property

    ''' <summary>
    ''' Assigns a media item to key favouriteIndex (from 1), or clears it with Nothing. Keys up to the
    ''' index are created as needed.
    ''' </summary>
    Public Sub SetFavourite(favouriteIndex As Integer, mediaItem As MediaItem)
        If favouriteIndex < 1 Then Exit Sub
        Dim list = FavouritesList
        For n = list.Count + 1 To favouriteIndex
            list.Add(New FavouriteItemViewModel(n, SetType))
        Next
        Dim key = list.FirstOrDefault(Function(f) f.FavouriteIndex = favouriteIndex)
        If key Is Nothing Then
            key = New FavouriteItemViewModel(favouriteIndex, SetType)
            list.Add(key)
            list.Sort(Function(a, b) a.FavouriteIndex.CompareTo(b.FavouriteIndex))
        End If
        key.MediaItem = mediaItem
        RaiseEvent FavouriteChanged(Me, favouriteIndex)
    End Sub

    ''' <summary>
    ''' Writes the set to its file; False (with the error logged) when it has no file or can't be written.
    ''' </summary>
    Public Function SaveToFile() As Boolean
        If String.IsNullOrWhiteSpace(Filename) Then Return False
        Try
            Dim folder = Path.GetDirectoryName(Filename)
            If Not String.IsNullOrEmpty(folder) Then Directory.CreateDirectory(folder)
            Using fs As New FileStream(Filename, FileMode.Create, FileAccess.Write)
                Dim ser As New DataContractSerializer(GetType(FavouritesSet))
                ser.WriteObject(fs, Me)
            End Using
            Return True
        Catch ex As Exception
            ___BRDebug.AppendException(ex)
            Return False
        End Try
    End Function

End Class
