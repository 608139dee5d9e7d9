' Finds groups of media items that share a chosen key (title, title plus artists, description or
' external reference) and reports them as a two-level tree. FindDuplicatesAsync first validates
' the optional media-id range and searches the media with artist names. It then buckets each item
' by its key in media-id order. Finally it builds one parent result per bucket with more than one
' item, holding a child per item with its category. Captions and percentages go to the Progress
' object while items are bucketed.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports SearchMediaResults = GaldeLio.MyriadDatabaseCore6.Media.IMedia.SearchMediaResults
Imports GaldeLio.MyriadMediaEngineCore6

Public Class DuplicateMediaReport
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' FindDuplicatesAsync checks this for Nothing before each use, so setting it to Nothing runs
    ''' the search without progress reporting.
    ''' </summary>
    Public Property Progress As New ProgressClass

    Private _database As MyriadDatabase
    Private _params As DuplicateMediaReportParams

    Public Sub New(database As MyriadDatabase, params As DuplicateMediaReportParams)
        _database = database
        _params = params
    End Sub

    Private _matchTypeDesc As String

    Public Async Function FindDuplicatesAsync() As Task(Of List(Of DuplicateMediaResult))
        ' Each bound is checked only when its Use flag is set, and the order check below runs only
        ' when both flags are set.
        If _params.UseStartMediaId AndAlso Not _database.IsMediaIdValid(_params.StartMediaId) Then
            Throw New Exception(String.Format(My.Resources.DatabaseResources.StartMediaIdMustBeBetween1AndValueText, _database.MaxMediaId))
        End If

        If _params.UseEndMediaId AndAlso Not _database.IsMediaIdValid(_params.EndMediaId) Then
            Throw New Exception(String.Format(My.Resources.DatabaseResources.EndMediaIdMustBeBetween1AndValueText, _database.MaxMediaId))
        End If

        If _params.UseStartMediaId AndAlso _params.UseEndMediaId AndAlso _params.StartMediaId > _params.EndMediaId Then
            Throw New Exception(My.Resources.DatabaseResources.EndMediaIdMustBeHigherThanStartMediaIdText)
        End If

        ' The match type's description prefixes every parent title and appears in the progress
        ' captions.
        Dim matchTypeDesc As String = EnumDescription(_params.MatchType)

        If Progress IsNot Nothing Then
            Progress.CurrentActionProgress = 0
            Progress.CurrentActionCaption = My.Resources.DatabaseResources.ReadingMediaItemsEllipsisText
        End If

        ' Maps each built key to the items that produced it; when blanks are included, all blank
        ' keys share one "<blank>" entry.
        Dim dictionary As New ConcurrentDictionary(Of String, List(Of MediaItem))

        Dim searchParams As New SearchMediaParams
        ' Either bound sets AdvancedMode along with its override id; with neither, the search runs
        ' with default settings.
        If _params.UseStartMediaId Then
            searchParams.OverrideFirstMediaId = _params.StartMediaId
            searchParams.AdvancedMode = True
        End If
        If _params.UseEndMediaId Then
            searchParams.OverrideLastMediaId = _params.EndMediaId
            searchParams.AdvancedMode = True
        End If

        ' Artist names are requested because TitleArtists keys and the child rows' ArtistNames
        ' rely on them.
        searchParams.AdditionalInfo = MediaItemAdditionalInfoEnum.ArtistNames
        searchParams.StationId = _params.AttributesStationId
        searchParams.AttributesStationId = _params.AttributesStationId

        Dim res As SearchMediaResults = Await _database.Media.SearchMediaAsync(searchParams)
        ' A null result or missing item list yields an empty report rather than an exception.
        If res?.Items Is Nothing Then Return New List(Of DuplicateMediaResult)

        Dim total As Integer = res.Items.Count
        Dim itms = res.Items.ToList
        ' Sorting by MediaId means the lowest-id item of a title and artist group defines the key
        ' that later matching items join.
        itms.Sort(Function(a, b) a.MediaId.CompareTo(b.MediaId))
        Dim search As New Text.StringBuilder
        For index As Integer = 0 To total - 1
            search.Clear()
            Dim itm = itms(index)
            Dim titlesMatch As Boolean = False

            Select Case _params.MatchType
                Case DuplicateMediaReportParams.MatchEnum.Title
                    search.Append(If(itm.ItemTitle, ""))
                Case DuplicateMediaReportParams.MatchEnum.TitleArtists
                    ' Scans every bucket built so far for an item with the same title that shares
                    ' at least one artist name, and on the first hit reuses that bucket's key. For
                    ' example, A (title X, artists P, Q) creates "X - P, Q"; B (title X, artist Q)
                    ' shares Q, so it joins "X - P, Q" instead of forming "X - Q". The cost grows
                    ' with the square of the item count.
                    For Each pair In dictionary
                        For Each i In pair.Value
                            If i.ItemTitle = If(itm.ItemTitle, "") Then
                                For Each artist1 In i.Artists
                                    For Each artist2 In itm.Artists
                                        If artist1.ArtistName = artist2.ArtistName Then
                                            titlesMatch = True
                                            search.Append(pair.Key)
                                            ' The GoTo leaves all four nested loops at once after
                                            ' the first match.
                                            GoTo MatchFound
                                        End If
                                    Next
                                Next
                            End If
                        Next
                    Next
