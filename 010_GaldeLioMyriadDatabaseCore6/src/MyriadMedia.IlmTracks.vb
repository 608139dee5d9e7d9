' Handles requests to the ILikeMusic service and sets up the PromoOnly client for this media
' class. Both ILM requests first call EnsureIlmClientAsync and hand back its failure. Otherwise
' they call _IlmClient and wrap the outcome in an ObjectResult holding either a value or a
' message. Cancellation and other exceptions become message results instead of being thrown.
' Single-track lookups are cached in _IlmMemoryCache for twenty minutes.
' ApplyIlmInfoToImportSettings copies fetched track details onto an import's forced values.
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadDatabaseCore6.Credentials
Imports GaldeLio.MyriadDatabaseCore6.PromoOnly

Partial Public Class MyriadMedia
    Implements Media.IMedia, INotifyPropertyChanged

    ''' <summary>
    ''' Requests ILikeMusic song information as specified by the provided song ID.
    ''' </summary>
    ''' <param name="ilmId">The ILike Music song ID to get information for.</param>
    Public Async Function RequestIlmTrackInfoAsync(ilmId As IlmTrackIdentifier, Optional ct As CancellationToken = Nothing) As Task(Of ObjectResult(Of AssetsResultDto))
        ' A null identifier skips both cache and client and returns the "no details" message from
        ' the Else branch.
        If ilmId IsNot Nothing Then
            ' The cache key joins album and track, so album 1234 with track 5 gives "1234-5". The
            ' Set below uses the same key, so stores and hits match.
            Dim ilmIdString = $"{ilmId.AlbumId}-{ilmId.TrackNo}"
            Dim ilmResult = TryCast(_IlmMemoryCache.Get(ilmIdString), AssetsResultDto)
            ' A cache hit returns before the client is ensured, so cached tracks are still served
            ' when client setup would fail.
            If ilmResult IsNot Nothing Then Return New ObjectResult(Of AssetsResultDto)(ilmResult)

            Dim ensureIlmResult = Await EnsureIlmClientAsync()
            If Not ensureIlmResult.Result Then Return New ObjectResult(Of AssetsResultDto)(ensureIlmResult)

            Try
                Dim ilmAssetResult As AssetsResultDto = Nothing
                ' The service call takes the track number first and the album ID second, the
                ' reverse of the cache key order.
                ilmAssetResult = Await _IlmClient.TrackIdAsync(ilmId.TrackNo, ilmId.AlbumId, ct)

                If ilmAssetResult IsNot Nothing Then
                    ' Absolute expiry ignores reads: an entry stored at 10:00 is dropped after
                    ' 10:20 and fetched again.
                    Dim cachePolicy = New CacheItemPolicy() With {
                        .AbsoluteExpiration = DateTimeOffset.Now.AddMinutes(20)
                    }

                    _IlmMemoryCache.Set(ilmIdString, ilmAssetResult, cachePolicy)
                Else
                    ' An empty response is not cached, so the next request for this key asks the
                    ' service again.
                    Return New ObjectResult(Of AssetsResultDto)(Nothing, My.Resources.DatabaseResources.NoIlmTrackInformationFoundText)
                End If

                Return New ObjectResult(Of AssetsResultDto)(ilmAssetResult)
            Catch cancelEx As OperationCanceledException
                Return New ObjectResult(Of AssetsResultDto)(Nothing, My.Resources.DatabaseResources.RequestForIlmTrackInformationWasCancelledText)
            Catch ex As Exception
                ' ReportError returns the text that goes back to the caller as the failure
                ' message.
                Dim message = BRDebug.ReportError(String.Format(My.Resources.MediaSourceResources.GettingILikeMusicTrackInfoErrorText, ModGeneral.ToInvariantString(ilmId.TrackNo), ModGeneral.ToInvariantString(ilmId.AlbumId)), ex, True, False)
                Return New ObjectResult(Of AssetsResultDto)(Nothing, message)
            End Try
        Else
            Return New ObjectResult(Of AssetsResultDto)(Nothing, My.Resources.DatabaseResources.NoIlmDetailsProvidedText)
        End If
    End Function

    ''' <summary>
    ''' Requests ILikeMusic song track info using the provided search parameters.
    ''' </summary>
    ''' <param name="query">The search query.</param>
    ''' <param name="params">The search parameters.</param>
    Public Async Function RequestIlmTrackSearchAsync(query As String, params As SearchCommercialParameters, Optional ct As CancellationToken = Nothing) As Task(Of ObjectResult(Of List(Of AssetsResultDto)))
        ' A blank or whitespace-only query fails at once, without creating the client.
        If Not String.IsNullOrWhiteSpace(query) Then
            Dim ensureIlmResult = Await EnsureIlmClientAsync()
            If Not ensureIlmResult.Result Then Return New ObjectResult(Of List(Of AssetsResultDto))(ensureIlmResult)

            Try
                Dim ilmData = Await _IlmClient.SearchPOSTAsync(query, params, ct)

                ' A null ilmData would throw on ToList, and the general handler below would turn
                ' that into the search error message.
                Return New ObjectResult(Of List(Of AssetsResultDto))(ilmData.ToList)
            Catch canclEx As OperationCanceledException
                Return New ObjectResult(Of List(Of AssetsResultDto))(Nothing, My.Resources.MediaSourceResources.ILikeMusicSearchCancelledFailedText)
            Catch ex As Exception
                Dim message = BRDebug.ReportError(String.Format(My.Resources.MediaSourceResources.SearchingILikeMusicErrorText, query), ex, True, False)
                Return New ObjectResult(Of List(Of AssetsResultDto))(Nothing, message)
            End Try
        Else
            Return New ObjectResult(Of List(Of AssetsResultDto))(Nothing, My.Resources.MediaSourceResources.NoSearchTextFailedText)
        End If
    End Function

    ''' <summary>
    ''' Ensures that the PromoOnly client has been created.
    ''' </summary>
    Private Async Function EnsurePoolClientAsync() As Task(Of BooleanResult)
        ' The client is built once and kept in _PoolClient. Later calls return true straight away.
        If _PoolClient Is Nothing Then
            Dim credentialsResult = Await _MyriadDatabase.CredentialsStorage.ReadDatabaseCredentialsAsync(CredentialTypeEnum.PromoOnly, True)

            ' The comparison holds for any non-empty message. A Nothing message compares as empty
            ' in Visual Basic.
            If credentialsResult.FailOrExceptionMessage > "" Then
                Return New BooleanResult(False, credentialsResult.FailOrExceptionMessage)
            Else
                ' An empty credential list counts as missing PromoOnly credentials.
                If Not credentialsResult.Result.HasItems Then Return New BooleanResult(False, My.Resources.MediaSourceResources.NoPromoOnlyCredentialsFailedText)
            End If

            Try
                Dim promoOnlyClient = New PromoOnlyClient(WebUtilitiesShared.SharedHttpClient)

                ' Only the first credential is used. If it is not a UsernamePasswordCredential,
                ' the cast throws and the handler below reports it.
                Dim poCreds = CType(CType(credentialsResult, ObjectResult(Of List(Of CredentialInfo))).Result(0), UsernamePasswordCredential)

                Await promoOnlyClient.SignInAsync(poCreds.Username, poCreds.Password, Nothing)

                ' The field is set before the genre test because that test runs through
                ' _PoolClient.
                _PoolClient = promoOnlyClient

                ' Fetching genres acts as a connection check: a null answer means the sign-in
                ' cannot be used.
                Dim testGenreResult = Await _PoolClient.GetGenresAsync(Nothing)

                If testGenreResult Is Nothing Then
                    _PoolClient = Nothing
                    Return New BooleanResult(False, My.Resources.MediaSourceResources.CouldNotConnectToPromoOnlyWithCurrentCredentialsFailedText)
                End If
            Catch ex As Exception
                ' Clearing the field means the next call retries from the start instead of keeping
                ' a client that failed setup.
                _PoolClient = Nothing
                Dim message = BRDebug.ReportError("creating the Promo Only download client", ex, True, False)
                Return New BooleanResult(False, message)
            End Try
        End If

        Return BooleanResult.TrueResult
    End Function

    ''' <summary>
    ''' The ILM track's details become the import's forced values; those the service leaves empty
    ''' keep what the import has.
    ''' </summary>
    Private Shared Sub ApplyIlmInfoToImportSettings(settings As ImportFileSettings, info As AssetsResultDto)
        ' Only non-blank service values overwrite a setting, so blank fields keep the import's own
        ' values.
        If Not String.IsNullOrWhiteSpace(info.SongTitle) Then settings.ForceItemTitle = info.SongTitle
        If Not String.IsNullOrWhiteSpace(info.ArtistName) Then settings.ForceFirstArtistName = info.ArtistName
        If Not String.IsNullOrWhiteSpace(info.AlbumTitle) Then settings.ForceAlbumTitle = info.AlbumTitle
        If info.ReleaseYear.HasValue Then settings.ForceFirstReleaseYear = info.ReleaseYear.Value
        If Not String.IsNullOrWhiteSpace(info.TrackISRC) Then settings.ForceISRC = info.TrackISRC
    End Sub

End Class
