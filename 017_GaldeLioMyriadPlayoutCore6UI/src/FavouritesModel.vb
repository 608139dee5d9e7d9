' The favourites the playout tiles share: the lists of personal, shared and network sets, the set
' in use, and the firing of one of its keys through the application's quick play.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6

Public Class FavouritesModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Class CurrentSetChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property CurrentSet As FavouritesSet
        Public Sub New(currentSet As FavouritesSet)
            Me.CurrentSet = currentSet
        End Sub
    End Class

    Public Class CurrentSetKeyChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property FavouriteIndex As Integer
        Public Sub New(favouriteIndex As Integer)
            Me.FavouriteIndex = favouriteIndex
        End Sub
    End Class

    ''' <summary>
    ''' Raised when another set becomes the current one.
    ''' </summary>
    Public Event CurrentSetChanged(sender As FavouritesModel, e As CurrentSetChangedEventArgs)

    ''' <summary>
    ''' Raised when a key of the current set is assigned or cleared.
    ''' </summary>
    Public Event CurrentSetFavouriteChanged(sender As FavouritesModel, e As CurrentSetKeyChangedEventArgs)

    Public ReadOnly Property PersonalSets As New FavouritesSetList(FavouritesTypeEnum.Personal)
    Public ReadOnly Property SharedSets As New FavouritesSetList(FavouritesTypeEnum.Shared)
    Public ReadOnly Property NetworkSets As New FavouritesSetList(FavouritesTypeEnum.Network)

    ''' <summary>
    ''' Plays the fired favourites.
    ''' </summary>
    Public Property AppCallback As IAppCallback

    Private WithEvents _CurrentSet As FavouritesSet
    Public Property CurrentSet As FavouritesSet
        Get
            Return _CurrentSet
        End Get
        Set(value As FavouritesSet)
            If _CurrentSet IsNot value Then
                _CurrentSet = value
                NotifyPropertyChanged("CurrentSet")
                RaiseEvent CurrentSetChanged(Me, New CurrentSetChangedEventArgs(value))
            End If
        End Set
    End Property

    Private Sub _CurrentSet_FavouriteChanged(sender As FavouritesSet, favouriteIndex As Integer) Handles _CurrentSet.FavouriteChanged
        RaiseEvent CurrentSetFavouriteChanged(Me, New CurrentSetKeyChangedEventArgs(favouriteIndex))
    End Sub

    Public Function GetSets(setType As FavouritesTypeEnum) As FavouritesSetList
        Select Case setType
            Case FavouritesTypeEnum.Personal : Return PersonalSets
            Case FavouritesTypeEnum.Shared : Return SharedSets
            Case FavouritesTypeEnum.Network : Return NetworkSets
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Deletes the set's file and takes it off its list; the current set is dropped when it is the
    ''' one deleted.
    ''' </summary>
    Public Function DeleteSet(setType As FavouritesTypeEnum, filename As String, silentMode As Boolean) As BooleanResult
        Try
            If Not String.IsNullOrEmpty(filename) AndAlso IO.File.Exists(filename) Then IO.File.Delete(filename)
        Catch ex As Exception
            ___BRDebug.AppendException(ex)
            Return New BooleanResult(False, ex.Message)
        End Try
        Dim sets = GetSets(setType)
        If sets IsNot Nothing Then
            For Each item In sets.Items.Where(Function(i) String.Equals(i.Filename, filename, StringComparison.OrdinalIgnoreCase)).ToList
                sets.Items.Remove(item)
            Next
        End If
        If _CurrentSet IsNot Nothing AndAlso _CurrentSet.SetType = setType AndAlso String.Equals(_CurrentSet.Filename, filename, StringComparison.OrdinalIgnoreCase) Then
            CurrentSet = Nothing
        End If
        Return New BooleanResult(True)
    End Function

    ''' <summary>
    ''' Plays the key's media item; a key with no item does nothing.
    ''' </summary>
    Public Async Function FireFavouriteAsync(item As FavouriteItemViewModel, silentMode As Boolean) As Task
        If item?.MediaItem Is Nothing OrElse AppCallback Is Nothing Then Return
        Await AppCallback.QuickPlayMediaItemAsync(Me, New QuickPlayParams(item.MediaItem, QuickPlayMediaModeEnum.FullItem, MediaEngCoreShared.PlayMediaSourceEnum.Favourites, PlayerOrderSettings.ItemTypesEnum.FavouriteItem), silentMode)
    End Function

    ''' <summary>
    ''' Fires the current set's key numbered from 1 (the keyboard's Ctrl+digit shortcuts).
    ''' </summary>
    Public ReadOnly Property FireFavouriteByIndexCommand As New Prism.Commands.DelegateCommand(Of Integer)(
        Async Sub(index) Await FireFavouriteAsync(_CurrentSet?.FavouritesList.FirstOrDefault(Function(f) f.FavouriteIndex = index), False))

End Class
