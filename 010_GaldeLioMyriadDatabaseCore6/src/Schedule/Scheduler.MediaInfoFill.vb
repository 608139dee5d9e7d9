' Fills a MediaItemInfo from the current row of a SqlDataReader, reading each column through
' SafeItem with a fallback default. Artist ids and per-station attributes are accepted either as
' XML or as a legacy delimited string, and a malformed entry is skipped on its own. Timing fields
' come from the cached media item for playlist, sweep and stored-packet content types, and from
' reader columns for every other type. When requested, hour restrictions are parsed last and can
' turn the result to False even though the info has already been filled.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ColorHelper
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.StringUtilities
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Generation
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace Schedule
    Partial Public Class Scheduler
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Returns False when info is Nothing or when the HourRestrictions column marks the item as
        ''' blocked, and True otherwise. The reader must already be positioned on a row.
        ''' </summary>
        Private Function FillMediaInfoFromRecordset(info As MediaItemInfo, reader As SqlDataReader, attributesStationId As Integer, destinationDateTimeUtc As Date?, fillHourRestrictions As Boolean, generator As Random, silentMode As Boolean) As Boolean
            If info Is Nothing Then Return False

            With info
                .MediaId = SafeItem(reader, "MediaId", 0)
                .ItemTitleId = SafeItem(reader, "ItemTitleId", 0)
                .AlbumId = SafeItem(reader, "AlbumId", 0)
                Dim tmpReleaseYear As Int16 = SafeItem(reader, "FirstReleaseYear", 0S)
                ' A zero or negative year leaves FirstReleaseYear unchanged, so the column default
                ' of 0 never overwrites an existing value.
                If tmpReleaseYear > 0 Then .FirstReleaseYear = tmpReleaseYear

                'artists
                Dim artistsList As String = SafeItem(reader, "AllArtists", "")
                ' In VB, both Nothing and an empty string compare as not greater than "", so
                ' neither one reaches the parsing below.
                If artistsList > "" Then
                    'nullstring check or short string check
                    If artistsList.StartsWith("<", StringComparison.InvariantCultureIgnoreCase) Then
                        'parse xml
                        Dim xdoc As XElement = XElement.Parse(artistsList)
                        ' Each descendant a element supplies one artist id from its i child. A
                        ' malformed XML string makes XElement.Parse throw, and that exception
                        ' reaches the caller because it is outside the per-item Try.
                        For Each xpa As XElement In xdoc.Descendants(XName.Get("a", ""))
                            Try
                                ' A non-numeric value throws and only that artist is skipped. A
                                ' missing i child yields Nothing, which converts to 0.
                                Dim artistId As Integer = xpa.<i>.Value
                                .ArtistIds.Add(artistId)
                            Catch ex As Exception
                            End Try
                        Next
                    Else
                        'support legacy string with commas
                        Dim artistCodes = artistsList.Split(","c)
                        For Each itemCode In artistCodes
                            Try
                                ' Val never throws on text because it reads only the leading
                                ' numeric part. For example, "12,7x,abc" gives the ids 12, 7 and
                                ' 0.
                                Dim artistId As Integer = Val(itemCode)
                                info.ArtistIds.Add(artistId)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
                'end artists

                'item attributes
                Dim attributesList As String = SafeItem(reader, "PerStationAttrs", "")
                If attributesList > "" Then
                    If attributesList.StartsWith("<", StringComparison.InvariantCultureIgnoreCase) Then
                        'parse xml
                        Dim xdoc As XElement = XElement.Parse(attributesList)
                        ' Child elements map as follows: s is station, t is type, i is value id, n
                        ' is value, d is schedule ratio, c is minutes between, and p is in-packet.
                        For Each xpa As XElement In xdoc.Descendants(XName.Get("a", ""))
                            Try
                                Dim StationId As Integer = xpa.<s>.Value
                                Dim AttributeType As Integer = xpa.<t>.Value
                                Dim AttributeValueId As Integer = xpa.<i>.Value
                                Dim AttributeValue As Integer = xpa.<n>.Value
                                Dim ScheduleRatio As Integer = xpa.<d>.Value
                                Dim MinutesBetween As Integer = xpa.<c>.Value
                                Dim InPacket As Integer = xpa.<p>.Value

                                ' A ratio of 0, which includes an absent d child, is treated as
                                ' 100.
                                If ScheduleRatio = 0 Then ScheduleRatio = 100

                                Dim pa As New ItemAttribute(StationId, AttributeType, AttributeValueId, AttributeValue, 0, ScheduleRatio, MinutesBetween)
                                pa.InPacket = InPacket
                                .ItemAttributes.Add(pa)
                            Catch ex As Exception
                            End Try
                        Next
                    Else
                        'support legacy string: fields separated by commas, attributes separated by pipes
                        Dim attributist = attributesList.Split("|"c)
                        For Each attribute As String In attributist
                            Try
                                Dim attributeparts = attribute.Split(","c)
                                If attributeparts.Count >= 7 Then
                                    Dim StationId As Integer = Val(attributeparts(0))
                                    Dim AttributeType As Integer = Val(attributeparts(1))
                                    Dim AttributeValueId As Integer = Val(attributeparts(2))
                                    Dim AttributeValue As Integer = Val(attributeparts(3))
                                    Dim ScheduleRatio As Integer = Val(attributeparts(4))
                                    Dim MinutesBetween As Integer = Val(attributeparts(5))
                                    Dim InPacket As Integer = Val(attributeparts(6))

                                    If ScheduleRatio = 0 Then ScheduleRatio = 100

                                    Dim pa As New ItemAttribute(StationId, AttributeType, AttributeValueId, AttributeValue, 0, ScheduleRatio, MinutesBetween)
                                    pa.InPacket = InPacket
                                    info.ItemAttributes.Add(pa)
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
                'end item attributes

                Dim startdate As Date = SafeItem(reader, "StartDateUtc", Date.MinValue)
                ' Date.MinValue is the fallback for a missing or null column, so only a real date
                ' overwrites the existing value.
                If startdate > Date.MinValue Then .StartDateTime = startdate
                Dim enddate As Date = SafeItem(reader, "EndDateUtc", Date.MinValue)
                If enddate > Date.MinValue Then .EndDateTime = enddate

                ' When the column is absent, the fallback is Audio, which goes to Case Else.
                Select Case SafeItem(reader, "MediaContentType", MediaContentTypesEnum.Audio)
                    Case MediaContentTypesEnum.PlaylistSong, MediaContentTypesEnum.PlaylistAudio, MediaContentTypesEnum.Sweep, MediaContentTypesEnum.StoredAudioPacket
                        ' If the media item cannot be found, every timing field on info keeps its
                        ' previous value.
                        Dim mediaitem = GetOrReadMediaItemFromCache(.MediaId, attributesStationId, silentMode)
                        If mediaitem Is Nothing Then Exit Select
                        ' The item is flattened together with its related items for the
                        ' destination time. The Using block disposes the list once the summary
                        ' values have been copied.
                        Using medialist As New MediaList(mediaitem.GetSelfAndRelatedAsFlattened(generator, _StationId, _AttributesStationId, destinationDateTimeUtc, False), False)
                            If medialist.Items.Count > 0 Then
                                Dim summaryitem = medialist.SummaryMediaItem()
                                ' The summary item's start, end, intro, extro and options replace
                                ' whatever the row itself holds.
                                .MediaStart = summaryitem.MediaLength.Start
                                Dim currentMediaLengthFromMetadata As TimeSpan = summaryitem.MediaLength.Length
                                'override whats in that media item with what we got from the media. We may have configured to allow shorter or longer than original cut
                                .MediaStart = summaryitem.MediaLength.Start
                                .MediaEnd = summaryitem.MediaLength.End
                                .IntroStart = summaryitem.Intro.Start
                                .IntroEnd = summaryitem.Intro.End
                                .ExtroStart = summaryitem.Extro.Start
                                .TimeStretchOption = summaryitem.TimeStretchOption
                                .Ending = summaryitem.Ending
                                .HasLoops = summaryitem.HasLoops
                            End If
                        End Using
                    Case Else
                        'get from item
                        .MediaStart = TimeSpan.FromSeconds(SafeItem(reader, "MediaStart", 0.0))
                        Dim mediaEndSeconds As Double = SafeItem(reader, "MediaLength", 0.0)
                        .MediaStart = TimeSpan.FromSeconds(SafeItem(reader, "MediaStart", 0.0))
                        .MediaEnd = TimeSpan.FromSeconds(SafeItem(reader, "MediaEnd", mediaEndSeconds))
                        .IntroStart = TimeSpan.FromSeconds(SafeItem(reader, "IntroStart", 0.0))
                        .IntroEnd = TimeSpan.FromSeconds(SafeItem(reader, "IntroEnd", 0.0))
                        .ExtroStart = TimeSpan.FromSeconds(SafeItem(reader, "ExtroStart", 0.0))
                        .TimeStretchOption = SafeItem(reader, "TimeStretchOption", 0)
                        .Ending = SafeItem(reader, "Ending", MediaEndingEnum.Auto)
                End Select
            End With

            ' This step runs after all other fields are filled, so a blocked item still returns
            ' with its info populated.
            If fillHourRestrictions Then
                'hour restrictions
                Dim hourRestrictions As String = SafeItem(reader, "HourRestrictions", Nothing)
                If Not String.IsNullOrWhiteSpace(hourRestrictions) Then
                    ' The piped form is hours|blockedFlag|json, for example "0,2,0|0|{...}". A
                    ' string without a pipe is treated as a plain hour list.
                    If hourRestrictions.IndexOf("|", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        Dim metadataParts = hourRestrictions.Split("|"c)
                        If metadataParts.Count >= 2 Then
                            ' Any nonzero flag, such as "1" in "0,2|1", returns False immediately
                            ' and skips the restriction JSON and the hour list.
                            If Val(metadataParts(1)) <> 0 Then
                                'playback blocked by schedule
                                Return False
                            End If
                        End If
                        If metadataParts.Count >= 3 Then
                            Try
                                Dim restrictionsJson As String = metadataParts(2)
                                If Not String.IsNullOrWhiteSpace(restrictionsJson) Then
                                    ' Invalid JSON is swallowed, which leaves
                                    ' MediaItemRestrictions unchanged.
                                    info.MediaItemRestrictions = JsonConvert.DeserializeObject(Of MediaItemSchedulingRestrictions)(restrictionsJson)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        ' Only the first segment goes on to the hour-list parsing.
                        hourRestrictions = metadataParts(0)
                    End If
                    Dim hourRestrictionElements = hourRestrictions.Split(","c)
                    ' The index passed to AddDayHourRestriction is 1-based. For example, "0,3,0"
                    ' produces a single call with (2, 3), because values of 0 or less are skipped.
                    For current As Integer = 1 To hourRestrictionElements.Count
                        Dim restrictionValue As Integer = Val(hourRestrictionElements(current - 1))
                        If restrictionValue > 0 Then
                            info.AddDayHourRestriction(current, restrictionValue)
                        End If
                    Next
                End If
            End If
            'end hour restrictions
            Return True

        End Function

    End Class
End Namespace
