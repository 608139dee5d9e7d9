' Checks a list of candidate items against the Myriad media library and reports which ones already
' exist. For each test item it searches by title and artist, and keeps a parent result only when
' the search returns hits. The hits become that parent's child results, sorted by duration and
' then media id. Params must be set before FindDuplicatesAsync runs. One search-parameter object
' is reused for every test item, so its title and artist fields are reset on each pass.
Imports GaldeLio.MyriadDatabaseCore6.Media

Public Class DuplicateMediaFinder
    Public Class FindDuplicateTestItem
        Public Property Filename As String
        Public Property Title As String
        Public Property Duration As TimeSpan?
        Public Property Artist As String
        Public Property Tag As Object
    End Class
    Public Class FindDuplicateMediaParams
        Public TestItems As New List(Of FindDuplicateTestItem)
        Public StartId As Integer
        Public EndId As Integer
        Public AllowRemove As Boolean
        Public ItemTypes As List(Of MyriadCore6.MediaItemTypes)

        Public DuplicateSearchType As FindDuplicateTypeEnum
        Public DuplicateMatchType As FindDuplicateMatchTypeEnum
    End Class
    Public Enum FindDuplicateMatchTypeEnum
        Equals
        Contains
        StartsWith
    End Enum
    ''' <summary>
    ''' Because this is a flags enum, All (3) is Title Or Artist.
    ''' </summary>
    <Flags()>
    Public Enum FindDuplicateTypeEnum
        None = 0
        Title = 1
        Artist = 2
        All = 3
    End Enum
    Private _Params As FindDuplicateMediaParams
    Public Property Params As FindDuplicateMediaParams
        Get
            Return _Params
        End Get
        Set(value As FindDuplicateMediaParams)
            _Params = value
        End Set
    End Property

    Private _myriadDatabase As MyriadDatabase

    Public Sub New(myriadDatabase As MyriadDatabase, params As FindDuplicateMediaParams)
        _myriadDatabase = myriadDatabase
        Me.Params = params
    End Sub
    ''' <summary>
    ''' Throws ArgumentNullException if Params or its TestItems is null. Returns Nothing when
    ''' TestItems is empty, and an empty list when no test item matched anything.
    ''' </summary>
    Public Async Function FindDuplicatesAsync() As Task(Of List(Of DuplicateMediaResult))
        If Me.Params Is Nothing Then Throw New ArgumentNullException(NameOf(Params))

        Dim items As New List(Of DuplicateMediaResult)
        If Me.Params?.TestItems Is Nothing Then Throw New ArgumentNullException(NameOf(Params))

        If Me.Params.TestItems.Count = 0 Then Return Nothing

        ' Only the item-title and artist-name searches are switched on per item, inside the loop.
        ' Every other field is off, and all four item-type groups are included.
        Dim searchMediaParams As New SearchMediaParams With {
            .AdvancedMode = True,
            .SearchAlbumTitle = False,
            .SearchContentType = 0,
            .SearchCopyright = False,
            .SearchEnding = False,
            .SearchExternalReference = False,
            .SearchIsSweeper = False,
            .SearchItemDescription = False,
            .SearchItemDescriptionAdvanced = False,
            .SearchItemTypeAdverts = True,
            .SearchItemTypeLinks = True,
            .SearchItemTypeOthers = True,
            .SearchItemTypeSongs = True,
            .SearchMediaId = False,
            .SearchMediaIdAdvanced = False,
            .SearchNotes = False,
            .SearchNotesAdvanced = False,
            .SearchOtherInfo = False,
            .SearchTitles = False,
            .SearchYears = False
        }


        For Each testItem In Me.Params.TestItems
            ' A blank or whitespace title turns the title search off and clears ItemTitle. Without
            ' the clear, the previous test item's title would leak into this search.
            searchMediaParams.SearchItemTitle = Not String.IsNullOrWhiteSpace(testItem.Title)
            If searchMediaParams.SearchItemTitle Then
                searchMediaParams.ItemTitle = testItem.Title
            Else
                searchMediaParams.ItemTitle = Nothing
            End If

            ' The artist name follows the same rule as the title: blank disables the artist search
            ' and clears the value left from the last item.
            searchMediaParams.SearchArtistName = Not String.IsNullOrWhiteSpace(testItem.Artist)
            If searchMediaParams.SearchArtistName Then
                searchMediaParams.ArtistName = testItem.Artist
            Else
                searchMediaParams.ArtistName = Nothing
            End If

            ' Search for all items
            Dim searchMediaResults = Await _myriadDatabase.Media.SearchMediaAsync(searchMediaParams)

            ' Test items with no hits add nothing to the output, so the output can be shorter than
            ' TestItems.
            If searchMediaResults?.Items IsNot Nothing AndAlso searchMediaResults.Items.Any Then
                Dim dmr = New DuplicateMediaResult With
                   {
                       .TestItem = testItem,
                       .Title = testItem.Title
                   }
                ' Duration is copied only when the test item has one; otherwise it stays at its
                ' default.
                If testItem.Duration.HasValue Then dmr.Duration = RoundUpToSecond(testItem.Duration.Value)
                dmr.ArtistNames = testItem.Artist
                ' DuplicateCount is the raw number of search hits, which equals the number of
                ' children built below.
                dmr.DuplicateCount = searchMediaResults.Items.Count

                Dim dc As New List(Of DuplicateMediaResult)
                For Each mediaItem In searchMediaResults.Items
                    Dim item = New DuplicateMediaResult
                    ' Each child gets Level 1, while the parent entry's Level is not set here.
                    ' Null title or artist values become empty strings.
                    item.Level = 1
                    item.Title = If(mediaItem.ItemTitle, "")
                    item.ArtistNames = If(mediaItem.ArtistNames, "")
                    item.MediaId = mediaItem.MediaId
                    If mediaItem.MediaLength.HasLength Then
                        item.Duration = RoundUpToSecond(mediaItem.MediaLength.Length)
                    End If
                    dc.Add(item)
                Next
                ' Children are ordered by rounded duration, with ties broken by MediaId. For
                ' example, two hits both rounded to 3:10 with ids 42 and 17 come out as 17, then
                ' 42.
                dmr.Duplicates = New ObjectModel.ObservableCollection(Of DuplicateMediaResult)(dc.OrderBy(Function(d) d.Duration).ThenBy(Function(d) d.MediaId))
                items.Add(dmr)

            End If

        Next
        Return items
    End Function

End Class
