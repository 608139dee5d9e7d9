Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadDatabaseCore6
Imports MediaObjectModel = GaldeLio.MyriadDatabaseCore6.MediaObjectModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Common6.UI.InteractionRequest
Imports Microsoft.AspNet.SignalR.Client
Imports System.Threading
Imports System.Threading.Tasks
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.ClientParameters
Imports Namotion.Reflection
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json
Imports GaldeLio.MyriadPlayoutCore6.Media
Imports System.Windows.Threading
Imports GaldeLio.MyriadDatabaseCore6.FavouritesPreferences
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.Common6.DataClass
Imports Dropbox.Api.Users

Namespace Connections.SignalR
Partial Public Class PlayoutManagerClient
    Inherits RemoteClientConnectionBase
    Implements IPlayoutManagerCallback

    ''' <summary>
    ''' Get all the top level sets in a given type
    ''' </summary>
    ''' <returns>A single top-level FavSet which all other sets are children of</returns>
    Public Async Function FavouritesGetSetsListAsync(setsType As DbCoreShared.FavouritesTypeEnum) As Task(Of FavouritesSetList)
        Try
            ' With no connection this returns Nothing without logging anything.
            If _HubProxy Is Nothing Then
                Return Nothing
            End If

            Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of FavouritesSetList))("FavouritesGetSetsList", setsType)
            If result?.Result IsNot Nothing Then
                ' Sets read from the server are marked not editable on this client.
                result.Result.IsEditable = False
            End If
            Return result?.Result
        Catch ex As Exception
            ___BRDebug.ReportError("getting the Favourites Sets List", ex, True, False)
            Return Nothing
        End Try
    End Function

    Public Async Function FavouritesGetSetsListAsync(setsType As DbCoreShared.FavouritesTypeEnum, title As String) As Task(Of FavouritesSet)
        Try
            If _HubProxy Is Nothing Then
                Return Nothing
            End If

            Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of FavouritesSet))("FavouritesReadSet", setsType, title)
            ' A set whose FavouritesList is null gives Nothing, the same as a missing set.
            If result?.Result?.FavouritesList IsNot Nothing Then
                For Each favouriteItemViewModel In result.Result.FavouritesList
                    ' Each item's image locations are replaced with an empty list. Items with no
                    ' MediaItem are skipped.
                    favouriteItemViewModel.MediaItem?.SetImageLocations(New List(Of MediaImage))
                Next
                Return result.Result
            End If
            Return Nothing
        Catch ex As Exception
            ___BRDebug.ReportError("getting the Favourites Sets List", ex, True, False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Play (or Cue) a Favourite Item by reference (we need a Custom Method to handle the different media types)
    ''' </summary>
    ''' <returns>[0] if failed, otherwise the internal FavouritesID of the item because only it can know which revision is active</returns>
    Public Async Function FavouritesPlayItemAsync(favouriteIndex As Integer, mediaId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of Integer)
        Try
            If _HubProxy Is Nothing Then
                ' Nothing for an Integer result is 0, so a missing connection looks the same as a
                ' failed play.
                Return Nothing
            End If

            ' The count goes up before the server is called, so it counts attempts, including ones
            ' that fail or return 0. Interlocked keeps it correct when plays run concurrently.
            Interlocked.Increment(_FavouritesPlayedCount)

            Dim result = Await _HubProxy.Invoke(Of IntegerResult)("FavouritesPlayItem", favouriteIndex, mediaId, playMode)
            ' A null reply also gives 0, the same as a failure.
            Return If(result Is Nothing, 0, result.Result)
        Catch ex As Exception
            ___BRDebug.ReportError($"Playing Favourite {favouriteIndex} ({mediaId})", ex, True, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Cue a Favourite Item by reference (we need a Custom Method to handle the different media types)
    ''' </summary>
    ''' <returns>[0] if failed, otherwise the internal FavouritesID of the item because only it can know which revision is active</returns>
    Public Async Function FavouritesCueItemAsync(favouriteIndex As Integer, mediaId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of Integer)
        Try
            ' Cueing does not add to the played count; only playing does.
            If _HubProxy Is Nothing Then Return Nothing

            Dim result = Await _HubProxy.Invoke(Of IntegerResult)("FavouritesCueItem", favouriteIndex, mediaId, playMode)
            Return If(result Is Nothing, 0, result.Result)
        Catch ex As Exception
            ___BRDebug.ReportError($"Cueing Favourite {favouriteIndex} ({mediaId})", ex, True, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Favourites Play Split Group
    ''' </summary>
    Public Async Function FavouritesPlaySplitGroupAsync(groupId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of BooleanResult)
        Try
            If _HubProxy Is Nothing Then
                ' Unlike the item methods, this returns a null BooleanResult, not a false one,
                ' both here and after an error. Callers must check for null.
                Return Nothing
            End If

            Interlocked.Increment(_FavouritesPlayedCount)

            Return Await _HubProxy.Invoke(Of BooleanResult)("FavouritesPlaySplitGroup", groupId, playMode)
        Catch ex As Exception
            ___BRDebug.ReportError($"Playing Favourite Split Group {groupId}", ex, True, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Favourites Cue Split Group
    ''' </summary>
    Public Async Function FavouritesCueSplitGroupAsync(groupId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of BooleanResult)
        Try
            If _HubProxy Is Nothing Then
                Return Nothing
            End If

            Return Await _HubProxy.Invoke(Of BooleanResult)("FavouritesCueSplitGroup", groupId, playMode)
        Catch ex As Exception
            ___BRDebug.ReportError($"Cuing Favourite Split Group {groupId}", ex, True, False)
            Return Nothing
        End Try
    End Function


End Class

End Namespace
