' Fills a SmartInfoItem with details fetched from online sources, as part of the SmartInfoEngine
' partial class. ReadInfoFromInternetAsync first checks the settings, then for songs with a
' positive media id starts parallel lookups for the Wikipedia page and Bluesky handle, for image,
' year and MusicBrainz id, and for Songfacts data, and waits for all of them. Only after that does
' it start the Wikipedia info read, raising an update notification when it finishes.
' ReadSongfactsInfoAsync moves the item's SongfactsInfoLevel through Loading to Results or
' NoResults around ReadSongfactsAsync. Shared metrics counters record each kind of data found
' missing.
Option Strict Off

Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Songfacts
Imports GaldeLio.MyriadMediaEngineCore6

Namespace SmartInfo
Partial Public Class SmartInfoEngine
    Implements INotifyPropertyChanged, IDisposable

#Region " Private Methods "

    Private Async Function ReadInfoFromInternetAsync(info As SmartInfoItem, params As ReadSmartInfoParams, ct As CancellationToken, silentMode As Boolean) As Threading.Tasks.Task(Of Boolean)
        ' Without settings or with downloading turned off, both info levels end as Disabled and
        ' the caller gets False; each level is written only when it differs from Disabled.
        If _Settings Is Nothing OrElse _DownloadItemInformation = False Then
            If info.SongfactsInfoLevel <> SmartInfoItem.InformationLevelEnum.Disabled Then
                info.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
            End If
            If info.WikipediaInfoLevel <> SmartInfoItem.InformationLevelEnum.Disabled Then
                info.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
            End If
            Return False
        End If

        ' Default parameters take the engine's SongfactsFactType and the item's currently selected
        ' artist index.
        If params Is Nothing Then
            params = New ReadSmartInfoParams With {
                .SongfactsType = SongfactsFactType,
                .ArtistIndex = info.SelectedArtistIndex
            }
        End If

        If ct.IsCancellationRequested Then Return False
        If info Is Nothing Then Return False

        Dim additionalInfoNeeded As Boolean = False
        With info
            ' Only songs with a MediaId above zero get the first phase of lookups.
            If .ItemType = MyriadItemTypes.Song And .MediaId > 0 Then
                additionalInfoNeeded = True

                Dim tasks As New List(Of Task)

                'Read Wikipedia Page...
                Dim readWikipediaPage As Boolean = String.IsNullOrWhiteSpace(.WikipediaPage)
                Dim readBlueskyAccount As Boolean = String.IsNullOrWhiteSpace(.BlueskyHandle)
                Dim readWikipediaPageTask As Task(Of Boolean) = Nothing
                If readWikipediaPage Or readBlueskyAccount Then
                    If readWikipediaPage Then SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "wikipediaPageNeeded")
                    If readBlueskyAccount Then SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "blueskyHandleNeeded")
                    ' A single thread-pool task keyed by MediaId covers both the missing Wikipedia
                    ' page and the missing Bluesky handle.
                    readWikipediaPageTask = Task.Run(Function() ReadWikipediaPageAsync(.MediaId))
                    tasks.Add(readWikipediaPageTask)
                End If

                'Get Image Task...
                Dim getImageTask As Task(Of Boolean) = Nothing
                ' Images are wanted only when AutoDownloadImages is on and the item has no image
                ' locations; a Year of 0 counts as unknown.
                Dim readImage As Boolean = _Settings.AutoDownloadImages And (.ImageLocations Is Nothing OrElse .ImageLocations.Count = 0)
                Dim readYear As Boolean = .Year = 0
                Dim readISRC As Boolean = String.IsNullOrWhiteSpace(.ISRC)
                Dim readMusicBrainzId As Boolean = String.IsNullOrWhiteSpace(.MusicBrainzId)
                ' GetItemImageAsync runs when any one of year, image or MusicBrainz id is missing.
                If readYear Or readImage Or readMusicBrainzId Then
                    If readImage Then SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "imagesNeeded")
                    If readYear Then SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "yearNeeded")
                    If readMusicBrainzId Then SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "musicBrainzIdNeeded")
                    getImageTask = Task.Run(Function() GetItemImageAsync(.MediaId))
                    tasks.Add(getImageTask)
                End If

                'Get Songfacts Info Level...
                Dim readSongfacts As Boolean = (.ItemTitle > "") AndAlso
                                               (.Artists IsNot Nothing AndAlso .Artists.Count > 0)
                Dim readSongfactsInfoTask As Task(Of Boolean) = Nothing
                If readSongfacts Then
                    additionalInfoNeeded = True
                    SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "readSongfactsInfoNeeded")
                    Dim useFactsType As Songfacts.FactsTypeEnum = SongfactsFactType
                    ' Here params is never Nothing, so the override hinges on SongfactsType; e.g.
                    ' Unassigned keeps the engine default and leaves SelectedArtistIndex
                    ' unchanged, while any higher value replaces both.
                    If params IsNot Nothing AndAlso params.SongfactsType > FactsTypeEnum.Unassigned Then
                        useFactsType = params.SongfactsType
                        info.SelectedArtistIndex = params.ArtistIndex
                    End If

                    ' Started directly rather than through Task.Run, so it runs on the caller's
                    ' context until its first await.
                    readSongfactsInfoTask = ReadSongfactsInfoAsync(info, useFactsType, False, ct, silentMode)
                    tasks.Add(readSongfactsInfoTask)
                Else
                    info.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
                End If

                ' All first-phase work completes before the Wikipedia step, so that step starts
                ' only after the page lookup has finished.
                If tasks.Count > 0 Then
                    Await Task.WhenAll(tasks)
                End If

            End If

            'Read Wikipedia Info Level...
            Dim readWikipedia As Boolean = (.ItemType = MyriadItemTypes.Song Or .WikipediaPage > "")
            Dim tasks2 As New List(Of Task)
            Dim readWikipediaInfoTask As Task(Of Boolean) = Nothing
            If readWikipedia Then
                additionalInfoNeeded = True

                SmartInfoEngine.SharedInstance.SharedMetrics.IncrementCounterValue("ReadInfoFromInternet", "readWikipediaPageNeeded")
                readWikipediaInfoTask = ReadWikipediaInfoAsync(info, ct, silentMode)
                tasks2.Add(readWikipediaInfoTask)
            Else
                info.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.None
            End If

            'Read Extended Info...
            Do Until tasks2.Count = 0 Or ct.IsCancellationRequested
                Try
                    Dim finishedTask As Task = Await Task.WhenAny(tasks2)

                    If ct.IsCancellationRequested Then Exit Do

                    If finishedTask.IsCompleted Then
                        tasks2.Remove(finishedTask)
                        TriggerSmartInfoUpdated()
                    End If
                Catch ex As Exception

                End Try

                ' Ends the loop once no unfinished task is left, even if one is still in the list.
                If tasks2.Where(Function(t) Not t.IsCompleted).Count = 0 Then Exit Do
            Loop
        End With

        ' True means the internet path ran, not that any data was found.
        Return True
    End Function

    Private Async Function ReadSongfactsInfoAsync(info As SmartInfoItem, factsType As Songfacts.FactsTypeEnum, forceDownload As Boolean, ct As CancellationToken, silentMode As Boolean) As Task(Of Boolean)
        ' A null item yields False without touching any level.
        If info Is Nothing Then Return False

        With info
            ' Title and at least one artist are required; otherwise the level falls through to
            ' NoResults.
            If .ItemTitle > "" AndAlso .Artists.Count > 0 Then
                .SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Loading
                Dim succeeded As Boolean = Await ReadSongfactsAsync(info, factsType, forceDownload, ct, silentMode)
                ' On cancellation the level stays at Loading and False is returned.
                If ct.IsCancellationRequested Then Return False

                If succeeded Then
                    .SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                    Return True
                End If
            End If

            ' Reached both when the preconditions fail and when ReadSongfactsAsync reports no
            ' success.
            .SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
        End With

        Return False
    End Function

#End Region

End Class
End Namespace
