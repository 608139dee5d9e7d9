Option Strict On
Option Explicit On
Imports System.Text.Json
Imports Newtonsoft.Json


Namespace PromoOnly
	''' <summary>
	''' Sign-in reply. SignInAsync copies UserId, ApiKey, ApiSecret, Token and Expiration into the
	''' client, so a JSON field that fails to bind leaves that client property empty.
	''' </summary>
	Public Class SignInResponse
		Implements IDisposable

		<JsonProperty("bearer_for_auth")>
		Public Property BearerForAuth As String

		<JsonProperty("api_key")>
		Public Property ApiKey As String

		<JsonProperty("api_secret")>
		Public Property ApiSecret As String

		<JsonProperty("token")>
		Public Property Token As String

		''' <summary>
		''' Read as Unix seconds, because EnsureValidBearerAsync compares it with
		''' DateTimeOffset.UtcNow.ToUnixTimeSeconds.
		''' </summary>
		<JsonProperty("expiration")>
		Public Property Expiration As Long

		''' <summary>
		''' A missing or zero userid counts as not signed in, and later calls throw
		''' InvalidOperationException.
		''' </summary>
		<JsonProperty("userid")>
		Public Property UserId As Integer

		'Implements IDisposable
		Private disposedValue As Boolean

		''' <summary>
		''' Only records that Dispose ran. The object holds no resources, and the same is true for
		''' every model in this file.
		''' </summary>
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Reply from AuthenticateAsync. Only Token and Expires are taken, and Expires uses the same
	''' Unix-seconds form as SignInResponse.Expiration.
	''' </summary>
	Public Class TokenResponse
		Implements IDisposable

		<JsonProperty("token")>
		Public Property Token As String

		<JsonProperty("expires")>
		Public Property Expires As Long

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Public Class ReDownloadTrackResponse
		Implements IDisposable

		<JsonProperty("result")>
		Public Property Result As String

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Built by DownloadTrackAsync after a completed transfer. It is never deserialised.
	''' </summary>
	Public Class DownloadResult
		Implements IDisposable

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
		Public Property TrackId As Integer
		''' <summary>
		''' Full path of the written file: the destination folder joined with title-artist.type.
		''' </summary>
		Public Property DestinationFilename As String
		''' <summary>
		''' The server whose transfer succeeded, which may not be the first one tried.
		''' </summary>
		Public Property ServerHostUsed As DownloadServer
		Public Property QueuedInfo As QueueDownloadResponse
	End Class

	''' <summary>
	''' One progress report. TotalBytes stays Nothing when the server sends no Content-Length, so a
	''' percentage cannot be computed from it then.
	''' </summary>
	Public Class DownloadProgress
		Implements IDisposable

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
		Public Sub New(Trackid As Integer, serverHost As String, bytesTransferred As Long, totalBytes As Long?, isComplete As Boolean)
			Me.TrackId = Trackid
			Me.ServerHost = serverHost
			Me.BytesTransferred = bytesTransferred
			Me.TotalBytes = totalBytes
			Me.IsComplete = isComplete
		End Sub

		''' <summary>
		''' A Nothing argument leaves every field at its default: TrackId 0, both byte counts 0 or
		''' Nothing, IsComplete False.
		''' </summary>
		Public Sub New(DownloadProgressUnit As DownloadProgress)
			If DownloadProgressUnit IsNot Nothing Then
				Me.TrackId = DownloadProgressUnit.TrackId
				Me.ServerHost = DownloadProgressUnit.ServerHost
				Me.BytesTransferred = DownloadProgressUnit.BytesTransferred
				Me.TotalBytes = DownloadProgressUnit.TotalBytes
				Me.IsComplete = DownloadProgressUnit.IsComplete
			End If
		End Sub

		Public Property TrackId As Integer
		Public Property ServerHost As String
		Public Property BytesTransferred As Long
		Public Property TotalBytes As Long?
		''' <summary>
		''' True only on the last report. That report's BytesTransferred is the file size on disk,
		''' or 0 if the size could not be read.
		''' </summary>
		Public Property IsComplete As Boolean

	End Class

	Partial Public Class ReleaseSummary
		Implements IDisposable

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
		''' <summary>
		''' ReleaseDate is overwritten by GetLatestReleasesAsync with the date of the enclosing
		''' ReleaseDay.
		''' </summary>
		<JsonProperty("releaseId")>
		Public Property ReleaseId As Integer

		<JsonProperty("date")>
		Public Property ReleaseDate As Date

		<JsonProperty("label")>
		Public Property Label As String

		<JsonProperty("title")>
		Public Property Title As String

		<JsonProperty("artist")>
		Public Property Artist As String

		<JsonProperty("version")>
		Public Property Version As String

		<JsonProperty("cover")>
		Public Property Cover As String

		<JsonProperty("barcode")>
		Public Property Barcode As String

		<JsonProperty("catno")>
		Public Property CatalogueNumber As String

	End Class

	Partial Public Class ReleaseDetails
		Implements IDisposable

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
		<JsonProperty("releaseId")>
		Public Property ReleaseId As Integer

		''' <summary>
		''' Mapped from release_date here, but from date in ReleaseSummary.
		''' </summary>
		<JsonProperty("release_date")>
		Public Property ReleaseDate As Date

		<JsonProperty("label")>
		Public Property Label As String

		<JsonProperty("catno")>
		Public Property CatalogueNumber As String

		<JsonProperty("title")>
		Public Property Title As String

		<JsonProperty("artist")>
		Public Property Artist As String

		<JsonProperty("version")>
		Public Property Version As String

		<JsonProperty("cover")>
		Public Property Cover As String

		<JsonProperty("barcode")>
		Public Property Barcode As String

		<JsonProperty("genre")>
		Public Property Genre As String

		<JsonProperty("previewUrl")>
		Public Property PreviewUrl As String

		<JsonProperty("tracks")>
		Public Property Tracks As List(Of TrackListing)
	End Class

	Public Class GenreSummary
		Implements IDisposable

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
		' { "id": "19186", "tracks": "4", "format": "EP", "genre": "Tech House", "label": "Daytona Records" }
		<JsonProperty("id")>
		Public Property Id As Integer

		''' <summary>
		''' Like id, the sample sends this as a quoted string. Newtonsoft converts numeric strings
		''' to Integer and fails on anything else.
		''' </summary>
		<JsonProperty("tracks")>
		Public Property TrackCount As Integer

		<JsonProperty("format")>
		Public Property Format As String

		<JsonProperty("genre")>
		Public Property Genre As String

		<JsonProperty("label")>
		Public Property Label As String

	End Class

	Public Class DownloadServer
		Implements IDisposable

		' {"ID":"1","host":"w1.promoonly.com"}
		<JsonProperty("ID")>
		Public Property Id As Integer

		''' <summary>
		''' The sample JSON key is lowercase host. Newtonsoft falls back to a case-insensitive name
		''' match, so this still binds.
		''' </summary>
		<JsonProperty("Host")>
		Public Property Host As String
		'    {"result":"token_created","token":"...","user":"...","download":"RELEASE - ARTIST.mp3","timeout":1755749925}

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Reply from QueueDownloadAsync. An empty DlToken makes DownloadTrackAsync throw, with Result
	''' in the message.
	''' </summary>
	Public Class QueueDownloadResponse
		Implements IDisposable

		<JsonProperty("result")>
		Public Property Result As String

		<JsonProperty("trackId")>
		Public Property TrackId As Integer

		<JsonProperty("title")>
		Public Property Title As String

		<JsonProperty("artist")>
		Public Property Artist As String

		''' <summary>
		''' Appended after a dot as the file extension, so a value of mp3 gives name.mp3.
		''' </summary>
		<JsonProperty("type")>
		Public Property FileType As String

		''' <summary>
		''' Sent unchanged to every download server tried and in the success notice.
		''' </summary>
		<JsonProperty("dl_token")>
		Public Property DlToken As String


		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Object-form genre reply. GetTracksByGenreForDateAsync also builds one itself when the
	''' service sends a bare array, filling DateString with the requested date.
	''' </summary>
	Public Class ViewDateGenreResponse
		Implements IDisposable

		<JsonProperty("date")>
		Public Property DateString As String

		<JsonProperty("tracks")>
		Public Property Tracks As List(Of TrackListing)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Public Class GenreDay
		Implements IDisposable

		<JsonProperty("date")>
		Public Property DateString As String

		<JsonProperty("genres")>
		Public Property Genres As List(Of GenreSummary)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Public Class ReleaseDay
		Implements IDisposable

		<JsonProperty("date")>
		Public Property DateString As String

		''' <summary>
		''' Nothing when DateString is Nothing or is not exactly a four-digit year, two-digit month
		''' and two-digit day joined by hyphens.
		''' </summary>
		Public ReadOnly Property DateValue As DateTime?
			Get
				' TryParseExact only decides whether the string is valid; ParseExact then produces
				' the value.
				If DateTime.TryParseExact(DateString, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, Nothing) Then
					Return DateTime.ParseExact(DateString, "yyyy-MM-dd", Nothing)
				Else
					Return Nothing
				End If

			End Get
		End Property

		<JsonProperty("release")>
		Public Property Releases As List(Of ReleaseSummary)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Public Class TrackDay
		Implements IDisposable

		<JsonProperty("date")>
		Public Property DateString As String

		''' <summary>
		''' Same rule as ReleaseDay.DateValue.
		''' </summary>
		Public ReadOnly Property DateValue As DateTime?
			Get
				If DateTime.TryParseExact(DateString, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, Nothing) Then
					Return DateTime.ParseExact(DateString, "yyyy-MM-dd", Nothing)
				Else
					Return Nothing
				End If

			End Get
		End Property

		<JsonProperty("tracks")>
		Public Property Tracks As List(Of TrackListing)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' QuickSearchAsync returns an empty instance, with every member Nothing, when the body
	''' deserialises to Nothing.
	''' </summary>
	Public Class QuickSearchResponse
		Implements IDisposable

		<JsonProperty("query")>
		Public Property Query As String

		<JsonProperty("pagination")>
		Public Property Pagination As Pagination

		<JsonProperty("results")>
		Public Property Results As List(Of SearchResultsItem)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Partial Public Class SearchResponse
		Implements IDisposable

		<JsonProperty("query")>
		Public Property Query As String

		<JsonProperty("pagination")>
		Public Property Pagination As Pagination

		''' <summary>
		''' SearchTracksAsync HTML-decodes only Genre. The other text fields keep any entities.
		''' </summary>
		<JsonProperty("results")>
		Public Property SearchResults As List(Of SearchResultsItem)

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Only read from replies. The search calls send no page number.
	''' </summary>
	Public Class Pagination
		Implements IDisposable

		<JsonProperty("totalPages")>
		Public Property TotalPages As Integer

		<JsonProperty("currentPage")>
		Public Property CurrentPage As Integer

		<JsonProperty("maxResults")>
		Public Property MaxResults As Integer

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' Also the shape GetTrackDetailsAsync returns for a single track.
	''' </summary>
	Public Class SearchResultsItem
		Implements IDisposable

		<JsonProperty("trackid")>
		Public Property TrackId As Integer

		''' <summary>
		''' Mapped from createdDate. It is nullable, so a null or missing value leaves Nothing.
		''' </summary>
		<JsonProperty("createdDate")>
		Public Property ReleaseDate As DateTime?

		<JsonProperty("barcode")>
		Public Property Barcode As String

		<JsonProperty("label")>
		Public Property Label As String

		<JsonProperty("catno")>
		Public Property CatalogueNumber As String

		<JsonProperty("name")>
		Public Property Name As String

		<JsonProperty("artistName")>
		Public Property Artist As String

		<JsonProperty("version")>
		Public Property VersionDisplay As String

		<JsonProperty("title")>
		Public Property TrackTitle As String

		<JsonProperty("playtime")>
		Public Property Playtime As String

		<JsonProperty("genre")>
		Public Property Genre As String

		<JsonProperty("cover")>
		Public Property CoverUrl As String

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	''' <summary>
	''' One entry per file type from the user file formats call.
	''' </summary>
	Public Class FileFormatInfo
		Implements IDisposable

		<JsonProperty("type")>
		Public Property FileType As String

		<JsonProperty("num_downloads")>
		Public Property DownloadCount As Integer

		'Implements IDisposable
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
			Dispose(disposing:=True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

End Namespace
