' Fetches Songfacts artist or song facts and Wikipedia text for a SmartInfoItem and writes the
' results back onto that item. Songfacts JSON comes either from a one-day file cache under the
' Info folder or from a templated web API URL. It is parsed into fact lists on the item's
' ItemFacts, and freshly downloaded JSON is saved back to the cache. Each fact is HTML-decoded and
' then either reduced to plain text or colour-wrapped with its link attributes stripped, depending
' on ConvertToPlainText and RemoteEditServerMode. Both methods report progress through the item's
' InfoLevel properties, which let callers tell loading, results, no results and nothing to look up
' apart.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.mShared
Imports GaldeLio.MyriadDatabaseCore6.Songfacts
Imports GaldeLio.MyriadDatabaseCore6.Songfacts.Artists
Imports GaldeLio.MyriadDatabaseCore6.Songfacts.Songs
Imports GaldeLio.MyriadMediaEngineCore6
Imports HtmlAgilityPack
Imports Newtonsoft.Json

Namespace SmartInfo
    Partial Public Class SmartInfoEngine
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' Returns True when facts or a user-facing message were placed on the item, and False when
        ''' nothing could be shown, the call was cancelled or parsing failed.
        ''' </summary>
        Public Async Function ReadSongfactsAsync(info As SmartInfoItem, factType As FactsTypeEnum, forceDownload As Boolean, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)


            ' Without internet service settings, BroadcastDotRadio settings, an item or an artist
            ' name there is nothing to query, so the method returns before touching the item.
            If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then
                Return False
            End If
            If StationSettings?.BroadcastDotRadio Is Nothing Then
                Return False
            End If
            If info Is Nothing Then
                Return False
            End If
            Dim itm As SmartInfoItem = info
            If itm.SelectedArtistName = "" Then
                Return False
            End If


            Dim isArtists As Boolean = factType = FactsTypeEnum.Artistfacts
            Dim brapikey As String = StationInfo?.BRApiKey
            ' With no API key or Songfacts switched off, a single explanatory message becomes the
            ' only fact, and True is returned so the message is displayed instead of a no-results
            ' state.
            If String.IsNullOrWhiteSpace(brapikey) OrElse StationSettings.BroadcastDotRadio.IsSongFactsEnabled = False Then
                Dim fct As ItemFactsViewModel = If(itm.ItemFacts, New ItemFactsViewModel())
                Dim html As String = SmartInfoItem.WrapHtmlWithColors(My.Resources.DatabaseResources.SongfactsDisplayPoweredByGaldeLioPlatformSoYouWillNeedToEnterYourGaldeLioApiKeyText)
                If isArtists Then
                    fct.Artistfacts = New List(Of ItemFactViewModel) From {
                        New ItemFactViewModel With {
                                .FactHtml = html
                            }
                        }
                    ' Facts is the displayed list, filled from whichever typed list matches the
                    ' requested fact type.
                    fct.Facts = fct.Artistfacts.ToList
                Else
                    fct.Songfacts = New List(Of ItemFactViewModel) From {
                        New ItemFactViewModel With {
                                .FactHtml = html
                            }
                        }
                    fct.Facts = fct.Songfacts.ToList
                End If
                itm.ItemFacts = fct
                itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                Return True
            End If


            ' Artist facts are cached per artist and song facts per artist and title; for names
            ' that need no sanitising, artist "Queen" and song "Bohemian Rhapsody" give
            ' Info\Queen\Bohemian Rhapsody\Songfacts.json.
            Dim artistfolder As String = Path.Combine(_MyriadDatabaseFull.FileLocations.Info, SanitiseFilename(itm.SelectedArtistName, ""))
            If isArtists = False Then
                artistfolder = Path.Combine(artistfolder, SanitiseFilename(itm.ItemTitle, ""))
            End If
            Dim artistinfofilepath As String = Path.Combine(artistfolder, "Songfacts.json")
            Dim infoJson As String = Nothing
            If forceDownload = False Then
                Try
                    ' Cached JSON is used only when written within the last 24 hours; a missing
                    ' file reports a very old time and so is skipped, and any IO error just leads
                    ' to a download.
                    If Directory.GetLastWriteTimeUtc(artistinfofilepath) >= DateTime.UtcNow.AddDays(-1) Then infoJson = File.ReadAllText(artistinfofilepath)
                Catch ex As Exception

                End Try
            End If


            Dim downloaded As Boolean = False
            If String.IsNullOrWhiteSpace(infoJson) Then
                Dim url As String = If(isArtists, GetSongfactsApiLocationArtists, GetSongfactsApiLocationSongs())
                url = url.Replace("{brapikey}", brapikey)
                Dim itmtitle As String = itm.ItemTitle
                ' VB treats Nothing as "" here, so chevron text is removed only from a non-empty
                ' title.
                If itmtitle > "" Then
                    itmtitle = MediaEngineCoreMethods.RemoveTextInChevrons(itmtitle)
                End If
                ' Escaping keeps spaces and ampersands from breaking the query, e.g. "Simon &
                ' Garfunkel" becomes "Simon%20%26%20Garfunkel".
                url = url.Replace("{artistname}", Uri.EscapeDataString(itm.SelectedArtistName))
                url = url.Replace("{itemtitle}", Uri.EscapeDataString(itmtitle))
                Dim limitcount As Integer = 25
                url = url.Replace("{limitcount}", CStr(limitcount))
                If isDebug Then
                    ' Appended with "&", so the template is expected to already carry a query
                    ' string.
                    url &= $"&debug=1"
                End If
                infoJson = Await WebUtilitiesShared.GetURLContentsAsStringAsync(url, ct)
                downloaded = True
            End If


            ' Cancellation is checked only after the read or download; an empty response also ends
            ' here with False.
            If ct.IsCancellationRequested Or infoJson = "" Then Return False

            Try

                ' The existing view model is reused so the other fact type's list survives this
                ' call.
                Dim fct As ItemFactsViewModel = If(itm.ItemFacts, New ItemFactsViewModel())
                Dim factsFound As Boolean = False
                If isArtists Then

                    ' The list is replaced before parsing, so stale facts from an earlier call
                    ' never remain, even when this response holds none.
                    fct.Artistfacts = New List(Of ItemFactViewModel)
                    Dim artistSFInfo As ArtistfactsResult = JsonConvert.DeserializeObject(Of ArtistfactsResult)(infoJson)
                    ' Facts are accepted only when the list is present and the service flagged the
                    ' result as successful.
                    If artistSFInfo?.artistfacts?.facts IsNot Nothing AndAlso artistSFInfo.result = True Then
                        factsFound = True
                        ' In remote edit server mode the document is Nothing unless plain text is
                        ' wanted, so facts are then stored exactly as received; otherwise one
                        ' document is reused, LoadHtml replacing its content for each fact.
                        Dim doc As HtmlAgilityPack.HtmlDocument = If(Not SmartInfoEngines.RemoteEditServerMode Or ConvertToPlainText, New HtmlAgilityPack.HtmlDocument(), Nothing)
                        ' A count of zero gives the range 0 To -1, so no iterations run.
                        For i As Integer? = 0 To artistSFInfo?.artistfacts.facts.Count - 1
                            Try
                                Dim fact As String = artistSFInfo.artistfacts.facts(i.Value)
                                If doc IsNot Nothing Then
                                    fact = WebUtility.HtmlDecode(fact)
                                    ' The div gives each fact a single root, so InnerText and
                                    ' OuterHtml below cover the whole fact.
                                    fact = "<div>" & fact & "</div>"
                                    If ConvertToPlainText = False Then
                                        fact = SmartInfoItem.WrapHtmlWithColors(fact)
                                    End If
                                    Try
                                        ' If parsing throws, the fact keeps its decoded, wrapped
                                        ' HTML.
                                        doc.LoadHtml(fact)
                                        If ConvertToPlainText Then
                                            fact = doc.DocumentNode.InnerText
                                        ElseIf doc.DocumentNode.SelectNodes("//a[@href]") IsNot Nothing Then
                                            For Each node As HtmlNode In doc.DocumentNode.SelectNodes("//a[@href]")
                                                ' Removing every attribute from each linked anchor
                                                ' drops the href, leaving its text as non-clickable
                                                ' content.
                                                node.Attributes.RemoveAll()
                                            Next
                                            ' The fact is re-serialised only when anchors were
                                            ' found; otherwise the wrapped string stands
                                            ' unchanged.
                                            fact = doc.DocumentNode.OuterHtml
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                ' A failure on one fact skips only that fact; the rest of the list
                                ' is still built.
                                fct.Artistfacts.Add(New ItemFactViewModel With {
                                    .FactHtml = fact
                                })
                            Catch ex As Exception

                            End Try
                        Next
                        ' FactType here still holds its value from before this call, since it is
                        ' set to factType only near the end, so Facts is refreshed only when the
                        ' model was already showing artist facts.
                        If fct.FactType = FactsTypeEnum.Artistfacts Then fct.Facts = fct.Artistfacts?.ToList
                        itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results

                    Else
                        ' A service error message is shown as the single fact and True is returned
                        ' early, which also keeps the error response out of the cache.
                        If artistSFInfo?.error > "" Then
                            Dim html As String = SmartInfoItem.WrapHtmlWithColors(String.Format(My.Resources.DatabaseResources.SongfactsCouldNotBeRetrievedHtmlText, artistSFInfo.error))
                            If isArtists Then
                                fct.Artistfacts = New List(Of ItemFactViewModel) From {
                                    New ItemFactViewModel With {
                                        .FactHtml = html
                                    }
                                }
                                fct.Facts = fct.Artistfacts.ToList
                            Else
                                fct.Songfacts = New List(Of ItemFactViewModel) From {
                                    New ItemFactViewModel With {
                                        .FactHtml = html
                                    }
                                }
                                fct.Facts = fct.Songfacts.ToList
                            End If
                            itm.ItemFacts = fct
                            itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                            Return True
                        Else
                            ' No facts and no error mark NoResults, but the method still continues
                            ' to cache the response and then returns False.
                            itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
                        End If
                    End If

                    ' Only fresh downloads are written, so a cached file keeps its timestamp and
                    ' the one-day expiry counts from the original download.
                    If downloaded Then
                        Try
                            ' The JSON is written only when the directory exists or was created.
                            Dim done As Boolean = SharedMethods.CreateDirectory(artistfolder, True)
                            If done Then File.WriteAllText(artistinfofilepath, infoJson)
                        Catch ex As Exception
                            ___BRDebug.ReportError($"writing the downloaded ArtistInfo to local storage", ex, True, False)
                        End Try
                    End If

                Else

                    ' The song branch mirrors the artist branch, using the song result type and
                    ' the Songfacts lists.
                    fct.Songfacts = New List(Of ItemFactViewModel)
                    Dim songSFInfo As SongfactsResult = JsonConvert.DeserializeObject(Of SongfactsResult)(infoJson)
                    If songSFInfo?.Songfacts?.Facts IsNot Nothing AndAlso songSFInfo.Result = True Then
                        factsFound = True
                        Dim doc As HtmlAgilityPack.HtmlDocument = If(Not SmartInfoEngines.RemoteEditServerMode Or ConvertToPlainText, New HtmlAgilityPack.HtmlDocument(), Nothing)
                        For i As Integer? = 0 To songSFInfo?.Songfacts.Facts.Count - 1
                            Try
                                Dim fact As String = songSFInfo.Songfacts.Facts(i.Value)
                                If doc IsNot Nothing Then
                                    fact = WebUtility.HtmlDecode(fact)
                                    fact = "<div>" & fact & "</div>"
                                    If ConvertToPlainText = False Then
                                        fact = SmartInfoItem.WrapHtmlWithColors(fact)
                                    End If
                                    Try
                                        doc.LoadHtml(fact)
                                        If ConvertToPlainText Then
                                            fact = doc.DocumentNode.InnerText
                                        ElseIf doc.DocumentNode.SelectNodes("//a[@href]") IsNot Nothing Then
                                            For Each node As HtmlNode In doc.DocumentNode.SelectNodes("//a[@href]")
                                                node.Attributes.RemoveAll()
                                            Next
                                            fact = doc.DocumentNode.OuterHtml
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                fct.Songfacts.Add(New ItemFactViewModel With {
                                    .FactHtml = fact
                                })
                            Catch ex As Exception

                            End Try
                        Next
                        ' As with artist facts, Facts follows the new list only if the model was
                        ' already set to song facts.
                        If fct.FactType = FactsTypeEnum.Songfacts Then fct.Facts = fct.Songfacts?.ToList
                        itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                    Else
                        If songSFInfo?.Error > "" Then
                            Dim html As String = SmartInfoItem.WrapHtmlWithColors(String.Format(My.Resources.DatabaseResources.SongfactsCouldNotBeRetrievedHtmlText, songSFInfo.Error))
                            If isArtists Then
                                fct.Artistfacts = New List(Of ItemFactViewModel) From {
                                    New ItemFactViewModel With {
                                        .FactHtml = html
                                    }
                                }
                                fct.Facts = fct.Artistfacts.ToList
                            Else
                                fct.Songfacts = New List(Of ItemFactViewModel) From {
                                    New ItemFactViewModel With {
                                        .FactHtml = html
                                    }
                                }
                                fct.Facts = fct.Songfacts.ToList
                            End If
                            itm.ItemFacts = fct
                            itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                            Return True
                        Else
                            itm.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
                        End If
                    End If

                    If downloaded Then
                        Try
                            Dim done As Boolean = SharedMethods.CreateDirectory(artistfolder, True)
                            If done Then File.WriteAllText(artistinfofilepath, infoJson)
                        Catch ex As Exception
                            ___BRDebug.ReportError($"writing the downloaded ArtistInfo to local storage", ex, True, False)
                        End Try

                    End If


                End If

                ' The type and artist index are stamped after parsing, recording which artist and
                ' type the stored facts belong to.
                fct.FactType = factType
                fct.ArtistIndex = itm.SelectedArtistIndex
                itm.ItemFacts = fct

                ' True whenever a successful fact list was returned, even if every individual fact
                ' was skipped.
                Return factsFound


            Catch ex As Exception
                ' Malformed JSON or any other failure returns False; depending on where it failed,
                ' the level property may keep its earlier value.
                Return False
            End Try


        End Function


        ''' <summary>
        ''' Returns True when either the intro or the full page text was read, and always leaves
        ''' WikipediaInfoLevel at Results, NoResults or None.
        ''' </summary>
        Private Async Function ReadWikipediaInfoAsync(info As SmartInfoItem, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)

            If info Is Nothing Then
                Return False
            End If
            Dim itm As SmartInfoItem = info
            ' Both texts are cleared and Loading is set first, so text from a previous item is
            ' never shown while the new read runs.
            itm.WikipediaIntroHtml = ""
            itm.WikipediaFullHtml = ""
            itm.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Loading

            If itm.WikipediaPage > "" Then
                ' Both reads are started before awaiting, so the intro and full page are fetched
                ' concurrently against the same item.
                Dim introTask As Task(Of Boolean) = ReadWikipediaPageAsync(info, False, ct)
                Dim fullTask As Task(Of Boolean) = ReadWikipediaPageAsync(info, True, ct)
                Await Task.WhenAll(introTask, fullTask)
                ' Either read succeeding counts as a result.
                If introTask.Result Or fullTask.Result Then
                    itm.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                    Return True
                End If
            End If

            ' A known artist with no page content is reported as NoResults; without an artist the
            ' level is None, meaning there was nothing to look up.
            If itm.SelectedArtistName > "" Then
                itm.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
                Return False
            End If
            itm.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.None
            Return False

        End Function


    End Class
End Namespace