MatchFound:

                    ' With no match, the key is the title plus " - " and the comma-joined artist
                    ' names, or the title alone when the item has no artists.
                    If Not titlesMatch Then
                        search.Append(itm.ItemTitle)
                        Dim artists = itm.Artists.Select(Function(a) a.ArtistName)
                        If artists.Any Then
                            search.Append($" - {Join(artists.ToArray, ", ")}")
                        End If
                    End If
                Case DuplicateMediaReportParams.MatchEnum.Description
                    search.Append(If(itm.ItemDescription, ""))
                Case DuplicateMediaReportParams.MatchEnum.ExternalReference
                    search.Append(If(itm.ExternalReference, ""))
            End Select


            ' Blank keys are dropped unless IncludeBlanks is set.
            Dim blank As Boolean = String.IsNullOrWhiteSpace(search.ToString)
            If Not blank OrElse _params.IncludeBlanks Then
                If blank Then search.Append("<blank>")
                dictionary.GetOrAdd(search.ToString, New List(Of MediaItem)).Add(itm)
            End If

            ' Progress updates every 100 items using a 1-based count. With 250 items, updates
            ' happen at 100 (40%) and 200 (80%), and 80% is the last value shown.
            Dim index2 = index + 1
            If index2 Mod 100 = 0 AndAlso Progress IsNot Nothing Then
                Progress.CurrentActionProgress = index2 / total * 100
                Progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.FindingDuplicateValueEllipsisText, matchTypeDesc, index2, total)
            End If
        Next

        ' Only keys held by more than one item count as duplicates.
        Dim dict2 = dictionary.Where(Function(kvp) kvp.Value.Count > 1).ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value)
        Dim result As New ConcurrentBag(Of DuplicateMediaResult)
        ' Buckets are converted in parallel into a ConcurrentBag, so completion order is arbitrary
        ' until the final sort.
        Parallel.ForEach(dict2, Sub(kvp)
                                    Dim parentResult As New DuplicateMediaResult
                                    parentResult.Title = $"{matchTypeDesc}: {kvp.Key}"

                                    Dim duplicates As New List(Of DuplicateMediaResult)

                                    For Each itm As MediaItem In kvp.Value
                                        ' The "none" placeholder stays when the item has no
                                        ' category attribute or the station attribute lookup
                                        ' returns Nothing.
                                        Dim category As String = "<" & My.Resources.DatabaseResources.NoneHeldText & ">"

                                        Dim duplicateResult As New DuplicateMediaResult With {.Parent = parentResult, .Level = 1, .ArtistNames = itm.ArtistNames, .Duration = RoundUpToSecond(itm.TotalLength), .MediaId = itm.MediaId, .Title = itm.ItemTitle}
                                        With duplicateResult
                                            ' Both the attribute read and the description lookup
                                            ' use station 0, not the parameters' station.
                                            Dim categoryId = itm.GetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.Category)
                                            If categoryId > 0 Then
                                                Dim attribute = _database.GetStationAttribute(0, itm.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, categoryId)
                                                If attribute IsNot Nothing Then
                                                    category = attribute.Description
                                                End If
                                            End If
                                            .Category = category
                                            .ItemType = itm.ItemType
                                        End With
                                        duplicates.Add(duplicateResult)
                                    Next

                                    ' Children within each group are listed in MediaId order.
                                    parentResult.Duplicates = New ObjectModel.ObservableCollection(Of DuplicateMediaResult)(duplicates.OrderBy(Function(d) d.MediaId))
                                    result.Add(parentResult)
                                End Sub)

        ' Groups are ordered by DuplicateCount, largest first, with ties broken by title.
        Return New List(Of DuplicateMediaResult)(result.OrderByDescending(Function(r) r.DuplicateCount).ThenBy(Function(r) r.Title))
    End Function

End Class
