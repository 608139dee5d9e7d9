' Implements the artist, artist-group and media-item members of IReplicationPartner by passing
' each call to the shared _ResClient field and returning its result unchanged. Each of these
' methods first checks that field. When it is Nothing, the method returns a failed result carrying
' the not-connected text instead of throwing, so callers must inspect the result rather than catch
' exceptions. Writing the media-sync last-checked date is never passed on and fails whether or not
' a client exists.
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadDatabaseCore6.MyriadProgramming
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.ReplicatedSourceGroup

Namespace Replication


Partial Public Class ResReplicationPartner
    Implements IReplicationPartner

    ''' <summary>
    ''' Always returns False with a resource message. groupName and utcNow are ignored, so callers
    ''' cannot use this partner to persist that timestamp.
    ''' </summary>
    Public Async Function WriteMediaSyncLastCheckedDateAsync(groupName As String, utcNow As Date) As Task(Of BooleanResult) _
    Implements IReplicationPartner.WriteMediaSyncLastCheckedDateAsync
        ' Awaiting a completed task keeps the Async signature without doing any asynchronous work.
        Await Task.CompletedTask
        Return New BooleanResult(False) With {
            .FailMessage = My.Resources.PlayoutStringResources.ResReplicationPartnerDoesNotSupportWritingLastTimeRemoteDatabaseCarriedOutMediaSyncText
        }
    End Function

#Region "Artists and Artist groups"

    Public Async Function ReadAllArtistsAsync(isInUse As MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo))) _
    Implements IReplicationPartner.ReadAllArtistsAsync
        If Me._ResClient Is Nothing Then Return New ObjectResult(Of List(Of ArtistInfo)) With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' isInUse is passed through untouched, so any filtering by usage is left to the client.
        Return Await Me._ResClient.ReadAllArtistsAsync(isInUse)
    End Function

    Public Async Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult) _
    Implements IReplicationPartner.ReadOrInsertArtistNameAsync
        If Me._ResClient Is Nothing Then Return New IntegerResult With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' This layer adds no lookup or insert logic of its own. The integer result comes directly
        ' from the client.
        Return Await Me._ResClient.ReadOrInsertArtistNameAsync(artistName)
    End Function

    Public Async Function ReadAllArtistGroupsAsync(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo))) _
    Implements IReplicationPartner.ReadAllArtistGroupsAsync
        If Me._ResClient Is Nothing Then Return New ObjectResult(Of List(Of ArtistGroupInfo)) With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' Both flags are forwarded as given, so whether deleted groups or members are included is
        ' decided by the client.
        Return Await Me._ResClient.ReadAllArtistGroupsAsync(includeDeleted, readMembers)
    End Function

    Public Async Function WriteArtistGroupAsync(info As ArtistGroupInfo, flags As WriteArtistGroupFlags) As Task(Of IntegerResult) _
    Implements IReplicationPartner.WriteArtistGroupAsync
        If Me._ResClient Is Nothing Then Return New IntegerResult With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' flags go to the client unchanged, and the client's integer result is returned as is.
        Return Await Me._ResClient.WriteArtistGroupAsync(info, flags)
    End Function
#End Region

#Region "MediaItems"
    Public Async Function ReadMediaItemAsync(
        mediaId As Integer,
        additionalInfo As MediaItemAdditionalInfoEnum,
        useReadCache As Boolean
    ) As Task(Of ObjectResult(Of MediaItem)) _
    Implements IReplicationPartner.ReadMediaItemAsync

        If Me._ResClient Is Nothing Then Return New ObjectResult(Of MediaItem) With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' useReadCache is forwarded, so whether a cached copy is used is decided by the client,
        ' not here.
        Return Await Me._ResClient.ReadMediaItemAsync(mediaId, additionalInfo, useReadCache)
    End Function

    Public Async Function WriteMediaItemAsync(
        mediaItem As MediaItem,
        additionalInfo As MediaItemAdditionalInfoEnum,
        flags As WriteMediaItemFlags
    ) As Task(Of BooleanResult) _
    Implements IReplicationPartner.WriteMediaItemAsync
        If Me._ResClient Is Nothing Then Return New BooleanResult With {
            .FailMessage = GeneralResources.NotConnectedText
        }
        ' On success the client's BooleanResult is returned unchanged, including any failure
        ' message it carries.
        Return Await Me._ResClient.WriteMediaItemAsync(mediaItem, additionalInfo, flags)
    End Function
#End Region

End Class


End Namespace
