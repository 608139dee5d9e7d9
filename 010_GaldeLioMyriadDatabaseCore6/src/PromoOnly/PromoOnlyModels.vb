' Plain data classes for a service's JSON replies, plus a progress report and a result holder for
' track downloads. Properties carry Newtonsoft.Json attributes that map snake_case JSON names onto
' them, so a serializer fills them and little logic runs here. The logic that does run derives
' values on read. Date strings are parsed leniently to nullable dates, an integer type code falls
' back to an unknown member, Unix seconds become a UTC date, and a download percentage is computed
' once when a progress report is built.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text.Json.Serialization
Imports Newtonsoft.Json

Namespace PromoOnly

    ''' <summary>
    ''' Reply to a re-download request: the result text and how many tracks the service counted as
    ''' requested.
    ''' </summary>
    Public Class ReDownloadTrackResponse

        <Newtonsoft.Json.JsonProperty("result")>
        Public Property Result As String

        <Newtonsoft.Json.JsonProperty("tracks_requested")>
        Public Property TracksRequested As Integer

    End Class

    ''' <summary>
    ''' Immutable snapshot of one track's download, built once per report. Percent is derived in the
    ''' constructor, so it always matches the byte counts it was given.
    ''' </summary>
    Public NotInheritable Class DownloadProgress
        Public Sub New(trackId As Integer, serverHost As String, bytesDownloaded As Long, totalBytes As Long?, Optional completed As Boolean = False)
            Me.TrackId = trackId
            Me.ServerHost = serverHost
            Me.BytesDownloaded = bytesDownloaded
            Me.TotalBytes = totalBytes
            Me.Completed = completed
            ' A known total of at least one byte gives a percentage computed in Double. For
            ' example, 512 of 2048 bytes gives 25.0 and 300 of 2400 gives 12.5, keeping the
            ' fraction.
            If totalBytes.HasValue AndAlso totalBytes.Value > 0 Then
                Me.Percent = (bytesDownloaded * 100.0R) / totalBytes.Value
            Else
                ' A missing or zero total leaves Percent empty rather than dividing by zero, so
                ' callers can tell "unknown size" apart from 0%.
                Me.Percent = Nothing
            End If
        End Sub

        Public ReadOnly Property TrackId As Integer
        Public ReadOnly Property ServerHost As String
        Public ReadOnly Property BytesDownloaded As Long
        Public ReadOnly Property TotalBytes As Long?
        Public ReadOnly Property Percent As Double?
        Public ReadOnly Property Completed As Boolean

        ''' <summary>
        ''' This report as the arguments a progress display takes: the whole percent, and the progress
        ''' it is shown on as the user state.
        ''' </summary>
        Public Function FromDto(progress As ProgressClass) As System.ComponentModel.ProgressChangedEventArgs
            ' An empty Percent is reported as 0, and CInt rounds halves to even, so 12.5 shows as
            ' 12 and 37.5 as 38.
            Return New System.ComponentModel.ProgressChangedEventArgs(CInt(If(Percent, 0)), progress)
        End Function
    End Class

    ''' <summary>
    ''' Mutable holder filled by calling code after a download. It has no JSON name mappings of its
    ''' own.
    ''' </summary>
    Public Class DownloadResult

        Public Property TrackId As Integer
        Public Property DestinationFilename As String
        Public Property ServerHostUsed As DownloadServer
        Public Property QueuedInfo As QueueDownloadResponse

    End Class


    ''' <summary>
    ''' Sign-in reply holding the user id, API credentials, a token and two numeric time fields,
    ''' each taken from its snake_case JSON key.
    ''' </summary>
    Public Class SignInResponse
        <Newtonsoft.Json.JsonProperty("result")>
        Public Property Result As String

        <Newtonsoft.Json.JsonProperty("userid")>
        Public Property UserId As Integer

        <Newtonsoft.Json.JsonProperty("api_key")>
        Public Property ApiKey As String

        <Newtonsoft.Json.JsonProperty("api_secret")>
        Public Property ApiSecret As String

        <Newtonsoft.Json.JsonProperty("token")>
        Public Property Token As String

        <Newtonsoft.Json.JsonProperty("expiration")>
        Public Property Expiration As Long

        <Newtonsoft.Json.JsonProperty("server_time")>
        Public Property ServerTime As Long

    End Class

    Public Class TokenResponse
        <Newtonsoft.Json.JsonProperty("userid")>
        Public Property UserId As Integer

        <Newtonsoft.Json.JsonProperty("token")>
        Public Property Token As String

        <Newtonsoft.Json.JsonProperty("expires")>
        Public Property Expires As Long

        <Newtonsoft.Json.JsonProperty("server_time")>
        Public Property ServerTime As Long

        ''' <summary>
        ''' Nullable so that a reply without a "code" key leaves Nothing, which stays distinct from
        ''' an explicit 0.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("code")>
        Public Property Code As Integer?

    End Class

    ''' <summary>
    ''' One day of releases: the day as a raw string, a numeric "ts" value, and the summaries listed
    ''' for it.
    ''' </summary>
    Public Class ReleaseDay
        <Newtonsoft.Json.JsonProperty("date")>
        Public Property DateString As String

        ''' <summary>
        ''' A null, empty or unreadable date string gives Nothing instead of throwing.
        ''' </summary>
        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                ' The string is parsed with invariant culture. Text without an offset is taken as
                ' UTC, and text with an offset is converted to UTC, so the result has Kind Utc
                ' either way. A failed parse returns Nothing.
                If Date.TryParse(DateString, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get

        End Property
        <Newtonsoft.Json.JsonProperty("ts")>
        Public Property Ts As Long

        <Newtonsoft.Json.JsonProperty("releases")>
        Public Property Releases As List(Of ReleaseSummary)

    End Class

    Public Class ReleaseSummary

        <Newtonsoft.Json.JsonProperty("id")>
        Public Property Id As Integer

        <Newtonsoft.Json.JsonProperty("artist")>
        Public Property Artist As String

        <Newtonsoft.Json.JsonProperty("release")>
        Public Property Release As String

        <Newtonsoft.Json.JsonProperty("genre")>
        Public Property Genre As String

        <Newtonsoft.Json.JsonProperty("tracks")>
        Public Property Tracks As Integer

        <Newtonsoft.Json.JsonProperty("type")>
        Public Property MediaTypeValue As Integer

        Public ReadOnly Property MediaType As MediaTypeEnum
            Get
                ' Only integers that are declared members of MediaTypeEnum are cast. Any other
                ' code from the JSON maps to Unknown instead of becoming an unnamed enum value.
                If [Enum].IsDefined(GetType(MediaTypeEnum), MediaTypeValue) Then Return DirectCast(MediaTypeValue, MediaTypeEnum)
                Return MediaTypeEnum.Unknown
            End Get
        End Property

        ''' <summary>
        ''' Never read from or written to JSON, so it stays at its default until other code assigns
        ''' it.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property ReleaseDate As Date
    End Class

    Public Class ReleaseDetails
        <Newtonsoft.Json.JsonProperty("id")>
        Public Property Id As Integer

        <Newtonsoft.Json.JsonProperty("formatid")>
        Public Property FormatId As Integer

        <Newtonsoft.Json.JsonProperty("date")>
        Public Property DateString As String

        ''' <summary>
        ''' Same lenient UTC parse as ReleaseDay.DateValue: a null, empty or unreadable "date" gives
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                If Date.TryParse(DateString, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get

        End Property

        <Newtonsoft.Json.JsonProperty("label_img")>
        Public Property LabelImage As String

        <Newtonsoft.Json.JsonProperty("mod_time")>
        Public Property ModifiedUnix As Long

        <Newtonsoft.Json.JsonProperty("month")>
        Public Property Month As Integer

        <Newtonsoft.Json.JsonProperty("release")>
        Public Property Release As String

        <Newtonsoft.Json.JsonProperty("release_artist")>
        Public Property ReleaseArtist As String

        <Newtonsoft.Json.JsonProperty("release_genre")>
        Public Property ReleaseGenre As String

        <Newtonsoft.Json.JsonProperty("release_img")>
        Public Property ReleaseImage As String

        <Newtonsoft.Json.JsonProperty("release_label")>
        Public Property ReleaseLabel As String

        <Newtonsoft.Json.JsonProperty("year")>
        Public Property Year As Integer

        <Newtonsoft.Json.JsonProperty("tracks")>
        Public Property Tracks As List(Of ReleaseTrack)

    End Class
    ''' <summary>
    ''' Track entry inside ReleaseDetails.Tracks. It adds warning, order and timestamp fields to
    ''' TrackListingBase and supplies that base's ReleaseDate.
    ''' </summary>
    Public Class ReleaseTrack
        Inherits TrackListingBase


        ''' <summary>
        ''' Nullable so that a missing or null JSON value stays Nothing instead of becoming False or
        ''' 0.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("content_warning")>
        Public Property ContentWarning As Boolean?

        <Newtonsoft.Json.JsonProperty("order")>
        Public Property Order As Integer?

        <Newtonsoft.Json.JsonProperty("release_ts")>
        Public Property ReleaseTs As Long?

        ''' <summary>
        ''' Reads release_ts as Unix seconds and returns it as a UTC DateTime. For example, 86400
        ''' gives midnight UTC one day after the epoch. An absent timestamp gives Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property ReleaseDate As Date?
            Get
                If Me.ReleaseTs.HasValue Then
                    Return DateTimeOffset.FromUnixTimeSeconds(Me.ReleaseTs.Value).UtcDateTime
                Else
                    Return Nothing
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One day's genre statistics. DateValue uses the same lenient UTC parse as the other day
    ''' classes.
    ''' </summary>
    Public Class GenreDay
        <Newtonsoft.Json.JsonProperty("date")>
        Public Property DateString As String

        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                If Date.TryParse(DateString, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <Newtonsoft.Json.JsonProperty("ts")>
        Public Property Ts As Long

        <Newtonsoft.Json.JsonProperty("genres")>
        Public Property Genres As List(Of GenreSummary)

    End Class

    ''' <summary>
    ''' Per-genre counts of downloads and tracks, with its own date string parsed the same way as
    ''' the day classes.
    ''' </summary>
    Public Class GenreSummary

        <Newtonsoft.Json.JsonProperty("date")>
        Public Property DateString As String

        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                If Date.TryParse(DateString, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <Newtonsoft.Json.JsonProperty("downloads")>
        Public Property Downloads As Integer

        <Newtonsoft.Json.JsonProperty("genre")>
        Public Property Genre As String

        <Newtonsoft.Json.JsonProperty("tracks")>
        Public Property Tracks As Integer

    End Class

    ''' <summary>
    ''' One day of track listings, shaped like ReleaseDay but holding TrackListing items under
    ''' "tracks".
    ''' </summary>
    Public Class TrackDay
        <Newtonsoft.Json.JsonProperty("date")>
        Public Property DateString As String

        Public ReadOnly Property DateValue As Date?
            Get
                Dim d As Date
                If Date.TryParse(DateString, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    Return d
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <Newtonsoft.Json.JsonProperty("ts")>
        Public Property Ts As Long

        <Newtonsoft.Json.JsonProperty("tracks")>
        Public Property Tracks As List(Of TrackListing)

    End Class
End Namespace
