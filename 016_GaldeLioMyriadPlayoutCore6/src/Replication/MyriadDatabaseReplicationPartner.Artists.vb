' Exposes the local Myriad database's artist, artist-group and media-change queries through
' IReplicationPartner. Each member passes its arguments unchanged to MyriadDatabase.Media and
' returns that call's result without inspecting it. Success, failure and empty results are
' therefore whatever the database layer reports. The class holds no state here, and the calls need
' no set order.
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6
Imports System.Data.SqlClient
Imports GaldeLio.Common6.Types
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia

Namespace Replication
Partial Public Class MyriadDatabaseReplicationPartner
	Implements IReplicationPartner

	''' <summary>
	''' The in-use filter goes straight through, so the database layer decides what it selects.
	''' </summary>
	Public Async Function ReadAllArtistsAsync(isInUse As MyriadMedia.MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo))) Implements IReplicationPartner.ReadAllArtistsAsync
		Return Await MyriadDatabase.Media.ReadAllArtistsAsync(isInUse)
	End Function

	''' <summary>
	''' The name is passed as given, with no trimming or null check here.
	''' </summary>
	Public Async Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult) Implements IReplicationPartner.ReadOrInsertArtistNameAsync
		Return Await MyriadDatabase.Media.ReadOrInsertArtistNameAsync(artistName)
	End Function

	''' <summary>
	''' Whether deleted groups and their members appear is decided by the database call.
	''' </summary>
	Public Async Function ReadAllArtistGroupsAsync(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo))) Implements IReplicationPartner.ReadAllArtistGroupsAsync
		Return Await MyriadDatabase.Media.ReadAllArtistGroupsAsync(includeDeleted, readMembers)
	End Function

	Public Async Function WriteArtistGroupAsync(info As ArtistGroupInfo, flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of IntegerResult) Implements IReplicationPartner.WriteArtistGroupAsync
		Return Await MyriadDatabase.Media.WriteArtistGroupAsync(info, flags)
	End Function

	''' <summary>
	''' Reads the list of media items modified within the specified range of media IDs.
	''' </summary>
	Public Async Function ReadMediaItemsModifiedByRangeAsync(startMediaId As Integer, endMediaId As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) Implements IReplicationPartner.ReadMediaItemsModifiedByRangeAsync
		' The range bounds are neither checked nor reordered before they reach the database layer.
		Return Await MyriadDatabase.Media.ReadItemsModifiedByRangeAsync(startMediaId, endMediaId)
	End Function

	''' <summary>
	''' Reads the list of media items modified after a specified date-time and optionally within the specified range of media IDs.
	''' </summary>
	Public Async Function ReadMediaItemsModifiedSinceAsync(modifiedSinceUtc? As Date, startMediaId? As Integer, endMediaId? As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) Implements IReplicationPartner.ReadMediaItemsModifiedSinceAsync
		' A Nothing argument reaches the database layer as Nothing.
		Return Await MyriadDatabase.Media.ReadItemsModifiedSinceAsync(modifiedSinceUtc, startMediaId, endMediaId)
	End Function

	''' <summary>
	''' Reads the file info of a media item.
	''' </summary>
	Public Async Function ReadMediaItemFileInfoAsync(mediaId As Integer) As Task(Of ReadMediaItemFileInfoResult) Implements IReplicationPartner.ReadMediaItemFileInfoAsync
		' The awaited task is already complete, so the file-info read below runs synchronously on
		' the calling thread.
		Await Task.CompletedTask
		Return MyriadDatabase.Media.ReadMediaItemFileInfo(mediaId)
	End Function
End Class
End Namespace
