' Loads news sources from the Sources table. ReadNewsSourcesAsync selects every Reference above
' zero and calls ReadNewsSourceAsync once per row. That call opens its own connection and builds a
' NewsSource from the row. It then attaches a NewsSourceConfiguration, read from a file under the
' News Sources folder when one exists. For RSS text configurations it also attaches the feeds
' returned by ReadTwitterRssFeedsAsync. Failures are passed to ReportError rather than thrown, so
' callers get a partial list or Nothing.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources

Namespace MyriadNewsDatabaseCore6.Database

Partial Public Class NewsDatabase

#Region "Top Level Routines"


	Public Async Function ReadNewsSourcesAsync(locationId As Integer?, silentMode As Boolean) As Task(Of List(Of NewsSource))
		Const debugThis As DebugMode = DebugMode.Verbose
		EnterMethod2(debugThis, "")

		'Set up an empty list
		Dim returnValue As New List(Of NewsSource)

		' The nested Try blocks give connection, command and read failures their own ReportError
		' messages. Whatever was added before a failure is still returned.
		Try

			' @formatter:off
			Const selectSql As String = "SELECT [Reference] " & _
										"FROM [Sources] " & _
										"WHERE Reference > 0"
			' @formatter:on

			Using newDbConnection As SqlConnection = Await GetNewDbConnectionAsync()
				Try

					Using cmd As SqlCommand = New SqlCommand(selectSql, newDbConnection)

						Try

							Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

								' Each row triggers a full per-source load on a separate
								' connection while this reader stays open, so the cost grows with
								' the number of sources.
								While Await reader.ReadAsync()

									' read the News Source details
									Dim newsSource As NewsSource = Await ReadNewsSourceAsync(CInt(reader("Reference")), silentMode)
									' A Nothing result comes from a missing row or a reported
									' error. It is skipped, so the list holds only sources that
									' were fully built.
									If newsSource IsNot Nothing Then
										returnValue.Add(newsSource)
									End If
								End While
							End Using

						Catch ex As Exception
							ReportError("reading the News Source from the database", ex, silentMode)
						End Try
					End Using

				Catch ex As Exception
					ReportError("creating a SQL Command to read the News Source from the database", ex, silentMode)
				End Try
			End Using

		Catch ex As Exception
			ReportError("opening a connection to the database to read the News Source ", ex, silentMode)
		Finally
			ExitMethod2(debugThis, "")
		End Try

		' This is an empty list, not Nothing, when the table has no qualifying rows or the
		' connection fails.
		Return returnValue
	End Function

	Public Async Function ReadNewsSourceAsync(reference As Integer, silentMode As Boolean) As Task(Of NewsSource)
		Const debugThis As DebugMode = DebugMode.Verbose
		EnterMethod2(debugThis, $"Reference:{reference.ToString}")

		Dim returnValue As NewsSource = Nothing

		Try

			' @formatter:off
			Const selectSql As String = "SELECT * " & _
										"FROM [Sources] " & _
										"WHERE Reference=@Reference"
			' @formatter:on

			Using newDbConnection As SqlConnection = Await GetNewDbConnectionAsync()

				Try

					Using cmd As SqlCommand = New SqlCommand(selectSql, newDbConnection)

						cmd.Parameters.AddWithValue("@reference", reference)

						Try

							Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync

								' Only the first row matching the reference is used.
								Dim found As Boolean = Await reader.ReadAsync

								If found Then

									' Each column is read through SafeItem with a fallback value
									' supplied. The SourceName, CaptureRangeStart, CaptureRangeEnd
									' and LastStoryId columns map onto differently named
									' properties.
									Dim newsSource As New NewsSource With {
									.NewsDatabase = Me,
									.Reference = reader.SafeItem(Of Integer)(NameOf(.Reference), 0),
									.ConfigurationFile = reader.SafeItem(NameOf(.ConfigurationFile), ""),
									.Name = reader.SafeItem("SourceName", ""),
									.IsEnabled = reader.SafeItem(Of Boolean)(NameOf(.IsEnabled), True),
									.MediaRangeStartId = reader.SafeItem(Of Integer)("CaptureRangeStart", 9501),
									.MediaRangeEndId = reader.SafeItem(Of Integer)("CaptureRangeEnd", 9999),
									.LastCheckedDateUtc = reader.SafeItem(Of DateTime)(NameOf(.LastCheckedDateUtc), DateTime.MinValue),
									.LastSuccessfulImportDateUtc = reader.SafeItem(Of DateTime)(NameOf(.LastSuccessfulImportDateUtc), DateTime.MinValue),
									.LastSuccessfulImportStoryId = reader.SafeItem(Of Integer)("LastStoryId", 0),
									.LastModifiedDateUtc = reader.SafeItem(Of DateTime)(NameOf(.LastModifiedDateUtc), DateTime.MinValue)
								}

									' read the source configuration
									Dim newsSourceConfig As New NewsSourceConfiguration With {
									.NewsSource = newsSource
								}
									' load the configuration if it has been saved previously
									Dim sourceDirectory As String = IO.Path.Combine(FileLocations.News, "Sources", newsSource.ConfigurationFile)
									' When no saved file exists, the source keeps a configuration
									' whose only set property is its back-reference to the source.
									If CheckFileExists(sourceDirectory) Then
										newsSourceConfig.Read(sourceDirectory)
									End If

									' Attach the configuration to the News Source
									newsSource.Configuration = newsSourceConfig

									Dim msg As String = $"Returning: '{newsSource.ToString}'"
									Append(msg, debugThis, DebugIndent.None)

									' all done
									returnValue = newsSource
								Else
									Dim msg As String = $"failed: No News Source Info found for reference {reference}"
									Append(msg, debugThis, DebugIndent.None)
								End If

							End Using

						Catch ex As Exception
							ReportError("reading the News Source from the database", ex, silentMode)
						End Try
					End Using

					' Now that we have the Config Source, read the Twitter/Rss Feeds (if appropriate)
					If returnValue IsNot Nothing Then
						' This runs after the reader and command are disposed but on the same open
						' connection. Only the RssFeed text type gets feeds loaded.
						Select Case returnValue.Configuration.TextConfigurationType
							Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed

								' initialise the Twitter/RSS Feeds
								Dim newsFeeds As List(Of TwitterRssInfo) = Await ReadTwitterRssFeedsAsync(TwitterRssInfo.FeedTypeEnum.Rss, returnValue.Reference, True)
								' TryCast leaves the feeds unset when the text configuration is
								' not a TextSourceRss.
								Dim textConfig As TextSourceRss = TryCast(returnValue.Configuration.TextConfiguration, TextSourceRss)
								If textConfig IsNot Nothing Then
									textConfig.RssFeeds = newsFeeds
								End If

						End Select
					End If

				Catch ex As Exception
					' returnValue is assigned before feeds load. An exception while loading feeds
					' is reported here, and the source is still returned, just without its feeds.
					ReportError("creating a SQL Command to read the News Source from the database", ex, silentMode)
				End Try

			End Using

		Catch ex As Exception
			ReportError("opening a connection to the database to read the News Source ", ex, silentMode)
		Finally
			ExitMethod2(debugThis, "")
		End Try

		' This is Nothing when no row matched or an error occurred before the source was assigned.
		Return returnValue
	End Function

#End Region

End Class
End Namespace
