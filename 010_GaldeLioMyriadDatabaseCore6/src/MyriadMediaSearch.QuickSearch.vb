' Adds two database lookups to the partial MyriadMedia class. The first lists the distinct
' non-empty values of one column of a table, optionally filtered by a substring. The second is a
' quick media search: it turns a QuickSearchMediaParams into a SearchMediaParams, resolves named
' attributes to numbers, runs SearchMediaAsync and flattens each returned item into a
' QuickSearchMediaResultItem. Identifiers are bracket-quoted by QuoteSqlIdentifier before going
' into SQL text, while the filter value goes through a parameter. Both public methods log entry
' and exit through ___BRDebug.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Partial Public Class MyriadMedia
	Implements IMedia


	''' <summary>
	''' Builds SELECT DISTINCT with an optional LIKE filter and ORDER BY, then reads column 0 into
	''' the list. Errors inside the command or reader are swallowed, so the caller gets whatever
	''' rows were read so far. Nothing is returned only when the outer Try fails, for example while
	''' opening the connection.
	''' </summary>
	Public Async Function ReadSingleStringListAsync(column As String, table As String, Optional containsString As String = "") As Task(Of List(Of String))
		___BRDebug.EnterMethod2()
		Dim result As New List(Of String)
		Try
			Using connection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
				Try
					Using command As New SqlCommand

						command.Connection = connection
						Dim sql = "SELECT DISTINCT {0} FROM {1}"
						' Nothing also compares equal to "" here, so both skip the filter. "rock"
						' becomes the parameter value "%rock%"; any % or _ inside containsString
						' still acts as a LIKE wildcard.
						If containsString > "" Then
							sql &= " WHERE {0} LIKE @Contains"
							command.Parameters.Add("@Contains", SqlDbType.NVarChar).Value = "%" & containsString & "%"
						End If
						sql &= " ORDER BY {0}"
						' The {0} placeholders appended for WHERE and ORDER BY are filled here
						' too. Column "Title" with table "dbo.Media" gives SELECT DISTINCT [Title]
						' FROM [dbo].[Media] WHERE [Title] LIKE @Contains ORDER BY [Title].
						sql = String.Format(sql, QuoteSqlIdentifier(column), QuoteSqlIdentifier(table))
						command.CommandText = sql

						Dim Reader As SqlDataReader
						Try
							Reader = Await command.ExecuteReaderAsync
							While Reader.Read
								Dim dbValue As String = SafeItem(Reader, 0, "")
								' Empty values are dropped, so the list can be shorter than the
								' number of distinct rows.
								If dbValue > "" Then result.Add(dbValue)
							End While
						Catch ex As Exception
						End Try
					End Using
				Catch ex As Exception
				End Try
			End Using
			Return result
		Catch ex As Exception
			Return Nothing
		Finally
			___BRDebug.ExitMethod2()
		End Try
	End Function

	''' <summary>
	''' Quotes each dot-separated part on its own. A part that is already bracketed is unwrapped and
	''' unescaped first, so it is not quoted twice. "dbo.[My]]Table]" becomes "[dbo].[My]]Table]". A
	''' null or empty name is returned unchanged.
	''' </summary>
	Private Shared Function QuoteSqlIdentifier(name As String) As String
		If String.IsNullOrEmpty(name) Then Return name
		Return String.Join(".", name.Split("."c).Select(Function(p)
															Dim part As String = p.Trim()
															If part.Length >= 2 AndAlso part.StartsWith("[") AndAlso part.EndsWith("]") Then
																part = part.Substring(1, part.Length - 2).Replace("]]", "]")
															End If
															Return "[" & part.Replace("]", "]]") & "]"
														End Function))
	End Function

	''' <summary>
	''' Parameter errors return a QuickSearchResults with a fail message before the search runs.
	''' Only the SearchMediaAsync call and result mapping sit inside the Try.
	''' </summary>
	Public Async Function QuickSearchMediaAsync(stationId As Integer, params As QuickSearchMediaParams) As Task(Of QuickSearchResults)
		Const MethodName = "QuickSearchMediaAsync"
		___BRDebug.EnterMethod2()

		If params Is Nothing Then
			___BRDebug.ExitMethod2(, "no params")
			Return New QuickSearchResults("Invalid parameters")
		End If

		'Build the parameters
		Dim stationAttributesId = _MyriadDatabase.GetStationAttributesId(stationId)

		'Items from media attributes or item attributes. Remember to add 8192 additionalInfo to add in the item attributes - this will be quicker and more efficient
		Dim searchParams = New SearchMediaParams With {
			.StationId = stationId,
			.AttributesStationId = stationAttributesId,
			.SilentMode = True
		}
		' Non-empty SearchText selects basic mode, which searches the title, artist, album and
		' description fields. Otherwise advanced mode matches only the fields supplied. The item
		' type is forced through ForceItemTypes in basic mode and through UseItemType in advanced
		' mode.
		If params.SearchText > "" Then
			'simple search
			searchParams.AdvancedMode = False
			searchParams.BasicSearchText = params.SearchText
			searchParams.SearchAlbumTitle = True
			searchParams.SearchTitles = True
			searchParams.SearchArtists = True
			searchParams.SearchItemDescription = True
			If params.ItemType.HasValue Then
				searchParams.ForceItemTypes = New List(Of MediaItemTypes)
				searchParams.ForceItemTypes.Add(params.ItemType)
			End If
		Else
			searchParams.AdvancedMode = True
			If params.ItemTitle > "" Then
				searchParams.SearchItemTitle = True
				searchParams.ItemTitle = params.ItemTitle
			End If
			If params.ArtistName > "" Then
				searchParams.SearchArtistName = True
				searchParams.ArtistName = params.ArtistName
			End If
			If params.AlbumTitle > "" Then
				searchParams.SearchAlbumTitle = True
				searchParams.AlbumTitle = params.AlbumTitle
			End If
			If params.ItemType.HasValue Then
				searchParams.UseItemType = True
				searchParams.ItemType = params.ItemType
			End If
		End If
		If params.IncludeNonSchedulableItems Then
			searchParams.BypassDateHourRestrictions = True
			searchParams.UseSchedulingInhibited = False
		Else
			' Writes the default back into the caller's params object, so a missing date becomes
			' the current UTC time on that object too.
			If Not params.SchedulableAtDateTimeUtc.HasValue Then params.SchedulableAtDateTimeUtc = Date.UtcNow
			searchParams.DateHourRestrictionsDateUtc = params.SchedulableAtDateTimeUtc.Value
			searchParams.UseSchedulingInhibited = True
			searchParams.SchedulingInhibited = False
		End If

		'Check for needing to do attributes
		If params.ItemType.HasValue Then
			If HasItems(params.MustHaveAttributes) Then
				'Check for needing to do attributes
				For Each reqAttrib In params.MustHaveAttributes
					' AttributeNumber 0 means "look it up by name". A found number is stored back
					' on the caller's attribute object. The first name that fails to resolve ends
					' the whole search with a FailMessage.
					If reqAttrib.AttributeNumber = 0 Then
						If reqAttrib.AttributeName > "" Then
							Dim attrib = _MyriadDatabase.FindAttributeByDescription(reqAttrib.AttributeName, stationAttributesId, params.ItemType, reqAttrib.AttributeType, False)
							If attrib IsNot Nothing Then
								reqAttrib.AttributeNumber = attrib.AttributeNumber
							Else
								Dim reportErr As String = $"MustHaveAttribute '{reqAttrib.AttributeName}' not found for item type {params.ItemType}"
								___BRDebug.ExitMethod2(, reportErr)
								Return New QuickSearchResults With {
									.FailMessage = reportErr
								}
							End If
						Else
							Dim reportErr As String = "MustHaveAttributes must have either a number or a name property set"
							___BRDebug.ExitMethod2(, reportErr)
							Return New QuickSearchResults With {
								.FailMessage = reportErr
							}
						End If
					End If
				Next

				' Only the All mode maps to AND_All; any other value becomes OR_Some.
				searchParams.RequiredAttributesMode = If(params.MustHaveAttributeMode = QuickSearchMediaParams.MustHaveAttributeModeEnum.All, SearchMediaParams.RequiredModeEnum.AND_All, SearchMediaParams.RequiredModeEnum.OR_Some)
				searchParams.RequiredAttributes = New ObservableCollection(Of ItemAttribute)(params.MustHaveAttributes.Select(Function(a)
																								Return New ItemAttribute(stationAttributesId, a.AttributeType, 0, a.AttributeNumber)
																							End Function).ToList)
			End If
			' Excluded attributes are resolved here but not passed to SearchMediaAsync. They are
			' applied to the returned items further down.
			If HasItems(params.MustNotHaveAttributes) Then
				'Check for needing to do attributes
				For Each excludeAttrib In params.MustNotHaveAttributes
					If excludeAttrib.AttributeNumber = 0 Then
						If excludeAttrib.AttributeName > "" Then
							Dim attrib = _MyriadDatabase.FindAttributeByDescription(excludeAttrib.AttributeName, stationAttributesId, params.ItemType, excludeAttrib.AttributeType, False)
							If attrib IsNot Nothing Then
								excludeAttrib.AttributeNumber = attrib.AttributeNumber
							Else
								Dim reportErr As String = $"MustNotHaveAttributes '{excludeAttrib.AttributeName}' not found for item type {params.ItemType}"
								___BRDebug.ExitMethod2(, reportErr)
								Return New QuickSearchResults With {
									.FailMessage = reportErr
								}
							End If
						Else
							Dim reportErr As String = "MustNotHaveAttributes must have either a number or a name property set"
							___BRDebug.ExitMethod2(, reportErr)
							Return New QuickSearchResults With {
								.FailMessage = reportErr
							}
						End If
					End If
				Next
			End If

		End If

		' A missing Limit, or one of zero or less, leaves LimitNumberOfResults at its default.
		' OffSet is passed through whatever its value.
		If params.Limit.HasValue AndAlso params.Limit.Value > 0 Then searchParams.LimitNumberOfResults = params.Limit.Value
		If params.OffSet.HasValue Then searchParams.OffSet = params.OffSet

		' The Or keeps any AdditionalInfo flags already set and adds IncludeCoreAttributes.
		searchParams.AdditionalInfo = searchParams.AdditionalInfo Or MediaItemAdditionalInfoEnum.IncludeCoreAttributes

		Try
			Dim searchResult As IMedia.SearchMediaResults = Await SearchMediaAsync(searchParams)
			If searchResult Is Nothing Then
				Return New QuickSearchResults("Error searching media")
			Else
				If searchResult.FailMessage > "" Then
					Return New QuickSearchResults(searchResult)
				Else
					Dim result As New QuickSearchResults With {
						.Results = New List(Of QuickSearchMediaResultItem)
					}
					result.Offset = params.OffSet
					result.Limit = params.Limit
					' HasMore depends only on the search reporting a limit, not on how many items
					' came back.
					If searchResult.NumberOfResultsLimitedTo > 0 Then
						result.HasMore = True
					End If
					For Each mi In searchResult.Items
						' Excluded items are dropped after the limit and offset are applied. If
						' MustNotHaveAttributes holds number 5 and an item carries attributes 2
						' and 5, that item is skipped and ExcludedItemsCount rises by one. Results
						' can therefore hold fewer items than Limit.
						If HasItems(params.MustNotHaveAttributes) AndAlso HasItems(mi.ItemAttributes) AndAlso mi.ItemAttributes.Any(Function(a) params.MustNotHaveAttributes.Any(Function(br) br.AttributeNumber = a.AttributeNumber)) Then
							result.ExcludedItemsCount += 1
							Continue For
						End If
						' DisplayAs takes priority over ItemTitle, and Duration comes from the
						' Extro start. A missing modified time becomes Date.MinValue rather than
						' Nothing.
						Dim resultItem As New QuickSearchMediaResultItem With {
							.MediaId = mi.MediaId,
							.Guid = mi.Guid,
							.ExternalReference = mi.ExternalReference,
							.ItemTitle = If(mi.DisplayAs > "", mi.DisplayAs, mi.ItemTitle),
							.AlbumTitle = If(mi.AlbumTitle > "", mi.AlbumTitle, Nothing),
							.FirstReleaseYear = mi.FirstReleaseYear,
							.Duration = mi.Extro.Start,
							.ItemType = mi.ItemType,
							.FirstCategoryName = If(mi.IngestCategoryName > "", mi.IngestCategoryName, Nothing),
							.LastModifiedDateTimeUtc = If(mi.LastModifiedDateTime.HasValue, mi.LastModifiedDateTime.Value.ToUniversalTime, Date.MinValue)
						}
						' A non-empty DisplayBy becomes the single artist entry. Otherwise the
						' artist names are used, and with neither, Artists is left unset.
						If mi.DisplayBy > "" Then
							resultItem.Artists = New List(Of String) From {mi.DisplayBy}
						ElseIf HasItems(mi.Artists) Then
							resultItem.Artists = mi.Artists.Select(Function(a) a.ArtistName).ToList
						End If
						result.Results.Add(resultItem)
					Next
					Return result
				End If
			End If

		Catch ex As Exception
			Const UserMessage = "reading the quick search results from the Myriad Database"
			' The exception is turned into a message by ReportError and returned together with the
			' exception.
			Dim vb6FailMessage As String = ___BRDebug.ReportError(UserMessage, ex, True, False)
			Return New QuickSearchResults(vb6FailMessage, ex)
		Finally
			' Covers every path through the Try. The early returns above it log their own exit
			' before returning.
			___BRDebug.ExitMethod2()
		End Try
	End Function

End Class
