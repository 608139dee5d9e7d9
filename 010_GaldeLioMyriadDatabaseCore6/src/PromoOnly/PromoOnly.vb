' Models the JSON payloads of a track catalogue, search and download-queue web API so that
' Newtonsoft.Json can map each response onto typed objects. TrackListingBase holds the fields
' shared by every kind of track entry. Its read-only properties turn the raw JSON strings and
' numbers into a TimeSpan, enums, a track number and a downloaded flag. Each subclass supplies
' ReleaseDate, and the response wrapper classes nest lists of these track types. Failed API calls
' are reported with PromoOnlyApiException, which carries the HTTP status and the raw body.
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace PromoOnly

    ''' <summary>
    ''' Abstract because ReleaseDate has no shared source: only TrackListing parses one from its
    ''' JSON, while the queue and search subclasses always return Nothing.
    ''' </summary>
    Public MustInherit Class TrackListingBase

        <JsonProperty("trackid")>
        Public Property TrackId As Integer?

        <JsonProperty("title")>
        Public Property Title As String

        <JsonProperty("titleid")>
        Public Property TitleId As Integer?

        <JsonProperty("artist")>
        Public Property Artist As String

        <JsonProperty("bpm")>
        Public Property Bpm As Integer?

        <JsonProperty("duration")>
        Public Property Duration As Integer?

        ''' <summary>
        ''' Treats Duration as whole seconds, so 215 becomes 00:03:35. A missing duration gives
        ''' TimeSpan.Zero, which callers cannot tell apart from a real zero.
        ''' </summary>
        Public ReadOnly Property DurationValue As TimeSpan
            Get
                If Duration.HasValue Then
                    Return TimeSpan.FromSeconds(CDbl(Duration))
                Else
                    Return TimeSpan.Zero
                End If
            End Get
        End Property

        <JsonProperty("end")>
        Public Property EndString As String

        ''' <summary>
        ''' The comparison ignores case, so "fade" and "FADE" both give Fade. Any other text,
        ''' including "Cold" with surrounding spaces, falls through to Undefined.
        ''' </summary>
        Public ReadOnly Property EndType As MediaEndingEnum
            Get
                If String.IsNullOrWhiteSpace(EndString) Then Return MediaEndingEnum.Undefined
                If String.Equals(EndString, "Cold", StringComparison.InvariantCultureIgnoreCase) Then Return MediaEndingEnum.Cold
                If String.Equals(EndString, "Fade", StringComparison.InvariantCultureIgnoreCase) Then Return MediaEndingEnum.Fade
                Return MediaEndingEnum.Undefined
            End Get
        End Property

        <JsonProperty("explicit")>
        Public Property IsExplicit As Boolean

        <JsonProperty("genre")>
        Public Property Genre As String

        <JsonProperty("isrc")>
        Public Property Isrc As String

        <JsonProperty("label")>
        Public Property Label As String

        <JsonProperty("media_type")>
        Public Property MediaType As Integer?

        ''' <summary>
        ''' A number is cast only if MediaTypeEnum defines it. Unknown numbers map to Unknown rather
        ''' than to an unnamed enum value.
        ''' </summary>
        Public ReadOnly Property MediaTypeValue As MediaTypeEnum
            Get
                If Not MediaType.HasValue Then Return MediaTypeEnum.Unknown
                Dim mt As Integer = CInt(MediaType)
                If [Enum].IsDefined(GetType(MediaTypeEnum), mt) Then
                    Return CType(mt, MediaTypeEnum)
                End If
                Return MediaTypeEnum.Unknown
            End Get
        End Property

        <JsonProperty("mix")>
        Public Property Mix As String

        <JsonProperty("modified")>
        Public Property ModifiedUnix As Long?

        <JsonProperty("release")>
        Public Property Release As String

        <JsonProperty("release_image")>
        Public Property ReleaseImage As String

        <JsonProperty("releaseid")>
        Public Property ReleaseId As Integer?

        ''' <summary>
        ''' JsonIgnore keeps this computed value out of serialization. Each subclass decides where
        ''' the date comes from.
        ''' </summary>
        <JsonIgnore>
        Public MustOverride ReadOnly Property ReleaseDate As Date?

        <JsonProperty("track_order")>
        Public Property TrackOrderString As String

        ''' <summary>
        ''' Takes the text before the first slash, so "3/12" gives 3 and "7" gives 7. An empty value
        ''' or a non-numeric first part such as "A1" defaults to 1.
        ''' </summary>
        Public ReadOnly Property TrackNumber As Integer
            Get
                If String.IsNullOrWhiteSpace(TrackOrderString) Then Return 1
                Dim sections() As String = TrackOrderString.Split("/"c)
                Dim i As Integer
                If Integer.TryParse(sections(0), i) Then Return CInt(i)
                Return 1
            End Get
        End Property

        <JsonProperty("downloaded")>
        Public Property Downloaded As Integer?

        ''' <summary>
        ''' Only a positive count counts as downloaded; Nothing, 0 and negative values all give
        ''' False.
        ''' </summary>
        Public ReadOnly Property IsDownloaded As Boolean
            Get
                If Downloaded.HasValue AndAlso Downloaded > 0 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

    End Class

    Public Class TrackListing
        Inherits TrackListingBase

        <JsonProperty("content_warning")>
        Public Property ContentWarning As Boolean?

        <JsonProperty("formatid")>
        Public Property FormatId As Integer?

        <JsonProperty("release_artist")>
        Public Property ReleaseArtist As String

        <JsonProperty("release_date")>
        Public Property ReleaseDateString As String

        ''' <summary>
        ''' Parsing uses the invariant culture. A string without an offset is taken as UTC, and one
        ''' with an offset is converted to UTC, so "2021-05-07" gives midnight UTC. A missing or
        ''' unparseable string yields Nothing.
        ''' </summary>
        <JsonIgnore>
        Public Overrides ReadOnly Property ReleaseDate As Date?
            Get
                Dim d As Date
                If Date.TryParse(ReleaseDateString, Globalization.CultureInfo.InvariantCulture,
                                Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The JSON key "genres" is mapped to the Tracks list, so each entry is deserialized as a full
    ''' TrackListing.
    ''' </summary>
    Public Class ViewDateGenreResponse

        <JsonProperty("date")>
        Public Property DateString As String

        ''' <summary>
        ''' Uses the same UTC-normalising parse as TrackListing.ReleaseDate. Nothing means the date
        ''' string was absent or unreadable.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                If Date.TryParse(DateString, Globalization.CultureInfo.InvariantCulture,
                            Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <JsonProperty("genres")>
        Public Property Tracks As List(Of TrackListing)

    End Class

    Public Class DownloadServer

        <JsonProperty("id")>
        Public Property Id As Integer

        <JsonProperty("host")>
        Public Property Host As String

    End Class

    ''' <summary>
    ''' Adds the download token, candidate server list and file type that queue entries carry on top
    ''' of the shared track fields. These payloads provide no release date, so ReleaseDate is always
    ''' Nothing.
    ''' </summary>
    Public Class QueueItemBase
        Inherits TrackListingBase

        <JsonProperty("dl_token")>
        Public Property DlToken As String

        <JsonProperty("servers")>
        Public Property Servers As List(Of String)

        <JsonProperty("file_type")>
        Public Property FileType As String

        ''' <summary>
        ''' Has no JsonIgnore here. On serialization this property may therefore be written out as
        ''' null, unlike TrackListing's ignored override.
        ''' </summary>
        Public Overrides ReadOnly Property ReleaseDate As Date?
            Get
                Return Nothing
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Combines a result string and release name and year with the queue item fields, so one
    ''' response can describe the item just queued.
    ''' </summary>
    Public Class QueueDownloadResponse
        Inherits QueueItemBase

        <JsonProperty("Result")>
        Public Property Result As String

        <JsonProperty("release_name")>
        Public Property ReleaseName As String

        <JsonProperty("release_year")>
        Public Property ReleaseYear As Integer?

    End Class

    Public Class DownloadQueueItem
        Inherits QueueItemBase

        <JsonProperty("queue_time")>
        Public Property QueueTime As String

    End Class

    Public Class SearchResponse

        <JsonProperty("message")>
        Public Property Message As String

        <JsonProperty("results_found")>
        Public Property ResultsFound As Integer

        <JsonProperty("search_method")>
        Public Property SearchMethod As String

        <JsonProperty("search_results")>
        Public Property SearchResults As List(Of SearchResultsItem)

    End Class

    ''' <summary>
    ''' Quick search returns releases and titles in separate lists. Either list stays Nothing if its
    ''' key is absent from the JSON.
    ''' </summary>
    Public Class QuickSearchResponse

        <JsonProperty("release_results")>
        Public Property ReleaseResults As List(Of ReleaseSummary)

        <JsonProperty("title_results")>
        Public Property TitleResults As List(Of TrackListing)

    End Class

    ''' <summary>
    ''' Search results carry only a year, so ReleaseDate is always Nothing and callers needing a
    ''' date must fall back to Year.
    ''' </summary>
    Public Class SearchResultsItem
        Inherits TrackListingBase

        <JsonProperty("year")>
        Public Property Year As Integer?

        <JsonProperty("ca")>
        Public Property Ca As String

        <JsonProperty("uk")>
        Public Property Uk As String

        Public Overrides ReadOnly Property ReleaseDate As Date?
            Get
                Return Nothing
            End Get
        End Property

    End Class

    Public Class FileFormatInfo

        <JsonProperty("extension")>
        Public Property Extension As String

        <JsonProperty("format")>
        Public Property FormatValue As Integer

        ''' <summary>
        ''' An undefined number still becomes a FileFormatKind holding that raw number. Callers
        ''' matching against named members must therefore handle unnamed values.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property Format As FileFormatKind
            Get
                If [Enum].IsDefined(GetType(FileFormatKind), FormatValue) Then
                    Return CType(FormatValue, FileFormatKind)
                Else
                    Return CType(FormatValue, FileFormatKind)
                End If
            End Get
        End Property

        <JsonProperty("index")>
        Public Property Index As Integer

        <JsonProperty("type")>
        Public Property Type As String

    End Class

    ''' <summary>
    ''' Lets callers inspect why an API call failed. StatusCode may be Nothing, and ResponseBody
    ''' keeps the response text as received.
    ''' </summary>
    Public Class PromoOnlyApiException
        Inherits Exception
        Public ReadOnly Property StatusCode As Net.HttpStatusCode?
        Public ReadOnly Property ResponseBody As String

        ''' <summary>
        ''' Passes message and the optional inner exception to Exception. The status and body are
        ''' set once here and are read-only afterwards.
        ''' </summary>
        Public Sub New(code As Net.HttpStatusCode?, body As String, message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
            StatusCode = code
            ResponseBody = body
        End Sub

    End Class

End Namespace
