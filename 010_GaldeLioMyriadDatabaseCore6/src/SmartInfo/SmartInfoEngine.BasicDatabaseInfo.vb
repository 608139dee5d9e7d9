' Fills in missing artist and media details on a SmartInfoItem from the SQL database: the artist
' id from the selected artist name, the first ISRC for the media, and the artist's Wikipedia page
' and Bluesky handle. The three lookups run in order and share one connection, which opens the
' first time a lookup needs it and closes at the end. Query errors are caught and ignored, so one
' lookup failing does not stop the next. Cancellation is checked after the ISRC lookup and after
' the external-info lookup, and the connection is disposed before the exception is thrown.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Imports HtmlAgilityPack
Imports Newtonsoft.Json
Imports VB = Microsoft.VisualBasic

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.FileAndFolderMethods
Imports GaldeLio.Common6.LogFile
Imports GaldeLio.Common6.Validation
Imports GaldeLio.Common6.StringHelpers
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

Namespace SmartInfo
Partial Public Class SmartInfoEngine : Implements INotifyPropertyChanged, IDisposable

#Region "Get basic database info - artist info and ISRC code"
	Private Async Function FillBasicDatabaseInfoAsync(info As SmartInfoItem, ct As CancellationToken) As Task(Of Boolean)
		' Returns False only when there is no item or no full database; every later failure is
		' swallowed and the method still returns True.
		If info Is Nothing OrElse _MyriadDatabaseFull Is Nothing Then Return False
		Dim re = info

		Dim basic = MyriadDatabaseBasic
		If basic Is Nothing Then Return True ' fail‑safe non‑fatal

		'====================  ARTIST INFO  ====================

		Dim conn As SqlConnection = Nothing
		' A name without an id triggers the lookup. Each stage opens the connection only if it is
		' still Nothing, so all stages reuse one connection.
		If re.SelectedArtistId = 0 And re.SelectedArtistName > "" Then
			If conn Is Nothing Then
				Try
					conn = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False)
				Catch ex As Exception
				End Try
			End If

			If conn IsNot Nothing Then
				Try
					Dim sql As New StringBuilder($"SELECT ArtistId FROM Artists")
					sql.Append(" WHERE ArtistName=@ArtistName")

					Using cmd As New SqlCommand(sql.ToString, conn)
						cmd.Parameters.Add("@ArtistName", SqlDbType.NVarChar).Value = re.SelectedArtistName
						Try
							Dim artist As ArtistInfo = re.Artists.Item(re.SelectedArtistIndex)
							' If no artist row matches, the scalar is Nothing and CInt gives 0. A
							' DBNull value throws and leaves the id unchanged. The id is written
							' to the artist at SelectedArtistIndex, so an out-of-range index also
							' ends in the catch.
							artist.ArtistId = CInt(Await cmd.ExecuteScalarAsync(ct))
						Catch ex As Exception
						End Try
					End Using
				Catch ex As Exception
				End Try
			End If
		End If

		If re.MediaId > 0 AndAlso (String.IsNullOrWhiteSpace(re.ISRC) OrElse String.IsNullOrWhiteSpace(re.MusicBrainzId)) Then
			If conn Is Nothing Then
				Try
					conn = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False)
				Catch ex As Exception
				End Try
			End If

			If conn IsNot Nothing AndAlso String.IsNullOrWhiteSpace(re.ISRC) Then
				' —→ first ISRC
				Try
					Dim sql As New StringBuilder("SELECT TOP (1) [ISRC] FROM [MediaCopyright] WHERE MediaId=@MediaId ORDER BY StartOffset Asc;")
					Using cmdIsrc As New SqlCommand(sql.ToString, conn)
						cmdIsrc.Parameters.AddWithValue("@MediaId", re.MediaId)
						Try
							Dim item = re
							' Convert.ToString turns both a missing row and a DBNull into an empty
							' string, so the ISRC becomes empty rather than Nothing.
							item.ISRC = Convert.ToString(Await cmdIsrc.ExecuteScalarAsync(ct))
						Catch ex As Exception
							' ignore missing ISRC
						End Try
					End Using
				Catch ex As Exception
					' ignore SQL failure – fall back to basic info
				End Try
			End If
		End If

		' The connection is disposed before throwing because the cleanup at the end of the method
		' would otherwise be skipped.
		If ct.IsCancellationRequested Then
			conn?.Dispose()
			ct.ThrowIfCancellationRequested()
		End If

		'====================  ARTIST EXTERNAL INFO ====================

		If re.SelectedArtistId > 0 AndAlso re.WikipediaPage = "" Then
			If conn Is Nothing Then
				Try
					conn = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False)
				Catch ex As Exception
				End Try
			End If

			If conn IsNot Nothing Then
				Try
					Dim sql As New StringBuilder($"SELECT ExternalInfoType,Information FROM ArtistsExternalInfo")
					sql.Append(" WHERE ArtistId=@ArtistId")

					Using cmd As New SqlCommand(sql.ToString, conn)
						cmd.Parameters.Add("@ArtistId", SqlDbType.Int).Value = re.SelectedArtistId
						Try
							Using reader As SqlDataReader = Await cmd.ExecuteReaderRetryAsync(ct, 5, 250)
							Do While Await reader.ReadAsync(ct)
								' Facebook, Twitter and any other types are read and ignored; only
								' Wikipedia URL and Bluesky handle rows change the item.
								Select Case SafeItem(Of ArtistExternalInfo.ExternalInfoTypesEnum)(reader, "ExternalInfoType", Nothing)
									Case ArtistExternalInfo.ExternalInfoTypesEnum.Facebook
									Case ArtistExternalInfo.ExternalInfoTypesEnum.Twitter
									Case ArtistExternalInfo.ExternalInfoTypesEnum.WikipediaUrl
										' The first non-empty row of each type wins. The
										' SavedInDatabase flag records that the value was loaded
										' from the database.
										If re.WikipediaPage = "" Then
											re.WikipediaPage = SafeItem(reader, "information", "")
											If re.WikipediaPage > "" Then re.WikipediaPageSavedInDatabase = True
										End If
									Case ArtistExternalInfo.ExternalInfoTypesEnum.BlueskyHandle
										If re.BlueskyHandle = "" Then
											re.BlueskyHandle = SafeItem(reader, "information", "")
											If re.BlueskyHandle > "" Then re.BlueskyHandleSavedInDatabase = True
										End If
									Case Else

								End Select
							Loop
							End Using
						Catch ex As Exception
						End Try
					End Using
				Catch ex As Exception
				End Try
			End If

			If ct.IsCancellationRequested Then
				conn?.Dispose()
				ct.ThrowIfCancellationRequested()
			End If
		End If

		' The shared connection is released here once every stage has finished.
		If conn IsNot Nothing Then
			conn.Close()
			conn.Dispose()
		End If

		Return True

	End Function


#End Region


End Class
End Namespace
