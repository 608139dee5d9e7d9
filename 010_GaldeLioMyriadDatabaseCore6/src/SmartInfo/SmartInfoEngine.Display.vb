' Showing a media item's SmartInfo: the item is read from the database, kept in the shared memory
' cache under its media id, and then completed from the internet (images, year, ISRC, MusicBrainz
' id, encyclopedia page and Bluesky handle, Songfacts). Also the station's live read scripts.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports System.Threading
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

Namespace SmartInfo

    Partial Public Class SmartInfoEngine

        Private Shared ReadOnly SmartInfoCacheDuration As TimeSpan = TimeSpan.FromMinutes(30)

        ''' <summary>
        ''' The media item information that a SmartInfo display needs.
        ''' </summary>
        Private Const DisplayInfoLevel As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.FullNotes Or MediaItemAdditionalInfoEnum.AllImages Or
            MediaItemAdditionalInfoEnum.Copyright Or MediaItemAdditionalInfoEnum.FirstReleaseYear

#Region "Display"

        ''' <summary>
        ''' Shows the item's SmartInfo and returns it; Nothing when the display is pinned, there is no
        ''' item or settings, or the display was replaced by a later one. With displayImmediately
        ''' False the lookups start after a short pause, so fast browsing does not read every item.
        ''' params chooses the facts read; Nothing reads the engine's default facts type.
        ''' </summary>
        Public Async Function DisplayMediaItemAsync(item As MediaItem, params As ReadSmartInfoParams, displayImmediately As Boolean, silentMode As Boolean) As Task(Of SmartInfoItem)
            If _CurrentItemIsPinned OrElse item Is Nothing OrElse _Settings Is Nothing Then Return Nothing

            ' The same title and artists keep the info already shown.
            If _SmartInfo IsNot Nothing AndAlso _SmartInfo.MediaId = item.MediaId AndAlso _SmartInfo.IsSame(item.ItemTitle, item.Artists?.ToList) Then Return _SmartInfo

            _DisplayCancellationSource?.Cancel()
            Dim previousTask As Task(Of SmartInfoItem) = _UpdateDisplayTask
            If previousTask IsNot Nothing Then
                Try
                    Await previousTask
                Catch ex As Exception
                End Try
            End If

            Dim tokenSource As New CancellationTokenSource
            _DisplayCancellationSource = tokenSource

            Dim reference As String = GetMediaItemInfoReference(item)
            Dim info As SmartInfoItem = GetSmartInfoItemFromMemoryCache(reference)
            ' An item still loading or cancelled in the cache is read again.
            If info Is Nothing OrElse info.InfoStatus <> SmartInfoItem.InfoStatusEnum.Finished Then
                info = New SmartInfoItem(item, _DownloadItemInformation)
                AddSmartInfoItemToMemoryCache(reference, info)
            End If
            SmartInfo = info

            If info.InfoStatus = SmartInfoItem.InfoStatusEnum.Finished Then Return info

            Dim updateTask As Task(Of SmartInfoItem) = DisplayMediaItemInternalAsync(info, item, params, displayImmediately, tokenSource.Token, silentMode)
            _UpdateDisplayTask = updateTask
            Try
                Return Await updateTask
            Catch ex As OperationCanceledException
                info.InfoStatus = SmartInfoItem.InfoStatusEnum.Cancelled
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Async Function DisplayMediaItemInternalAsync(info As SmartInfoItem, item As MediaItem, params As ReadSmartInfoParams, displayImmediately As Boolean, ct As CancellationToken, silentMode As Boolean) As Task(Of SmartInfoItem)
            info.InfoStatus = SmartInfoItem.InfoStatusEnum.Loading
            If Not displayImmediately Then Await Task.Delay(750, ct)

            If _MyriadDatabaseBasic?.MediaBasic Is Nothing Then Return Nothing
            ct.ThrowIfCancellationRequested()

            ' Only what the item has not read yet is read from the database.
            If (item.InformationLevel And DisplayInfoLevel) <> DisplayInfoLevel AndAlso item.MediaId > 0 Then
                Dim dbItem As MediaItem = (Await _MyriadDatabaseBasic.MediaBasic.ReadItemAsync(item.MediaId, _StationId, _AttributesStationId, DisplayInfoLevel, MediaItemExtraInfoEnum.None, True))?.Result
                If dbItem IsNot Nothing Then item = dbItem
            End If
            info.FillFromMediaItem(item, True, _DownloadItemInformation)
            info.ResolveNoteReferences(_MyriadDatabaseBasic)
            ct.ThrowIfCancellationRequested()

            Try
                Await FillBasicDatabaseInfoAsync(info, ct)
                info.ItemNotesInfoLevel = If(info.HasItemNotes, SmartInfoItem.InformationLevelEnum.Results, SmartInfoItem.InformationLevelEnum.NoResults)
            Catch ex As OperationCanceledException
                Throw
            Catch ex As Exception
            End Try
            TriggerSmartInfoUpdated()

            Try
                Await ReadInfoFromInternetAsync(info, params, ct, silentMode)
            Catch ex As OperationCanceledException
                Throw
            Catch ex As Exception
            End Try
            ct.ThrowIfCancellationRequested()

            info.InfoStatus = SmartInfoItem.InfoStatusEnum.Finished
            TriggerSmartInfoUpdated()
            Return info
        End Function

#End Region

#Region "Memory cache"

        ''' <summary>
        ''' The cache key of a media item's SmartInfo.
        ''' </summary>
        Friend Shared Function GetMediaItemInfoReference(mediaId As Integer) As String
            Return $"SmartInfoItem.MediaId.{mediaId}"
        End Function

        Friend Shared Function GetMediaItemInfoReference(item As MediaItem) As String
            If item Is Nothing Then Return Nothing
            Return GetMediaItemInfoReference(item.MediaId)
        End Function

        Private Shared Sub AddSmartInfoItemToMemoryCache(reference As String, info As SmartInfoItem)
            If String.IsNullOrEmpty(reference) OrElse info Is Nothing Then Return
            _SharedMemoryCache.Set(reference, info, New CacheItemPolicy With {.SlidingExpiration = SmartInfoCacheDuration})
        End Sub

        Private Shared Function GetSmartInfoItemFromMemoryCache(reference As String) As SmartInfoItem
            If String.IsNullOrEmpty(reference) Then Return Nothing
            Return TryCast(_SharedMemoryCache.Get(reference), SmartInfoItem)
        End Function

        ''' <summary>
        ''' Forgets the cached info, so the item is read again the next time it is shown.
        ''' </summary>
        Friend Shared Sub RemoveSmartInfoItemFromMemoryCache(reference As String)
            If String.IsNullOrEmpty(reference) Then Return
            _SharedMemoryCache.Remove(reference)
        End Sub

#End Region

#Region "Lookups of a cached item"

        ''' <summary>
        ''' Fills the cached item's missing image, year, ISRC and MusicBrainz id from the music
        ''' database service. False when the item is no longer cached or nothing was found.
        ''' </summary>
        Private Async Function GetItemImageAsync(mediaId As Integer) As Task(Of Boolean)
            Dim info As SmartInfoItem = GetSmartInfoItemFromMemoryCache(GetMediaItemInfoReference(mediaId))
            If info Is Nothing OrElse _Settings Is Nothing Then Return False
            If info.ImageLocations Is Nothing Then info.ImageLocations = New ObservableCollection(Of MediaImage)

            Dim search As New SingleItemSearch(Me, info, If(_DisplayCancellationSource?.Token, CancellationToken.None)) With {
                .GetImages = _Settings.AutoDownloadImages AndAlso info.ImageLocations.Count = 0,
                .GetDetails = info.Year = 0,
                .GetCopyrights = String.IsNullOrWhiteSpace(info.ISRC),
                .GetMusicBrainzId = String.IsNullOrWhiteSpace(info.MusicBrainzId)
            }
            Return Await search.SearchForSingleAsync()
        End Function

        ''' <summary>
        ''' Finds the encyclopedia page and Bluesky handle of the cached item's selected artist that
        ''' it lacks, and saves them to the artist when the settings allow. False when the item is no
        ''' longer cached, the lookup was cancelled or no artist was found.
        ''' </summary>
        Private Async Function ReadWikipediaPageAsync(mediaId As Integer) As Task(Of Boolean)
            Dim info As SmartInfoItem = GetSmartInfoItemFromMemoryCache(GetMediaItemInfoReference(mediaId))
            If info Is Nothing OrElse _Settings Is Nothing OrElse info.SelectedArtistName = "" Then Return False
            Dim ct As CancellationToken = If(_DisplayCancellationSource?.Token, CancellationToken.None)

            Dim artists As List(Of OneMusicApi.Artist) = Await OneMusicApi.Api.GetArtistsAsync(info.SelectedArtistName, False, _Settings.SearchMinimumCertainty, ct, True)
            If ct.IsCancellationRequested OrElse artists Is Nothing OrElse artists.Count = 0 Then Return False

            If String.IsNullOrWhiteSpace(info.WikipediaPage) Then
                info.WikipediaPage = artists.Select(Function(a) a.GetWikipediaPage).FirstOrDefault(Function(p) p > "")
                If Await SaveArtistExternalInfoAsync(info, ArtistExternalInfo.ExternalInfoTypesEnum.Wikipedia, info.WikipediaPage) Then info.WikipediaPageSavedInDatabase = True
            End If
            If String.IsNullOrWhiteSpace(info.BlueskyHandle) Then
                info.BlueskyHandle = artists.Select(Function(a) a.GetBlueskyHandle).FirstOrDefault(Function(h) h > "")
                If Await SaveArtistExternalInfoAsync(info, ArtistExternalInfo.ExternalInfoTypesEnum.Bluesky, info.BlueskyHandle) Then info.BlueskyHandleSavedInDatabase = True
            End If
            Return True
        End Function

        Private Async Function SaveArtistExternalInfoAsync(info As SmartInfoItem, infoType As ArtistExternalInfo.ExternalInfoTypesEnum, value As String) As Task(Of Boolean)
            If _MyriadDatabaseFull Is Nothing OrElse Not _Settings.AutoUpdateDatabase OrElse info.SelectedArtistId <= 0 OrElse String.IsNullOrWhiteSpace(value) Then Return False
            Dim saved As BooleanResult = Await _MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(info.SelectedArtistId, infoType, value)
            Return saved IsNot Nothing AndAlso saved.IsSuccess
        End Function

        ''' <summary>
        ''' The item searched for by a SingleItemSearch, and the work it belongs to.
        ''' </summary>
        Partial Friend NotInheritable Class SingleItemSearch
            Friend GetImages As Boolean
            Friend GetDetails As Boolean
            Friend GetCopyrights As Boolean
            Friend GetMusicBrainzId As Boolean
            Friend ReadOnly Parent As SearchItem

            Friend Sub New(engine As SmartInfoEngine, item As SmartInfoItem, ct As CancellationToken)
                Parent = New SearchItem With {.Item = item, .Worker = New SearchWorker With {.Engine = engine, .CurrentItem = item, .CancelToken = ct}}
            End Sub

            Friend NotInheritable Class SearchItem
                Friend Item As SmartInfoItem
                Friend Worker As SearchWorker
            End Class

            Friend NotInheritable Class SearchWorker
                Friend Engine As SmartInfoEngine
                Friend CurrentItem As SmartInfoItem
                Friend CancelToken As CancellationToken
            End Class
        End Class

#End Region

#Region "Live read scripts"

        Private _RefreshLiveReadScriptsCommand As DelegateCommand

        ''' <summary>
        ''' Reads the list of live read scripts again; available while there is a database.
        ''' </summary>
        Public ReadOnly Property RefreshLiveReadScriptsCommand As DelegateCommand
            Get
                If _RefreshLiveReadScriptsCommand Is Nothing Then _RefreshLiveReadScriptsCommand = New DelegateCommand(AddressOf RefreshLiveReadScripts, Function() _MyriadDatabaseBasic IsNot Nothing)
                Return _RefreshLiveReadScriptsCommand
            End Get
        End Property

        ''' <summary>
        ''' The live read scripts of the database; empty without one.
        ''' </summary>
        Public ReadOnly Property LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
            Get
                Return _LiveReadScripts
            End Get
        End Property

        ''' <summary>
        ''' Reads the database's live read scripts. A selected script that is no longer listed is
        ''' deselected and its text cleared.
        ''' </summary>
        Public Sub RefreshLiveReadScripts()
            Dim scripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo) = Nothing
            Try
                scripts = _MyriadDatabaseBasic?.ReadLiveReadScripts()
            Catch ex As Exception
            End Try
            _LiveReadScripts = If(scripts, New List(Of MyriadDatabaseBase.LiveReadScriptInfo))
            If _SelectedLiveReadScript IsNot Nothing AndAlso Not _LiveReadScripts.Any(Function(s) s.Reference = _SelectedLiveReadScript.Reference) Then
                _SelectedLiveReadScript = Nothing
                _SelectedLiveReadScriptText = Nothing
            End If
            NotifyPropertyChanged(NameOf(LiveReadScripts))
        End Sub

#End Region

    End Class

End Namespace
