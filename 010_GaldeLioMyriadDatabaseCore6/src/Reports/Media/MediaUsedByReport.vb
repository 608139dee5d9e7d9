' Builds a report listing every media item that refers to a given media item, either as a
' related-item list member or through one of its start, intro, hook, extro, end or bound-item
' media links. The report work runs two SQL queries one after the other, each on its own new
' connection. Each returned row becomes one result item appended to the shared results list. Both
' `Media` and `MediaId` must be set before the report runs, because `Media` supplies the database
' used to open the connections.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.UI
Imports System.Threading

Namespace Reports.Media
Public Class MediaUsedByReport
	Inherits ReportBase
	Public Media As MyriadMedia
	Public MediaId As Integer
	''' <summary>
	''' Nothing in this class assigns this field, so the report always states that it does not use
	''' run dates.
	''' </summary>
	Private _UsesRunDates As Boolean = False
	Public Overrides ReadOnly Property UsesRunDates As Boolean
		Get
			Return _UsesRunDates
		End Get
	End Property
	''' <summary>
	''' Stays -1 because this class never assigns a station.
	''' </summary>
	Private _StationId As Integer = -1
	''' <summary>
	''' Return the StationId being reported on, or -1 if multiple or not relevant
	''' </summary>
	Public Overrides ReadOnly Property StationId As Integer
		Get
			Return _StationId
		End Get
	End Property
	''' <summary>
	''' One report row: the searched media id, the referring media's id and title, and a localized
	''' reason for the reference.
	''' </summary>
	Public Class MediaUsedByReportItem
		Inherits ReportItem
		Public Property SourceMediaId As Integer
		Public Property InUseByMediaId As Integer
		Public Property InUseByMediaItemTitle As String
		Public Property InUseReason As String
	End Class

	Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct as CancellationToken) As Task(Of Boolean)
		Const DM As DebugMode = DebugMode.Functions
		EnterMethod2(DM, $"MediaId: {MediaId}")
		' Zero and negative ids end the report before any database access and add no items.
		If MediaId <= 0 Then
			ExitMethod2(DM, "Invalid mediaID")
			Return False
		End If

		Try
			' The first query finds `MediaInfos` rows of the `RelatedItem` type whose `Value` is
			' the searched id. The outer joins keep such rows even when the owning `Media` or
			' title row is missing. In that case `SafeItem` falls back to 0 and an empty title.
			Dim CommandText As String = "SELECT        MediaInfos.Value, MediaInfos.MediaId, Media.ContentType, ItemTitles.ItemTitle
FROM            MediaInfos LEFT OUTER JOIN
                         Media ON MediaInfos.MediaId = Media.MediaId LEFT OUTER JOIN
                         ItemTitles ON Media.ItemTitleId = ItemTitles.ItemTitleId
WHERE        (MediaInfos.Value = @MediaId) AND (MediaInfos.InfoType = @InfoType)
ORDER BY MediaInfos.MediaId"
			Try
				Using Conn As SqlConnection = Await Media.MyriadDatabase.GetNewDbConnectionAsync(False)
					Using Cmd As New SqlCommand(CommandText, Conn)
						Cmd.Parameters.AddWithValue("@MediaId", MediaId)
						Cmd.Parameters.AddWithValue("@InfoType", CInt(MediaItemInfo.InfoTypeEnum.RelatedItem))
						Using R As SqlDataReader = Await Cmd.ExecuteReaderAsync()
							While Await R.ReadAsync()
								Dim RI As New MediaUsedByReportItem With {.SourceMediaId = Me.MediaId,
													.InUseByMediaId = SafeItem(R, "MediaId", 0),
													.InUseByMediaItemTitle = SafeItem(R, "ItemTitle", "")}
								' A missing content type falls back to `SeparatorNone`. Its enum
								' description is inserted into the "member of list" resource text.
								Dim ContentType As MediaContentTypesEnum = SafeItem(R, "ContentType", MediaContentTypesEnum.SeparatorNone)
								RI.InUseReason = String.Format(My.Resources.DatabaseResources.MemberOf0ListText, ContentType.EnumDescription)
								results.Add(RI)
							End While
						End Using
					End Using
				End Using
			Catch ex As Exception
				' Items already added by this query stay in results, and the second query never
				' runs.
				ReportError($"reading the list of media items that have {MediaId} as a List member", ex, SilentMode, True)
				Return False
			End Try

			'Find the Start and "other" MEDIA ids
			CommandText = "SELECT        Media.MediaId, Media.MediaStartMediaId, Media.IntroStartMediaId, Media.IntroMiddleMediaId, Media.IntroEndMediaId, Media.HookStartMediaId, Media.HookEndMediaId, Media.ExtroStartMediaId, Media.MediaEndMediaId, 
                         Media.BoundItemMediaId, ItemTitles.ItemTitle
