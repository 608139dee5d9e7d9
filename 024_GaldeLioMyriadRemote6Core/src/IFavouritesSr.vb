' Declares asynchronous calls that read and edit favourites sets, each set named by a favourites
' type plus a title.
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.HandlerCore6.Connections
Imports GaldeLio.Common6

Public Interface IFavouritesSr
    Function ReadFavouritesSetsList(setsType As DbCoreShared.FavouritesTypeEnum) As Task(Of ObjectResult(Of FavouritesSetList))
    Function ReadFavouritesSet(setsType As DbCoreShared.FavouritesTypeEnum, title As String) As Task(Of ObjectResult(Of FavouritesSet))

    ''' <summary>
    ''' Places one media id at a numbered position within the set chosen by type and title.
    ''' </summary>
    Function WriteFavouritesSetItem(setType As DbCoreShared.FavouritesTypeEnum, title As String, favouriteIndex As Integer, mediaId As Integer) As Task(Of BooleanResult)
    Function AddFavouritesSet(setType As DbCoreShared.FavouritesTypeEnum, title As String) As Task(Of BooleanResult)
    ''' <summary>
    ''' Renaming takes both titles because the title is what picks out a set.
    ''' </summary>
    Function RenameFavouritesSet(setType As DbCoreShared.FavouritesTypeEnum, oldTitle As String, newTitle As String) As Task(Of BooleanResult)
    Function DeleteFavouritesSet(setType As DbCoreShared.FavouritesTypeEnum, title As String) As Task(Of BooleanResult)
End Interface
