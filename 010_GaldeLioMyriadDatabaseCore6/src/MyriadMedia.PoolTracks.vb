' Wraps a pool track service client so the rest of the media class can fetch track details, list
' the latest tracks by date, run a quick search and get a preview URL. Every request first awaits
' EnsurePoolClientAsync and, if that fails, returns its failure inside the result type. Otherwise
' it calls _PoolClient, turns OperationCanceledException into a cancelled message and turns any
' other exception into the text returned by ReportError. Only track details are cached, in
' _PoolMemoryCache under the track id. A shared helper copies fetched details into import
' settings.
Imports System.Runtime.Caching
Imports System.Threading
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.MyriadMediaServer
Imports GaldeLio.SmoothStream6

Partial Public Class MyriadMedia : Implements Media.IMedia, System.ComponentModel.INotifyPropertyChanged

    Public Async Function RequestPoolTrackInfoAsync(poolTrackId As Integer, ct As CancellationToken) As Task(Of ObjectResult(Of PromoOnly.TrackListingBase))
        ' Ids of zero or below are rejected before the cache or the client is touched, giving a
        ' null value with a failure message.
        If poolTrackId <= 0 Then
            Return New ObjectResult(Of PromoOnly.TrackListingBase)(Nothing, My.Resources.MediaSourceResources.NoPromoOnlyDetailsProvidedFailedText)
        End If

        ' The key is just the id as invariant text, so track 4521 is stored under "4521".
        Dim cacheKey As String = $"{poolTrackId.ToInvariantString}"
        Dim cacheResult As Object = _PoolMemoryCache.Get(cacheKey)
        ' The type check means an entry of any other type under the same key counts as a miss and
        ' is fetched again.
        If cacheResult IsNot Nothing AndAlso TypeOf cacheResult Is PromoOnly.TrackListingBase Then
            Return New ObjectResult(Of PromoOnly.TrackListingBase)(DirectCast(cacheResult, PromoOnly.TrackListingBase))
        End If

        ' Done after the cache lookup, so a cached hit is returned without the client being
        ' ensured.
        Dim pbr As BooleanResult = Await EnsurePoolClientAsync()
        If Not pbr.Result Then
            Return New ObjectResult(Of PromoOnly.TrackListingBase)(pbr)
        End If

        Dim item As PromoOnly.TrackListingBase = Nothing
        Try
            item = Await _PoolClient.GetTrackDetailsAsync(poolTrackId, ct)

            ' Only non-null details are cached; a null reply returns the not-found message and is
            ' not stored, so the next call asks the service again.
            If item IsNot Nothing Then
                ' Absolute expiry: the entry drops 20 minutes after it is stored, however often it
                ' is read.
                Dim policy As New CacheItemPolicy() With {.AbsoluteExpiration = DateTimeOffset.Now.AddMinutes(20)}
                _PoolMemoryCache.Set(cacheKey, item, policy)
            Else
                Return New ObjectResult(Of PromoOnly.TrackListingBase)(Nothing, My.Resources.MediaSourceResources.NoPromoOnlyTrackInfoFoundFailedText)
            End If

            Return New ObjectResult(Of PromoOnly.TrackListingBase)(item)
        Catch ex As OperationCanceledException
            Return New ObjectResult(Of PromoOnly.TrackListingBase)(Nothing, My.Resources.MediaSourceResources.PromoOnlyTrackInfoRequestCancelledFailedText)
        Catch ex As Exception
            ' The id is formatted into the error text, and the string ReportError returns becomes
            ' the result's message.
            Dim errMsg As String = ___BRDebug.ReportError(String.Format(My.Resources.MediaSourceResources.PromoOnlyTrackInfoRequestErrorText, poolTrackId.ToInvariantString), ex, True, False)
            Return New ObjectResult(Of PromoOnly.TrackListingBase)(Nothing, errMsg)
        End Try
    End Function

    Public Async Function RequestPoolLatestTracksByDatePagedAsync(startDate As Date?, page As Integer?, count As Integer?, ct As CancellationToken) As Task(Of ObjectResult(Of List(Of PromoOnly.TrackDay)))
        Dim pbr As BooleanResult = Await EnsurePoolClientAsync()
        If Not pbr.Result Then
            Return New ObjectResult(Of List(Of PromoOnly.TrackDay))(pbr)
        End If

        Try
            ' The nullable arguments pass through unchanged and the list is not cached, so each
            ' call reaches the service.
            Dim tr As List(Of PromoOnly.TrackDay) = Await _PoolClient.GetLatestTracksByDatePagedAsync(startDate, page, count, ct)
            Return New ObjectResult(Of List(Of PromoOnly.TrackDay))(tr)
        Catch ex As OperationCanceledException
            Return New ObjectResult(Of List(Of PromoOnly.TrackDay))(Nothing, My.Resources.MediaSourceResources.PromoOnlyTrackInfoRequestCancelledFailedText)
        Catch ex As Exception
            Dim errMsg As String = ___BRDebug.ReportError(My.Resources.MediaSourceResources.LatestTracksRequestFromPromoOnlyErrorText, ex, True, False)
            Return New ObjectResult(Of List(Of PromoOnly.TrackDay))(Nothing, errMsg)
        End Try
    End Function

    Public Async Function RequestPoolQuickSearchAsync(query As String, params As PoolSearchParams, ct As CancellationToken) As Task(Of ObjectResult(Of PromoOnly.QuickSearchResponse))
        Dim pbr As BooleanResult = Await EnsurePoolClientAsync()
        If Not pbr.Result Then
            Return New ObjectResult(Of PromoOnly.QuickSearchResponse)(pbr)
        End If

        Try
            ' No cache is used here, so each search reaches the service.
            Dim tr As PromoOnly.QuickSearchResponse = Await _PoolClient.QuickSearchAsync(query, ct)
            Return New ObjectResult(Of PromoOnly.QuickSearchResponse)(tr)
        Catch ex As OperationCanceledException
            Return New ObjectResult(Of PromoOnly.QuickSearchResponse)(Nothing, My.Resources.MediaSourceResources.RequestForPromoOnlyTrackSearchWasCancelledText)
        Catch ex As Exception
            Dim errMsg As String = ___BRDebug.ReportError("getting the search results from Promo Only", ex, True, False)
            Return New ObjectResult(Of PromoOnly.QuickSearchResponse)(Nothing, errMsg)
        End Try
    End Function

    Public Async Function GetPoolPreviewUrlAsync(titleId As Integer) As Task(Of StringResult)
        Dim pbr As BooleanResult = Await EnsurePoolClientAsync()
        If Not pbr.Result Then
            Return New StringResult(pbr)
        End If

        Try
            ' Synchronous and without a token; unlike the track-info id, titleId is not
            ' range-checked before this call.
            Dim tr As String = _PoolClient.GetTrackPreviewUrl(titleId)
            Return New StringResult(tr)
        Catch ex As OperationCanceledException
            Return New StringResult(CType(Nothing, String), My.Resources.MediaSourceResources.RequestForPromoOnlyTrackSearchWasCancelledText)
        Catch ex As Exception
            Dim errMsg As String = ___BRDebug.ReportError("getting the search results from Promo Only", ex, True, False)
            Return New StringResult(CType(Nothing, String), errMsg)
        End Try
    End Function

    ''' <summary>
    ''' The pool track's details become the import's forced values; those the service leaves empty
    ''' keep what the import has.
    ''' </summary>
    Private Shared Sub ApplyPoolInfoToImportSettings(settings As ImportFileSettings, track As PromoOnly.TrackListingBase)
        If Not String.IsNullOrWhiteSpace(track.Title) Then settings.ForceItemTitle = track.Title
        If Not String.IsNullOrWhiteSpace(track.Artist) Then settings.ForceFirstArtistName = track.Artist
        ' The ending is set from EndType but only when EndString is non-blank, so a track with
        ' blank EndString leaves the import's ending as it was.
        If Not String.IsNullOrWhiteSpace(track.EndString) Then settings.ForceEnding = track.EndType
    End Sub

End Class
