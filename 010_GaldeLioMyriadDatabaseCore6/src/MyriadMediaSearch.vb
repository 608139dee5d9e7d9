' Runs a media search against the database by composing one SQL SELECT from a SearchMediaParams
' object, executing it, and turning each returned row into a MediaItem. The method first
' normalises the parameters (station, media id range, years and which extra info to load), then
' builds the column list, the joins, the shared WHERE terms, either the basic or the advanced
' filter set, and finally the year, custom field, ordering and paging clauses. SQL parameters are
' collected in one list as the text grows and attached to the command just before it runs. Rows
' can be dropped again on the client by the missing-media or timing checks. The result is trimmed
' to the requested limit, carries a flag when more rows existed, has a null item list on
' cancellation and carries a message and exception on failure.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.DeclarationsGeneralMedia
Imports GaldeLio.Common6.DeclarationsMediaTypes
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.IlmClient
Imports GaldeLio.Licensing6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.DancingPlaceholder
Imports GaldeLio.MyriadDatabaseCore6.Media.Download.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.Media.ListenerRequests
Imports GaldeLio.MyriadDatabaseCore6.Media.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Common6.ModGeneral


Partial Public Class MyriadMedia
    Implements IMedia

#Region "Search"

    ''' <summary>
    ''' Returns a results object in every path rather than throwing: a fail message when no
    ''' parameters are given, Items set to Nothing when the search is cancelled, an error message
    ''' with the exception on failure, and otherwise the matching items in media id order or in
    ''' most-rested order.
    ''' </summary>
    Public Async Function SearchMediaAsync(params As SearchMediaParams) As Task(Of IMedia.SearchMediaResults) Implements IMedia.SearchMediaAsync
        BRDebug.EnterMethod()
        ' A null parameter object ends the search at once, before any connection is opened, with
        ' only FailMessage filled in.
        If params Is Nothing Then
            BRDebug.Append("SearchMedia aborted As no Params")
            BRDebug.ExitMethod()
            Return New IMedia.SearchMediaResults With {
                .FailMessage = My.Resources.DatabaseResources.NoSearchParametersProvidedText
            }
        End If

        ' Both names refer to the same SearchMediaParams object, so the defaults written below
        ' (StationId, LastYear, AdditionalInfo, OffSet) also change the object the caller passed
        ' in.
        Dim searchParams As SearchMediaParams = params

        ' default params options
        If searchParams.StationId = 0 AndAlso searchParams.AttributesStationId > 0 Then
            ' A search with no station of its own borrows the attributes station, so the
            ' @StationId parameter added further down is not left at zero when an attributes
            ' station is known.
            searchParams.StationId = searchParams.AttributesStationId
        End If

        BRDebug.Append($"Params: {params.ToString()}")

        Dim searchHasCopyrights As Boolean = False

        ' The id range starts as the whole table, from 1 up to the database's highest media id,
        ' and is narrowed by an override or by the advanced range fields.
        Dim firstMediaId As Integer = 1
        Dim lastMediaId As Integer = CInt(_MyriadDatabase.MaxMediaId)
        ' An override id above zero takes priority over the advanced range; the advanced value is
        ' used only when advanced id searching is on and the id passes IsMediaIdValid.
        If searchParams.OverrideFirstMediaId > 0 Then
            firstMediaId = searchParams.OverrideFirstMediaId
        ElseIf params.SearchMediaIdAdvanced AndAlso IsMediaIdValid(searchParams.FirstMediaIdAdvanced) Then
            firstMediaId = searchParams.FirstMediaIdAdvanced
        End If
        ' Whatever was chosen is checked again, so an invalid first id falls back to 1 and an
        ' invalid last id falls back to the highest media id, keeping the BETWEEN-style range in
        ' the WHERE clause populated.
        If Not IsMediaIdValid(firstMediaId) Then firstMediaId = 1
        If searchParams.OverrideLastMediaId > 0 Then
            lastMediaId = searchParams.OverrideLastMediaId
        ElseIf params.SearchMediaIdAdvanced AndAlso IsMediaIdValid(searchParams.LastMediaIdAdvanced) Then
            lastMediaId = searchParams.LastMediaIdAdvanced
        End If
        If Not IsMediaIdValid(lastMediaId) Then lastMediaId = CInt(_MyriadDatabase.MaxMediaId)

        ' Keeps the year range ordered: with FirstYear 2005 and LastYear 1990 the range becomes
        ' 2005 to 2005, so the BETWEEN test added later can still match.
        If searchParams.FirstYear > searchParams.LastYear Then searchParams.LastYear = searchParams.FirstYear

        ' When the database settings ask for album titles to be more visible, album info is loaded
        ' even if the caller did not request it.
        If Not params.AdditionalInfo.HasFlag(MediaItemAdditionalInfoEnum.AlbumInfo) AndAlso _MyriadDatabase.DatabaseSettings.Media.EnhanceAlbumTitleVisibility Then
            params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.AlbumInfo
        End If

        Dim results As New MediaItems

        ' Set whenever a WHERE term will refer to MediaScheduling columns; it decides below
        ' whether the MediaScheduling join is added, and those terms would fail without it.
        Dim ExtendSchedulingAttributes As Boolean = False

        Dim attributesStationId As Integer

        Try

            Using con = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim command As SqlCommand
                Dim reader As SqlDataReader

                Dim selectSql As StringBuilder

                ' Collects every parameter the dynamic SQL refers to, apart from the fixed id
                ' range, status, limit and offset values, which are added directly to the command
                ' when it is built.
                Dim sqlParams As New List(Of SqlParameter)

                ' DISTINCT removes the duplicates that the artist and attribute joins produce,
                ' since a media item with two artists or several matching attribute rows would
                ' otherwise appear more than once.
                selectSql = New StringBuilder("SELECT DISTINCT ")
                ' Reads one row more than the limit so the caller can tell that results were cut
                ' off; with a limit of 50, up to 51 rows come back, 50 are returned and
                ' NumberOfResultsLimitedTo is set. When an offset is given, the row cap moves to
                ' the OFFSET/FETCH clause instead.
                If searchParams.LimitNumberOfResults > 0 AndAlso searchParams.OffSet Is Nothing Then
                    selectSql.AppendFormat(" TOP (@LimitNumberOfResults+1) ")
                End If

                ' In advanced mode the chosen filters decide which extra info must be loaded, so
                ' that the columns the later WHERE terms and the caller rely on are part of the
                ' select.
                If searchParams.AdvancedMode Then
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRTitle
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRPerformer
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRRecordingNo
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRLabel
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRComposer
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRLyricist
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRPublisher
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRPromoter
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRAddress
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRISRC
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRPRS
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRLicense
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRTotalDuration
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRMusicDuration
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRCustom1
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRCustom2
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRCustom3
                    searchHasCopyrights = searchHasCopyrights Or searchParams.UseCRCustom4

                    If searchHasCopyrights Then params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.CopyrightInfo

                    If searchParams.SearchNotesAdvanced Then
                        params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.NotesInfo
                    Else
                        ' Advanced searches that do not search notes remove NotesInfo even if the
                        ' caller asked for it, so notes are loaded only when they are being
                        ' searched.
                        params.AdditionalInfo = params.AdditionalInfo And Not MediaItemAdditionalInfoEnum.NotesInfo
                    End If

                    If searchParams.UseDeleteDate Then
                        params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.DeleteDateInfo
                    End If

                    If searchParams.BasicSearchAlbumTitle Or searchParams.SearchAlbumTitle Then
                        params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.AlbumInfo
                    End If

                    ' Scheduling-inhibited and hour-restriction filters read MediaScheduling
                    ' columns, so they require the scheduling join.
                    If searchParams.UseSchedulingInhibited Then ExtendSchedulingAttributes = True
                    If searchParams.UseHourRestrictions Then ExtendSchedulingAttributes = True

                End If

                ' Unless date and hour restrictions are bypassed, the WHERE clause tests
                ' MediaScheduling hour masks, so the join is needed in both basic and advanced
                ' mode.
                If Not searchParams.BypassDateHourRestrictions Then ExtendSchedulingAttributes = True
                ExtendSchedulingAttributes = ExtendSchedulingAttributes OrElse searchParams.UseHasItemFollowAttributes

                ' ToList makes a private copy, so the most-rested column added below extends only
                ' this query's select list and not the caller's AdditionalFields, which are passed
                ' unchanged when rows are read.
                Dim additionalFields = params.AdditionalFields.ToList

                If params.UseOrderByMostRested Then
                    ' The rest measure is read from the play log table of the chosen station,
                    ' whose name MyriadLog supplies for that station id.
                    Dim mostRestedTableName = MyriadLog.GetLogTableName(params.OrderByMostRestedStationID)
                    ' For each media item this takes the smallest gap in minutes, in either
                    ' direction, between @SeparationDateTime and any logged start of the item
                    ' whose ItemStatus is 2; a log row with no estimated start is compared against
                    ' a fixed fallback timestamp instead.
                    Dim mostRestedSql = $"(SELECT MIN(ABS(DATEDIFF(minute, @SeparationDateTime, ISNULL([{mostRestedTableName}].EstimatedStartDateUtc, '2000-01-01 00:00:00')))) {vbCrLf}{vbTab}{vbTab}FROM [{mostRestedTableName}] WHERE [{mostRestedTableName}].MediaId=Media.MediaId  AND [{mostRestedTableName}].ItemStatus={2} )"
                    ' Items with no matching log rows get the largest Int32 value, so when sorting
                    ' by SepMins descending they come first; for example an item last logged 30
                    ' minutes away sorts after one logged 300 minutes away, and both come after a
                    ' never-logged item.
                    mostRestedSql = $"COALESCE({mostRestedSql},2147483647) as SepMins"
                    additionalFields.Add(mostRestedSql)
                    sqlParams.Add(New SqlParameter("@SeparationDateTime", SqlDbType.DateTime) With {.Value = params.OrderByMostRestedFromDateTimeUtc})
                End If

                ' Check Other selection options

                If params.BasicSearchAlbumTitle Or searchParams.SearchAlbumTitle Then
                    ' Album searching in either mode needs album data loaded, so the flag is set
                    ' before the select list is written.
                    params.AdditionalInfo = params.AdditionalInfo Or MediaItemAdditionalInfoEnum.AlbumInfo
                End If

                ' AdditionalInfo is final by this point and is passed here together with the extra
                ' info and fields, so every change to the flags above must happen before this
                ' call.
                AddReadMediaSelectSQL(selectSql, params.AdditionalInfo, params.ExtraInfo, additionalFields, params)
                With selectSql
                    ' The nested join keeps media items that have no artists, while pairing each
                    ' item with every linked artist, so artist names can be searched directly.
                    .Append("LEFT OUTER JOIN Artists INNER JOIN MediaArtists On Artists.ArtistId = MediaArtists.ArtistId On MediaArtists.MediaId=Media.MediaId")

                    Dim addAttributes As Boolean = False

                    ' MediaAttributes is joined only when attribute filters or the throw-depth
                    ' filter will use it; AlternativeAttributes may be Nothing, in which case the
                    ' null-conditional Any counts as no attributes.
                    If params.RequiredAttributes.Any() Then addAttributes = True
                    If params.AlternativeAttributes?.Any() Then addAttributes = True
                    If Not addAttributes Then addAttributes = params.UseHasThrowDepth

                    If addAttributes Then
                        ' The join is limited to rows for the attributes station, so attribute
                        ' data of other stations cannot match here.
                        .Append(" LEFT OUTER JOIN MediaAttributes On Media.MediaId=MediaAttributes.MediaId AND (MediaAttributes.StationId=@attributesStationId) ")
                    End If

                    If ExtendSchedulingAttributes Then
                        ' Only scheduling rows of the attributes station with SchedulingItemType 1
                        ' are joined; as an outer join it leaves columns null for items without
                        ' such a row, which the NULL checks below accept.
                        Dim linkSQL As String = " LEFT OUTER JOIN MediaScheduling ON Media.MediaId = MediaScheduling.MediaId AND ((MediaScheduling.StationId=@attributesStationId) "
                        linkSQL += " AND (MediaScheduling.SchedulingItemType = " & 1 & ")"
                        linkSQL += ")"
                        .Append(linkSQL)
                    End If

                    attributesStationId = params.AttributesStationId

                    ' @StationId is always registered even though this method's text does not use
                    ' it, making it available to the SQL written by AddReadMediaSelectSQL.
                    sqlParams.Add(New SqlParameter("@StationId", SqlDbType.Int) With {.Value = params.StationId})
                    sqlParams.Add(New SqlParameter("@attributesStationId", SqlDbType.Int) With {.Value = attributesStationId})


                    .AppendLine("")
                    .AppendLine("")
                    ' Every search is limited to the resolved id range and drops rows whose
                    ' ItemStatus equals the @NotItemStatus value set on the command; a null status
                    ' is kept.
                    .Append(" WHERE Media.MediaId>=@FirstMedia And Media.MediaId <=@LastMedia AND (ItemStatus IS NULL OR ItemStatus<>@NotItemStatus)")


                    If Not searchParams.BypassDateHourRestrictions Then
                        ' The restriction moment is the supplied date when it is set and later
                        ' than the smallest SQL datetime, otherwise the current UTC time.
                        Dim restrictionsDateUtc = If(params.DateHourRestrictionsDateUtc.HasValue AndAlso params.DateHourRestrictionsDateUtc.Value > SqlDateTime.MinValue.Value, params.DateHourRestrictionsDateUtc.Value, Date.UtcNow)
                        ' Items are hidden outside their start and end window; an open start or
                        ' end (NULL) leaves that side unbounded.
                        .AppendLine(" AND (Media.StartDateUtc IS NULL OR Media.StartDateUtc <= @RestrictDateTime) AND (Media.EndDateUtc IS NULL OR Media.EndDateUtc >= @RestrictDateTime) ")
                        sqlParams.Add(New SqlParameter("@RestrictDateTime", SqlDbType.DateTime) With {.Value = restrictionsDateUtc})
                        ' Weekday with Monday as the first day gives 1 for Monday up to 7 for
                        ' Sunday, which picks the matching NumericIntValue1 to NumericIntValue7
                        ' column; the day and hour are taken in local time although the date
                        ' itself is UTC.
                        Dim restrictionsDayOfTheWeek = Weekday(restrictionsDateUtc.ToLocalTime, vbMonday)
                        ' Each day column holds a bit mask with one bit per local hour; for a
                        ' Wednesday at 14:xx the test becomes NumericIntValue3 & 16384 = 0, so the
                        ' item passes only when bit 14 is clear or the column is NULL.
                        Dim restrictionsHourNo As Double = Math.Pow(2, restrictionsDateUtc.ToLocalTime.Hour)
                        .AppendLine($" AND ((MediaScheduling.NumericIntValue{ToInvariantString(restrictionsDayOfTheWeek)} & {restrictionsHourNo} =0) OR (MediaScheduling.NumericIntValue{ToInvariantString(restrictionsDayOfTheWeek)} IS NULL)) ")
                    ElseIf searchParams.UseHourRestrictions Then
                        ' When date and hour restrictions are bypassed, an advanced hour filter
                        ' can still pick items that have any restricted hour (the seven masks sum
                        ' above zero) or items with none (sum zero or NULL).
                        If searchParams.IsHourRestricted Then
                            .AppendLine(" AND ((MediaScheduling.NumericIntValue1 + MediaScheduling.NumericIntValue2 + MediaScheduling.NumericIntValue3 + MediaScheduling.NumericIntValue4 + MediaScheduling.NumericIntValue5 + MediaScheduling.NumericIntValue6 + MediaScheduling.NumericIntValue7) > 0) ")
                        Else
                            .AppendLine(" AND ((MediaScheduling.NumericIntValue1 + MediaScheduling.NumericIntValue2 + MediaScheduling.NumericIntValue3 + MediaScheduling.NumericIntValue4 + MediaScheduling.NumericIntValue5 + MediaScheduling.NumericIntValue6 + MediaScheduling.NumericIntValue7 = 0) OR (MediaScheduling.NumericIntValue1 + MediaScheduling.NumericIntValue2 + MediaScheduling.NumericIntValue3 + MediaScheduling.NumericIntValue4 + MediaScheduling.NumericIntValue5 + MediaScheduling.NumericIntValue6 + MediaScheduling.NumericIntValue7 IS NULL))")
                        End If
                    End If

                    ' Each non-empty alternative set becomes one bracketed AND term whose members
                    ' are joined with OR, so an item must satisfy at least one attribute from
                    ' every set; Nothing or empty sets add nothing.
                    If params.AlternativeAttributes?.Any() Then
                        For Each attributeSet In params.AlternativeAttributes
                            If attributeSet IsNot Nothing AndAlso attributeSet.Any() Then
                                selectSql.AppendLine(" AND (")

                                ' If any attribute in the set is a presence test, every attribute
                                ' is written on its own: number 0 means the item has no attribute
                                ' of that type or has number 0, -1 means it has any attribute of
                                ' that type, and any other number means that exact attribute.
                                If attributeSet.Any(Function(at) at.IsPresence) Then
                                    For Each attribute In attributeSet
                                        Select Case CType(attribute, SimpleItemAttribute).AttributeNumber
                                            Case 0
                                                selectSql.Append(" ( ")
                                                selectSql.Append($" NOT EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)}) ")
                                                selectSql.Append($" OR EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)} And MediaAttributes.AttributeNumber={CType(attribute, SimpleItemAttribute).AttributeNumber})")
                                                selectSql.AppendLine(" ) ")
                                            Case -1
                                                selectSql.AppendLine($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)})")
                                            Case Else
                                                selectSql.AppendLine($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)} And MediaAttributes.AttributeNumber={CType(attribute, SimpleItemAttribute).AttributeNumber})")
                                        End Select
                                        If attribute IsNot attributeSet.Last Then selectSql.Append(" Or ")
                                    Next
                                Else
                                    ' Without presence tests the set is grouped by attribute type,
                                    ' giving one EXISTS with an IN list per type; a set holding
                                    ' type 3 numbers 5 and 7 plus type 4 number 2 becomes
                                    ' EXISTS(type 3 IN (5,7)) OR EXISTS(type 4 IN (2)). Each group
                                    ' uses the station id of its first member.
                                    Dim attributeTypeGroups = attributeSet.GroupBy(Function(at) at.AttributeType).ToList
                                    For Each attributeTypeGroup In attributeTypeGroups
                                        selectSql.Append($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attributeTypeGroup.First.StationId} AND MediaAttributes.AttributeType={CInt(CType(attributeTypeGroup.First, SimpleItemAttribute).AttributeType)} AND MediaAttributes.AttributeNumber IN ({String.Join(",", attributeTypeGroup.Select(Function(at) CType(at, SimpleItemAttribute).AttributeNumber).ToArray)}))")
                                        selectSql.AppendLine()
                                        If attributeTypeGroup IsNot attributeTypeGroups.Last Then selectSql.Append(" OR ")
                                    Next
                                End If

                                selectSql.AppendLine(") ")
                            End If
                        Next
                    End If

                    If params.RequiredAttributes.Any Then
                        ' A non-zero RequiredAttributesMode joins the required attribute terms
                        ' with OR, otherwise with AND; the whole list sits in one bracket added to
                        ' the WHERE clause with AND.
                        Dim divider = If(CInt(params.RequiredAttributesMode) <> 0, " Or ", " And ")
                        .AppendLine(" AND (")
                        ' Uses the same presence rules as the alternative sets (0, -1 and specific
                        ' numbers), but the terms are separated by the mode's divider instead of
                        ' always by OR.
                        If params.RequiredAttributes.Any(Function(at) at.IsPresence) Then
                            For Each attribute In params.RequiredAttributes
                                Select Case CType(attribute, SimpleItemAttribute).AttributeNumber
                                    Case 0
                                        selectSql.Append(" ( ")
                                        selectSql.Append($" NOT EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)}) ")
                                        selectSql.Append($" OR EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)} And MediaAttributes.AttributeNumber={CType(attribute, SimpleItemAttribute).AttributeNumber})")
                                        selectSql.AppendLine(" ) ")
                                    Case -1
                                        selectSql.AppendLine($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)})")
                                    Case Else
                                        selectSql.AppendLine($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attribute.StationId} AND MediaAttributes.AttributeType={CInt(CType(attribute, SimpleItemAttribute).AttributeType)} And MediaAttributes.AttributeNumber={CType(attribute, SimpleItemAttribute).AttributeNumber})")
                                End Select

                                If attribute IsNot params.RequiredAttributes.Last Then
                                    selectSql.Append(divider)
                                End If
                            Next
                        Else
                            ' Without presence tests the required attributes are grouped by type
                            ' into IN lists; in AND mode an item must then hold at least one
                            ' listed number of every type.
                            Dim attributeTypeGroups = params.RequiredAttributes.GroupBy(Function(at) at.AttributeType).ToList
                            For Each attributeTypeGroup In attributeTypeGroups
                                selectSql.AppendLine($" EXISTS (SELECT TOP 1 MediaId FROM MediaAttributes WHERE MediaId = Media.MediaId AND  MediaAttributes.StationId={attributeTypeGroup.First.StationId} AND MediaAttributes.AttributeType={CInt(CType(attributeTypeGroup.First, SimpleItemAttribute).AttributeType)} And MediaAttributes.AttributeNumber IN ({String.Join(",", attributeTypeGroup.Select(Function(at) CType(at, SimpleItemAttribute).AttributeNumber).ToArray)}))")
                                If attributeTypeGroup IsNot attributeTypeGroups.Last Then selectSql.Append(divider)
                            Next
                        End If

                        selectSql.AppendLine(") ")
                    End If

                End With

                Dim query As String
                Dim FirstUse As Boolean
                Dim Searchstring As String = ""

                If searchParams.AdvancedMode = False Then
                    ' Basic mode searches one free text across the enabled fields; a null or empty
                    ' text adds no text filter at all. The comparison with an empty string is true
                    ' only for non-empty text.
                    If searchParams.BasicSearchText > "" Then
                        Dim DoI As Double = 0
                        If searchParams.SearchMediaId = True Then
                            ' The text counts as a media id only when it parses as a number and
                            ' its invariant formatting equals the trimmed text, so "42" matches id
                            ' 42, while "042" or "4.0" do not.
                            If Double.TryParse(searchParams.BasicSearchText, DoI) AndAlso ToInvariantString(DoI) = searchParams.BasicSearchText.Trim Then
                                FirstUse = True
                                ' Each enabled field adds one OR term to Searchstring, and
                                ' FirstUse records that @SearchTextValue is referred to and must
                                ' be added as a parameter.
                                ConcatSQL(Searchstring, "Or", " (Media.MediaId=@SearchTextValue)")
                            End If
                        End If
                        If searchParams.SearchMediaId = True Then ConcatSQL(Searchstring, "Or", " (Media.ExternalReference Like @SearchText)")
                        If searchParams.SearchTitles = True Then ConcatSQL(Searchstring, "Or", " (ItemTitles.ItemTitle Like @SearchText)")
                        If searchParams.SearchTitles = True Then ConcatSQL(Searchstring, "Or", " (Media.DisplayAs Like @SearchText)")
                        If searchParams.SearchArtists = True Then ConcatSQL(Searchstring, "Or", " (Artists.ArtistName Like @SearchText)")
                        If searchParams.SearchArtists = True Then ConcatSQL(Searchstring, "Or", " (Media.DisplayBy Like @SearchText)")
                        If searchParams.SearchItemDescription = True Then ConcatSQL(Searchstring, "Or", " (Media.ItemDescription Like @SearchText)")
                        If searchParams.BasicSearchAlbumTitle Or searchParams.SearchAlbumTitle Then ConcatSQL(Searchstring, "Or", " (Albums.AlbumTitle Like @SearchText)")
                        ' In a one-line If the statement after the colon is conditional too, so
                        ' FirstUse is set only when the release year search is enabled.
                        If searchParams.SearchOtherInfo Then ConcatSQL(Searchstring, "Or", " (Media.FirstReleaseYear=@SearchTextValue)") : FirstUse = True
                        If Searchstring > "" Then
                            ' All the OR terms are wrapped in one bracket and joined to the WHERE
                            ' clause with AND, so the text may match any of the enabled fields.
                            selectSql.Append(" And (" & Searchstring & ")")

                            Dim searchTextSQL = searchParams.BasicSearchText
                            ' An opening bracket is written as [[] only when the text has no
                            ' closing bracket, so LIKE treats it as a plain character; text with
                            ' both brackets is passed unchanged.
                            If searchTextSQL.IndexOf("[", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso searchTextSQL.IndexOf("]", StringComparison.InvariantCultureIgnoreCase) < 0 Then

                                searchTextSQL = searchTextSQL.Replace("[", "[[]")
                            End If
                            If searchTextSQL.IndexOf("%", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

                                ' A percent sign is put inside brackets so LIKE matches it
                                ' literally, and the whole text is then wrapped in % for a
                                ' contains-match; "50%" becomes "%50[%]%".
                                searchTextSQL = searchTextSQL.Replace("%", "[%]")
                            End If
                            sqlParams.Add(New SqlParameter("@SearchText", SqlDbType.NVarChar) With {.Value = "%" & searchTextSQL & "%"})
                        End If

                        If FirstUse Then
                            Dim searchTextValue As Integer = 0
                            ' Text that is not a whole number leaves @SearchTextValue at 0, so
                            ' "1999" compares as 1999 while "abc" compares as 0.
                            Integer.TryParse(searchParams.BasicSearchText, searchTextValue)
                            sqlParams.Add(New SqlParameter("@SearchTextValue", SqlDbType.Int) With {.Value = searchTextValue})
                        End If

                    End If

                    ' Matches items whose extro start lies within the duration plus or minus the
                    ' range, with both ends held at zero or above; 3:00 with a range of 0:10
                    ' searches 170 to 190 seconds.
                    If searchParams.UseSearchDurationRange Then
                        selectSql.Append(" And (ExtroStart BETWEEN @MinExtro And @MaxExtro)")
                        sqlParams.Add(New SqlParameter("@MinExtro", SqlDbType.Float) With {.Value = Max((searchParams.SearchDuration - searchParams.SearchDurationRange).TotalSeconds, 0)})
                        sqlParams.Add(New SqlParameter("@MaxExtro", SqlDbType.Float) With {.Value = Max((searchParams.SearchDuration + searchParams.SearchDurationRange).TotalSeconds, 0)})
                    End If
                    ' An explicit list of item types overrides the four type checkboxes, and the
                    ' types are ORed together as ItemType=n terms.
                    If searchParams.ForceItemTypes IsNot Nothing AndAlso searchParams.ForceItemTypes.Count > 0 Then
                        Dim strSearchItemtypes As String = ""
                        strSearchItemtypes = "ItemType=" & String.Join(" Or ItemType=", (searchParams.ForceItemTypes.Select(Function(a) ToInvariantString(a)).ToArray))
                        If strSearchItemtypes > "" Then selectSql.Append(" And (" & strSearchItemtypes & ")")
                    Else
                        ' Filters by type only when at least one box is unchecked; if every box is
                        ' unchecked no term is built, so all item types pass as if every box were
                        ' checked.
                        If searchParams.SearchItemTypeSongs = False Or searchParams.SearchItemTypeLinks = False Or searchParams.SearchItemTypeAdverts = False Or searchParams.SearchItemTypeOthers = False Then
                            Dim strSearchItemtypes As String = ""
                            If searchParams.SearchItemTypeSongs = True Then
                                ' Search for Songs
                                strSearchItemtypes = strSearchItemtypes & $"{If(strSearchItemtypes > "", " Or ", "")} (ItemType={ToInvariantString(MediaItemTypes.Song)})"
                            End If
                            If searchParams.SearchItemTypeLinks = True Then
                                ' Search for Links
                                strSearchItemtypes = strSearchItemtypes & $"{If(strSearchItemtypes > "", " Or ", "")} (ItemType={ToInvariantString(MediaItemTypes.Link)})"
                            End If
                            If searchParams.SearchItemTypeAdverts = True Then
                                ' Search for Adverts
                                strSearchItemtypes = strSearchItemtypes & $"{If(strSearchItemtypes > "", " Or ", "")} (ItemType={ToInvariantString(MediaItemTypes.Advert)})"
                            End If
                            ' The others option matches any type that is not a song, link or
                            ' advert, ORed with whichever of those three types are selected.
                            If searchParams.SearchItemTypeOthers = True Then
                                ' Search for All Others
                                strSearchItemtypes = strSearchItemtypes & $"{If(strSearchItemtypes > "", " Or ", "")} (ItemType<>{ToInvariantString(MediaItemTypes.Song)}) And (ItemType<>{ToInvariantString(MediaItemTypes.Link)}) And (ItemType<>{ToInvariantString(MediaItemTypes.Advert)})"
                            End If
                            If strSearchItemtypes > "" Then selectSql.Append(" And (" & strSearchItemtypes & ")")
                        End If
                    End If

                    If searchParams.UseSearchContentType Then
                        selectSql.Append(" And (Media.ContentType=@ContentType)")
                        sqlParams.Add(New SqlParameter("@ContentType", CInt(searchParams.SearchContentType)))
                    End If

                Else
                    ' The advanced terms are appended to a string copy of the SQL and written back
                    ' into selectSql at the end of this branch, so the year, custom field and
                    ' ordering clauses are added after them.
                    query = selectSql.ToString
                    If searchParams.SearchItemTitle Then
                        query &= " AND ("
                        ' The title search tests both ItemTitle and DisplayAs in one bracket; the
                        ' second call gets Nothing for the parameter list, so @ItemTitle is handed
                        ' to the list only once although both terms use it.
                        AddParamSqlWithNullNVarchar(searchParams.SearchItemTitle, query, "ItemTitle", "@ItemTitle", searchParams.ItemTitle, sqlParams, "")
                        If searchParams.ItemTitle > "" Then
                            AddParamSqlWithNullNVarchar(searchParams.SearchItemTitle, query, "DisplayAs", "@ItemTitle", searchParams.ItemTitle, Nothing, " OR ")
                        End If
                        query &= ")"
                    End If
                    If searchParams.SearchArtistName Then
                        query &= " AND ("
                        AddParamSqlWithNullNVarchar(searchParams.SearchArtistName, query, "Artists.ArtistName", "@ArtistName", searchParams.ArtistName, sqlParams, "")
                        If searchParams.ArtistName > "" Then
                            AddParamSqlWithNullNVarchar(searchParams.SearchArtistName, query, "DisplayBy", "@ArtistName", searchParams.ArtistName, Nothing, " OR ")
                        End If
                        query &= ")"
                    End If
                    AddParamSqlWithNullNVarchar(searchParams.SearchItemDescriptionAdvanced, query, "Media.ItemDescription", "@DescriptionAdvanced", searchParams.ItemDescription, sqlParams, " AND ")
                    If searchParams.SearchAlbumTitle Then
                        ' Album, external reference, source reference and MusicBrainz id each
                        ' offer three modes: None passes Nothing as the value, Any requires the
                        ' field to be filled, and Specific matches the entered value.
                        Select Case searchParams.AlbumSearchType
                            Case SearchMediaParams.AlbumSearchEnum.None
                                AddParamSqlWithNullNVarchar(True, query, "Albums.AlbumTitle", "@AlbumTitle", Nothing, sqlParams, " AND ")
                            Case SearchMediaParams.AlbumSearchEnum.Any
                                ConcatSQL(query, "AND", " (Albums.AlbumTitle IS NOT NULL OR Albums.AlbumTitle > '')")
                            Case SearchMediaParams.AlbumSearchEnum.Specific
                                AddParamSqlWithNullNVarchar(True, query, "Albums.AlbumTitle", "@AlbumTitle", searchParams.AlbumTitle, sqlParams, " AND ")
                        End Select
                    End If
                    If searchParams.SearchExternalReference Then
                        Select Case searchParams.ExternalReferenceSearchType
                            Case SearchMediaParams.FieldSearchTypeEnum.None
                                AddParamSqlWithNullNVarchar(True, query, "Media.ExternalReference", "@ExternalReference", Nothing, sqlParams, " AND ")
                            Case SearchMediaParams.FieldSearchTypeEnum.Any
                                ConcatSQL(query, "AND", " (Media.ExternalReference IS NOT NULL OR Media.ExternalReference > '')")
                            Case SearchMediaParams.FieldSearchTypeEnum.Specific
                                AddParamSqlWithNullNVarchar(True, query, "Media.ExternalReference", "@ExternalReference", searchParams.ExternalReference, sqlParams, " AND ")
                        End Select
                    End If
                    If searchParams.SearchSourceReference Then
                        Select Case searchParams.SourceReferenceSearchType
                            Case SearchMediaParams.FieldSearchTypeEnum.None
                                AddParamSqlWithNullNVarchar(True, query, "Media.SourceReference", "@SourceReference", Nothing, sqlParams, " AND ")
                            Case SearchMediaParams.FieldSearchTypeEnum.Any
                                ConcatSQL(query, "AND", " (Media.SourceReference IS NOT NULL OR Media.SourceReference > '')")
                            Case SearchMediaParams.FieldSearchTypeEnum.Specific
                                AddParamSqlWithNullNVarchar(True, query, "Media.SourceReference", "@SourceReference", searchParams.SourceReference, sqlParams, " AND ")
                        End Select
                    End If
                    If searchParams.SearchMusicBrainzId Then
                        Select Case searchParams.MusicBrainzIdSearchType
                            Case SearchMediaParams.FieldSearchTypeEnum.None
                                AddParamSqlWithNullNVarchar(True, query, "Media.MusicBrainzId", "@MusicBrainzId", Nothing, sqlParams, " AND ")
                            Case SearchMediaParams.FieldSearchTypeEnum.Any
                                ConcatSQL(query, "AND", " (Media.MusicBrainzId IS NOT NULL OR Media.MusicBrainzId > '')")
                            Case SearchMediaParams.FieldSearchTypeEnum.Specific
                                AddParamSqlWithNullNVarchar(True, query, "Media.MusicBrainzId", "@MusicBrainzId", searchParams.MusicBrainzId, sqlParams, " AND ")
                        End Select
                    End If
                    ' Notes are filtered only when notes searching is on and some text is given;
                    ' empty notes add no term.
                    If searchParams.SearchNotesAdvanced AndAlso Not String.IsNullOrEmpty(searchParams.Notes) Then
                        AddParamSqlWithNullNVarchar(searchParams.SearchNotesAdvanced, query, "MN.Notes", "@Notes", searchParams.Notes, sqlParams, " AND ")
                    End If

                    If searchParams.SearchEnding Then
                        ConcatSQL(query, "And", " (Ending = @EndType)")
                        sqlParams.Add(New SqlParameter("@EndType", SqlDbType.Int) With {.Value = CInt(params.Ending)})
                    End If

                    If searchParams.UseSearchContentType Then
                        ConcatSQL(query, "And", " (Media.ContentType=@ContentType)")
                        sqlParams.Add(New SqlParameter("@ContentType", CInt(searchParams.SearchContentType)))
                    End If

                    If searchParams.SearchIsSweeper Then
                        ConcatSQL(query, "And", " (IsSweeper = @IsSweeper)")
                        sqlParams.Add(New SqlParameter("@IsSweeper", SqlDbType.Bit) With {.Value = True})
                    End If

                    If searchParams.UseItemType Then

                        ConcatSQL(query, "And", " (Media.ItemType = @ItemType)")
                        sqlParams.Add(New SqlParameter("@ItemType", SqlDbType.Int) With {.Value = CInt(params.ItemType)})

                    End If

                    ' When stretching is allowed the item must have TimeStretchOption NULL or 0;
                    ' when not, it must have exactly -1.
                    If searchParams.SearchTimeStretchAllowed Then
                        If searchParams.TimeStretchAllowed Then
                            ConcatSQL(query, "AND", " (TimeStretchOption IS NULL or TimeStretchOption = @TimeStretchOption)")
                            sqlParams.Add(New SqlParameter("@TimeStretchOption", SqlDbType.Int) With {.Value = 0})
                        Else
                            ConcatSQL(query, "AND", " (TimeStretchOption = @TimeStretchOption)")
                            sqlParams.Add(New SqlParameter("@TimeStretchOption", SqlDbType.Int) With {.Value = -1})
                        End If
                    End If

                    If searchParams.SearchBound Then
                        If searchParams.HasBoundItem Then
                            ConcatSQL(query, "AND", " (BoundItemMediaId IS NOT NULL)")
                        Else
                            ConcatSQL(query, "AND", " (BoundItemMediaId IS NULL)")
                        End If
                    End If
                    If searchParams.HasDisplayAs Then
                        ConcatSQL(query, "And", " (DisplayAs > '')")

                    End If
                    If searchParams.HasDisplayBy Then
                        ConcatSQL(query, "And", " (DisplayBy > '')")
                    End If

                    If searchParams.UseDurationAdvanced Then
                        ConcatSQL(query, "AND", " (Length BETWEEN @MinDurationAdv AND @MaxDurationAdv)")
                        sqlParams.Add(New SqlParameter("@MinDurationAdv", SqlDbType.Float) With {.Value = params.MinDurationAdvanced})
                        sqlParams.Add(New SqlParameter("@MaxDurationAdv", SqlDbType.Float) With {.Value = params.MaxDurationAdvanced})
                    End If

                    If searchParams.UseHookDurationAdvanced Then
                        ' Both hook limits at zero select items without a hook, treating NULL hook
                        ' points as 0; otherwise the hook must have both points set and a length
                        ' between the two limits.
                        If searchParams.MinHookDurationAdvanced = 0 AndAlso searchParams.MaxHookDurationAdvanced = 0 Then
                            ConcatSQL(query, "AND", " (ISNULL([HookEnd],0) = 0 AND ISNULL([HookStart],0) = 0)")
                        Else
                            ConcatSQL(query, "AND", " ([HookEnd] IS NOT NULL AND [HookStart] IS NOT NULL AND ([HookEnd]-[HookStart]) BETWEEN @HookDurMin AND @HookDurMax)")
                            sqlParams.Add(New SqlParameter("@HookDurMin", SqlDbType.Float) With {.Value = params.MinHookDurationAdvanced})
                            sqlParams.Add(New SqlParameter("@HookDurMax", SqlDbType.Float) With {.Value = params.MaxHookDurationAdvanced})
                        End If
                    End If

                    If searchParams.UseLongExtro Then

                        ' The extro length runs from ExtroStart to MediaEnd, or to Length when
                        ' MediaEnd is NULL, and must exceed @LongExtro.
                        ConcatSQL(query, "AND", " (IIF(Media.MediaEnd IS NULL,[Length],Media.MediaEnd) - ExtroStart > @LongExtro)")
                        sqlParams.Add(New SqlParameter("@LongExtro", SqlDbType.Float) With {.Value = params.LongExtro})
                    End If

                    ' Every date filter converts its local start and end to UTC before use,
                    ' because the compared columns hold UTC values.
                    AddDateSearchSQL(searchParams.UseEditedDate, query, searchParams.EditedDateType, "LastModifiedDateUtc", searchParams.EditedDateStart.ToUniversalTime, searchParams.EditedDateEnd.ToUniversalTime, sqlParams)
                    AddDateSearchSQL(searchParams.UseAddedDate, query, searchParams.AddedDateType, "CreatedDateUtc", searchParams.AddedDateStart.ToUniversalTime, searchParams.AddedDateEnd.ToUniversalTime, sqlParams)
                    AddDateSearchSQL(searchParams.UseStartDate, query, searchParams.StartDateType, "StartDateUtc", searchParams.StartDateStart.ToUniversalTime, searchParams.StartDateEnd.ToUniversalTime, sqlParams)
                    AddDateSearchSQL(searchParams.UseEndDate, query, searchParams.EndDateType, "EndDateUtc", searchParams.EndDateStart.ToUniversalTime, searchParams.EndDateEnd.ToUniversalTime, sqlParams)
                    AddDateSearchSQL(searchParams.UseDeleteDate, query, searchParams.DeleteDateType, "DeleteDateUtc", searchParams.DeleteDateStart.ToUniversalTime, searchParams.DeleteDateEnd.ToUniversalTime, sqlParams)

                    ' Relies on the MediaAttributes join added when UseHasThrowDepth is set; a
                    ' NULL throw depth counts as 0, and both 0 and 100 count as having no throw
                    ' depth.
                    If searchParams.UseHasThrowDepth Then
                        If searchParams.HasThrowDepth Then
                            ConcatSQL(query, "AND", " (MediaAttributes.AttributeType=1 AND ISNULL(MediaAttributes.ThrowDepth,0) NOT IN (0,100))")
                        Else
                            ConcatSQL(query, "AND", " (MediaAttributes.AttributeType=1 AND ISNULL(MediaAttributes.ThrowDepth,0) IN (0,100))")
                        End If
                    End If

                    ' Check Other selection options
                    If ExtendSchedulingAttributes = True Then
                        ' The inhibited filter reads the joined scheduling row; items without such
                        ' a row have NULL there and fall into the not-inhibited case.
                        If searchParams.UseSchedulingInhibited Then
                            If searchParams.SchedulingInhibited Then
                                ConcatSQL(query, "AND", " MediaScheduling.NumericValue=1")
                            Else
                                ConcatSQL(query, "AND", " (MediaScheduling.NumericValue=0 OR MediaScheduling.NumericValue IS NULL)")
                            End If
                        End If
                        If searchParams.UseHasItemFollowAttributes Then
                            If searchParams.HasItemFollowAttributes Then
                                ConcatSQL(query, "AND", "(MediaScheduling.StringValue) = @ItFoAttrs")
                            Else
                                ConcatSQL(query, "AND", "(MediaScheduling.StringValue <> @ItFoAttrs OR MediaScheduling.StringValue IS NULL)")
                            End If
                            ' The scheduling StringValue is compared with the fixed text
                            ' ItFoAttrs; the negative case also keeps items without a scheduling
                            ' row.
                            sqlParams.Add(New SqlParameter("@ItFoAttrs", SqlDbType.NVarChar) With {.Value = "ItFoAttrs"})
                        End If
                    End If

                    ' Copyright Info
                    If searchHasCopyrights = True Then
                        AddParamSqlWithNullNVarchar(searchParams.UseCRTitle, query, "MediaCopyright.CopyrightTitle", "CRTitle", searchParams.Copyright.CopyrightTitle, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRPerformer, query, "MediaCopyright.Performer", "CRPerformer", searchParams.Copyright.Performer, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRRecordingNo, query, "MediaCopyright.RecordingNumber", "CRRecordNo", searchParams.Copyright.RecordingNumber, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRLabel, query, "MediaCopyright.RecordLabel", "CRRecordLabel", searchParams.Copyright.RecordLabel, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRComposer, query, "MediaCopyright.Composer", "CRComposer", searchParams.Copyright.Composer, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRLyricist, query, "MediaCopyright.Lyricist", "CRLyricist", searchParams.Copyright.Lyricist, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRPublisher, query, "MediaCopyright.Publisher", "CRPublisher", searchParams.Copyright.Publisher, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRPromoter, query, "MediaCopyright.Promoter", "CRPromoter", searchParams.Copyright.Promoter, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRAddress, query, "MediaCopyright.Address", "CRAddress", searchParams.Copyright.Address, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRISRC, query, "MediaCopyright.ISRC", "CRISRC", searchParams.Copyright.ISRC, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRPRS, query, "MediaCopyright.PRS", "CRPRS", searchParams.Copyright.PRS, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRLicense, query, "MediaCopyright.License", "CRLicense", searchParams.Copyright.License, sqlParams, " AND ")
                        If searchParams.UseCRTotalDuration Then
                            ' Selecting only a minimum or only a maximum leaves that side open;
                            ' selecting neither matches items whose total duration is zero or
                            ' NULL.
                            If searchParams.UseCRTotalDurationMin Or searchParams.UseCRTotalDurationMax Then
                                If searchParams.UseCRTotalDurationMin Then
                                    Dim minValue As Single = 0
                                    ' The limit is turned into seconds by formatting TotalSeconds
                                    ' as text and parsing it back as Single, leaving 0 if parsing
                                    ' fails.
                                    Single.TryParse(CStr(searchParams.CopyrightTotalDurationMin.TotalSeconds), minValue)
                                    ConcatSQL(query, "And", " (MediaCopyright.TotalDuration >= @CRTotalDurationMin)")
                                    sqlParams.Add(New SqlParameter("@CRTotalDurationMin", SqlDbType.Float) With {.Value = minValue})
                                End If
                                If searchParams.UseCRTotalDurationMax Then
                                    Dim maxValue As Single = 0
                                    Single.TryParse(CStr(searchParams.CopyrightTotalDurationMax.TotalSeconds), maxValue)
                                    ConcatSQL(query, "And", " (MediaCopyright.TotalDuration <= @CRTotalDurationMax)")
                                    sqlParams.Add(New SqlParameter("@CRTotalDurationMax", SqlDbType.Float) With {.Value = maxValue})
                                End If
                            Else
                                ConcatSQL(query, "And", " (MediaCopyright.TotalDuration = 0.0 Or MediaCopyright.TotalDuration Is NULL)")
                            End If
                        End If
                        If searchParams.UseCRMusicDuration Then
                            ' Works like the total duration filter above, against MusicDuration:
                            ' open-ended by default and zero or NULL when neither limit is chosen.
                            If searchParams.UseCRMusicDurationMin Or searchParams.UseCRMusicDurationMax Then
                                If searchParams.UseCRMusicDurationMin Then
                                    Dim minValue As Single = 0
                                    Single.TryParse(CStr(searchParams.CopyrightMusicDurationMin.TotalSeconds), minValue)
                                    ConcatSQL(query, "And", " (MediaCopyright.MusicDuration >= @CRMusicDurationMin)")
                                    sqlParams.Add(New SqlParameter("@CRMusicDurationMin", SqlDbType.Float) With {.Value = minValue})
                                End If
                                If searchParams.UseCRMusicDurationMax Then
                                    Dim maxValue As Single = 0
                                    Single.TryParse(CStr(searchParams.CopyrightMusicDurationMax.TotalSeconds), maxValue)
                                    ConcatSQL(query, "And", " (MediaCopyright.MusicDuration <= @CRMusicDurationMax)")
                                    sqlParams.Add(New SqlParameter("@CRMusicDurationMax", SqlDbType.Float) With {.Value = maxValue})
                                End If
                            Else
                                ConcatSQL(query, "And", " (MediaCopyright.MusicDuration = 0.0 Or MediaCopyright.MusicDuration Is NULL)")
                            End If
                        End If
                        AddParamSqlWithNullNVarchar(searchParams.UseCRCustom1, query, "MediaCopyright.Custom1", "CRCustom1", searchParams.Copyright.Custom1, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRCustom2, query, "MediaCopyright.Custom2", "CRCustom2", searchParams.Copyright.Custom2, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRCustom3, query, "MediaCopyright.Custom3", "CRCustom3", searchParams.Copyright.Custom3, sqlParams, " AND ")
                        AddParamSqlWithNullNVarchar(searchParams.UseCRCustom4, query, "MediaCopyright.Custom4", "CRCustom4", searchParams.Copyright.Custom4, sqlParams, " AND ")
                    End If
                    ' The advanced text now replaces the builder's contents, so the terms added
                    ' from here on are shared by both modes.
                    selectSql.Clear()
                    selectSql.Append(query)
                End If

                ' Other Alternative

                If searchParams.UseSearchYearRange Then
                    ' NoYear looks for items with no usable year (NULL or zero and below);
                    ' otherwise the year must lie in the range that was put in order at the start.
                    If searchParams.NoYear Then
                        selectSql.Append(" AND (Media.FirstReleaseYear IS NULL OR Media.FirstReleaseYear <= 0)")
                    Else
                        selectSql.Append(" And (Media.FirstReleaseYear BETWEEN @FirstYear And @LastYear)")
                        sqlParams.Add(New SqlParameter("@FirstYear", searchParams.FirstYear))
                        sqlParams.Add(New SqlParameter("@LastYear", searchParams.LastYear))
                    End If
                End If

                ' Only custom fields marked as selected take part, numbered from 1 in list order
                ' as cf1, cf2 and so on, and every one adds an AND term on that alias's
                ' FieldValue.
                If searchParams.AdvancedMode AndAlso HasItems(params.MediaCustomFields) Then
                    Dim activeCustomFields = params.MediaCustomFields.Where(Function(cf) cf.IsSelected).ToList
                    Dim count As Integer = activeCustomFields.Count
                    Dim customFieldNo = 1
                    Do While customFieldNo <= count
                        Dim customField = activeCustomFields(customFieldNo - 1)
                        Dim cfTempName = $"cf{ToInvariantString(customFieldNo)}"
                        Select Case customField.FieldType.FieldValueType
                            Case MediaFieldValueTypeEnum.SimpleTextBox
                                ' Text fields use a contains-match; the value is passed as a
                                ' parameter and the wildcards are added in SQL.
                                selectSql.AppendLine($" AND ({cfTempName}.FieldValue LIKE '%' + @CustomFieldTextValue{ToInvariantString(customFieldNo)} + '%') ")
                                sqlParams.Add(New SqlParameter($"@CustomFieldTextValue{ToInvariantString(customFieldNo)}", customField.Value))
                            Case MediaFieldValueTypeEnum.Decimal
                                ' A zero number also matches an unset field (NULL), so searching
                                ' for 0 finds items that never had a value; TRY_CAST turns
                                ' unparseable text into NULL instead of failing the query.
                                If customField.NumberValue = 0 Then
                                    selectSql.AppendLine($" AND ({cfTempName}.FieldValue IS NULL OR TRY_CAST({cfTempName}.FieldValue AS FLOAT) = 0.0) ")
                                Else
                                    selectSql.AppendLine($" AND (TRY_CAST({cfTempName}.FieldValue AS FLOAT) = {ToInvariantString(customField.NumberValue)}) ")
                                End If
                            Case MediaFieldValueTypeEnum.Integer
                                If customField.IntegerValue = 0 Then
                                    selectSql.AppendLine($" AND ({cfTempName}.FieldValue IS NULL OR TRY_CAST({cfTempName}.FieldValue AS INT) = 0) ")
                                Else
                                    selectSql.AppendLine($" AND (TRY_CAST({cfTempName}.FieldValue AS INT) = {ToInvariantString(customField.IntegerValue)}) ")
                                End If
                            Case MediaFieldValueTypeEnum.Boolean
                                ' False matches unset fields and 0, while true requires the stored
                                ' value to cast to 1.
                                If Not customField.BooleanValue Then
                                    selectSql.AppendLine($" AND ({cfTempName}.FieldValue IS NULL OR TRY_CAST({cfTempName}.FieldValue AS INT) = 0) ")
                                Else
                                    selectSql.AppendLine($" AND (TRY_CAST({cfTempName}.FieldValue AS INT) = 1) ")
                                End If
                        End Select
                        customFieldNo += 1
                    Loop
                End If

                ' Set Sort
                query = selectSql.ToString
                ' Most-rested ordering sorts by the SepMins column added above, largest gap first;
                ' otherwise results come in media id order, which also makes paging stable.
                If params.UseOrderByMostRested Then
                    query = query & " ORDER BY SepMins DESC"
                Else
                    query = query & " ORDER BY Media.MediaId"
                End If

                ' Paging is used only when OffSet is at least 1; a null or zero offset leaves the
                ' query unpaged, and any cap then comes from TOP or from the trimming after the
                ' read.
                If params.OffSet Is Nothing OrElse Not params.OffSet >= 1 Then

                Else

                    If params.OffSet < 0 Then params.OffSet = 0
                    query = query & " OFFSET @OffSet ROWS "
                    If params.LimitNumberOfResults > 0 Then
                        ' Like TOP, FETCH asks for one row more than the limit so the caller can
                        ' tell that more results exist.
                        query = query & " FETCH NEXT (@LimitNumberOfResults+1) ROWS ONLY"
                    End If
                End If

                command = New SqlCommand(query, con)

                Using command
                    ' The command timeout is 60 seconds.
                    command.CommandTimeout = 60

                    command.Parameters.Add("@FirstMedia", SqlDbType.Int).Value = firstMediaId
                    command.Parameters.Add("@LastMedia", SqlDbType.Int).Value = lastMediaId
                    ' Rows with this ItemStatus value are left out by the WHERE clause written
                    ' above.
                    command.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768
                    If searchParams.LimitNumberOfResults > 0 Then
                        command.Parameters.Add("@LimitNumberOfResults", SqlDbType.Int).Value = params.LimitNumberOfResults
                    End If
                    ' @OffSet is added whenever an offset object exists, even when the query text
                    ' did not use it.
                    If searchParams.OffSet IsNot Nothing Then
                        command.Parameters.Add("@OffSet", SqlDbType.Int).Value = params.OffSet.Value
                    End If

                    If HasItems(sqlParams) Then
                        ' The collected parameters are added after the fixed ones; every name
                        ' referred to in the built text must be in one of the two groups or the
                        ' query fails.
                        command.Parameters.AddRange(sqlParams.ToArray)
                    End If

                    Try
                        ' The cancellation token is passed to the execute and read calls, so a
                        ' cancelled search throws OperationCanceledException and is handled in the
                        ' catch blocks below.
                        reader = Await command.ExecuteReaderAsync(searchParams.CancellationToken)

                        If Not searchParams.CancellationToken.IsCancellationRequested Then
                            Do While Await reader.ReadAsync(searchParams.CancellationToken)
                                ' A missing MediaId column gives id 0 through SafeItem;
                                ' FillMediaItemFromReader then fills the item using the same info
                                ' flags and fields the select list was built from.
                                Dim item = New MediaItem(reader.SafeItem("MediaId", 0))
                                FillMediaItemFromReader(item, reader, params.StationId, params.AttributesStationId, params.AdditionalInfo, params.ExtraInfo, params.AdditionalFields.ToList(), Nothing, False, params.SilentMode)
                                ' These checks run on the rows SQL has already returned, so with a
                                ' limit in place a page can hold fewer matches than the limit even
                                ' when more exist in the database.
                                If searchParams.AdvancedMode AndAlso searchParams.UseMissingMedia Then
                                    ' The missing-media search keeps only items that should have a
                                    ' media length but whose content is reported as absent;
                                    ' Continue Do skips the normal add.
                                    If item.ShouldHaveMediaLength AndAlso item.ContentExists = ContentExistsEnum.No Then
                                        results.Add(item)
                                    End If
                                    Continue Do
                                ElseIf searchParams.AdvancedMode AndAlso searchParams.UseTimingDiscrepancies Then
                                    ' The timing check runs on the thread pool with a two-second
                                    ' tolerance, keeping only items that should have a media
                                    ' length and show a discrepancy.
                                    If item.ShouldHaveMediaLength AndAlso Await Task.Run(Function() item.CheckTimingDiscrepancies(maxDiscrepancySeconds:=2)) Then
                                        results.Add(item)
                                    End If
                                    Continue Do
                                End If

                                results.Add(item)
                            Loop
                        End If

                    Catch ocEx As OperationCanceledException
                        BRDebug.ExitMethod("Cancelled")
                        ' Cancellation is reported with Items set to Nothing rather than with a
                        ' fail message, so callers can tell it apart from an empty result.
                        Return New IMedia.SearchMediaResults() With {.Items = Nothing}
                    Catch ex As Exception
                        ' Any exception raised after cancellation was requested is treated as a
                        ' cancellation, not reported as an error.
                        If searchParams.CancellationToken.IsCancellationRequested Then
                            BRDebug.ExitMethod("Cancelled")
                            Return New IMedia.SearchMediaResults() With {.Items = Nothing}
                        End If
                        ' The error text holds the search text and the id range, and BRDebug
                        ' reports it unless SilentMode is set.
                        Dim errorMessage = BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SearchingMediaItemsMatching0From1To2FromDatabaseErrorText, searchParams.BasicSearchText, firstMediaId, lastMediaId), ex, searchParams.SilentMode)
                        BRDebug.ExitMethod("failed to read item")
                        Return New IMedia.SearchMediaResults(errorMessage, ex)
                    End Try
                End Using
            End Using

        Catch ocEx As OperationCanceledException
            BRDebug.ExitMethod("Cancelled")
            Return New IMedia.SearchMediaResults() With {.Items = Nothing}
        Catch ex As Exception
            If searchParams.CancellationToken.IsCancellationRequested Then
                BRDebug.ExitMethod("Cancelled")
                Return New IMedia.SearchMediaResults() With {.Items = Nothing}
            End If
            Dim errorMessage = BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToSearchItemsMatching0From1To2FromDatabaseErrorText, searchParams.BasicSearchText, firstMediaId, lastMediaId), ex, searchParams.SilentMode)

            BRDebug.ExitMethod("Failed")
            Return New IMedia.SearchMediaResults(errorMessage, ex)

        End Try

        BRDebug.ExitMethod($"returning {results.Count} items")
        Dim searchMediaResults = New IMedia.SearchMediaResults
        ' The extra row read for limit detection is removed here, so the caller receives at most
        ' LimitNumberOfResults items.
        If params.LimitNumberOfResults > 0 Then
            searchMediaResults.Items = New MediaItems(results.Take(params.LimitNumberOfResults))
        Else
            searchMediaResults.Items = results
        End If

        ' NumberOfResultsLimitedTo is set only when more rows came back than the limit, which the
        ' one extra row requested in SQL makes detectable.
        If searchParams.LimitNumberOfResults > 0 _
                AndAlso results IsNot Nothing _
                AndAlso results.Count > searchParams.LimitNumberOfResults Then

            searchMediaResults.NumberOfResultsLimitedTo = searchParams.LimitNumberOfResults
        End If
        Return searchMediaResults
    End Function

#End Region

End Class
