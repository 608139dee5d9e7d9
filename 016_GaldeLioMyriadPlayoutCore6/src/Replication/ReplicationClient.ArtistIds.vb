' Assigns an artist id to each artist in the group, first by matching its CRM id against the known
' artists, then by asking the replication partner to read or insert the name.
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Logging
Imports GaldeLio.MyriadCore6.Signalling
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Entities
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports GaldeLio.MyriadPlayoutCore6.RomPropagation.Recordings

Namespace Replication

	Partial Public Class ReplicationClient

		Private Async Function ResolveArtistIdsAsync(artistGroup As ArtistGroupInfo, artists As List(Of ArtistInfo), partner As IReplicationPartner) As Task
			For Each artist In artistGroup.Artists
				' With no CRM id match, FirstOrDefault gives the default of zero, which the check
				' below treats as unresolved.
				artist.ArtistId = (From existingArtist In artists
								   Where existingArtist.ArtistCrmId = artist.ArtistCrmId).Select(Function(existingArtist) existingArtist.ArtistId).FirstOrDefault()
				If artist.ArtistId = 0 Then
					Dim artistIdResult = Await partner.ReadOrInsertArtistNameAsync(artist.ArtistName)
					' A null result leaves the artist id at zero.
					If artistIdResult IsNot Nothing Then
						artist.ArtistId = artistIdResult.Result
					End If
				End If
			Next
		End Function
	End Class
End Namespace