FROM            Media INNER JOIN
                         ItemTitles ON Media.ItemTitleId = ItemTitles.ItemTitleId
WHERE MediaStartMediaId=@MediaId 
or IntroStartMediaId=@MediaId or IntroMiddleMediaId=@MediaId or IntroEndMediaId=@MediaId
OR HookStartMediaId=@MediaId or HookEndMediaId=@MediaId
or ExtroStartMediaId=@MediaId or MediaEndMediaId=@MediaId
or BoundItemMediaId=@MediaId
ORDER BY MediaId"
			' The second query uses an inner join, so media rows without a matching `ItemTitles`
			' row are not reported here.
			Try
				Using Conn As SqlConnection = Await Media.MyriadDatabase.GetNewDbConnectionAsync(False)
					Using Cmd As New SqlCommand(CommandText, Conn)
						' One parameter is compared against all nine link columns, so each
						' referring media row is returned once however many of its links point at
						' the id.
						Cmd.Parameters.AddWithValue("@MediaId", MediaId)
						Using R As SqlDataReader = Await Cmd.ExecuteReaderAsync()
							While Await R.ReadAsync()

								Dim RI As New MediaUsedByReportItem With {.SourceMediaId = Me.MediaId,
													.InUseByMediaId = GaldeLio.Common6.DatabaseMethods.SafeItem(Of Integer)(R, "MediaId", 0),
													.InUseByMediaItemTitle = SafeItem(R, "ItemTitle", "")}
								' When several links on one row match, only the first match in
								' this order is reported. For example, a row whose intro start and
								' hook end are both the searched id gets the intro-start reason.
								If SafeItem(R, "MediaStartMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtOverallStartPositionText
								ElseIf SafeItem(R, "IntroStartMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtIntroStartPositionText
								ElseIf SafeItem(R, "IntroMiddleMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtIntroMidPositionText
								ElseIf SafeItem(R, "IntroEndMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtIntroEndPositionText
								ElseIf SafeItem(R, "HookStartMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtHookStartPositionText
								ElseIf SafeItem(R, "HookEndMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtHookEndPositionText
								ElseIf SafeItem(R, "ExtroStartMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtExtroPositionText
								ElseIf SafeItem(R, "MediaEndMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredAtOverallEndPositionText
								ElseIf SafeItem(R, "BoundItemMediaId", 0) = MediaId Then
									RI.InUseReason = My.Resources.MediaResources.TriggeredByBeingItsBoundItemText
								End If
								results.Add(RI)
							End While
						End Using
					End Using
				End Using
			Catch ex As Exception
				ReportError(String.Format(My.Resources.MediaResources.ReadingListMediaItemsThatHave0AsListMemberText, MediaId), ex, SilentMode, True)
				Return False
			End Try
			' Reached only when both queries completed, so results then holds every row from both.
			Return True
		Catch ex As Exception
			' Catches failures outside the two inner blocks, such as resource formatting or a
			' missing `Media` object.
			ReportError(String.Format(My.Resources.MediaResources.ReadingListMediaItemsThatAreConnectedWithMediaId0Text, MediaId), ex, SilentMode, True)
			Return False
		Finally
			' Runs on every path past the guard, including the early returns inside the inner
			' catches.
			ExitMethod2(DM)
		End Try
	End Function
End Class

End Namespace
