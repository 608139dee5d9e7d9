' Reads schedule elements and scheduling-deck entries for one station, and defines a conditional
' constant in debug builds. ReadScheduleElementsAsync passes the requested element type to the
' matching schedule storage reader. For clocks, it also labels each clock with its rules name and
' with its title plus presenter names looked up in the directory. ReadDeckItemsAsync queries one
' station, item type and category from the deck table. It builds each row as a media item or a
' packet depending on the sign of its media id, and wraps either the list or the error in an
' ObjectResult.
#If DEBUG Then
#Const includeopenmessages = True
#End If
Imports System.Net
Imports GaldeLio.Common6
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports System.Device.Location
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.Directory6


Namespace Schedule


	Partial Public Class Storage
		Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Returns Nothing when an underlying reader returns Nothing or when the type is not
		''' handled here, so callers must tell Nothing apart from an empty list.
		''' </summary>
		Public Overloads Async Function ReadScheduleElementsAsync(scheduleElementType As ScheduleElementTypeEnum, stationId As Integer, includeDeletedItems As Boolean, directoryDatabase As DirectoryDatabase, silentMode As Boolean) As Task(Of List(Of IScheduleElement))
			Select Case scheduleElementType
				Case ScheduleElementTypeEnum.StationRules
					Dim stationRules As List(Of Rules.StationRulesInformation) = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesInformationAsync(stationId, includeDeletedItems, silentMode)
					If stationRules Is Nothing Then Return Nothing
					Return New List(Of IScheduleElement)(stationRules)
				Case ScheduleElementTypeEnum.ClockAssignmentSets
					Dim clockAssignmentSets As List(Of ClockAssignmentSetInfo) = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetInfosAsync(stationId, includeDeletedItems, silentMode)
					If clockAssignmentSets Is Nothing Then Return Nothing
					Return New List(Of IScheduleElement)(clockAssignmentSets)
				Case ScheduleElementTypeEnum.Clocks, ScheduleElementTypeEnum.ClocksWithRules
					Dim clockInfos As New List(Of IScheduleElement)
					Dim stationRules As List(Of Rules.StationRulesInformation) = Nothing
					If scheduleElementType = ScheduleElementTypeEnum.ClocksWithRules Then
						Dim includeDeletedRules As Boolean = True
						' Deleted rules are read as well, so a clock that still points at a
						' deleted rule set can show that set's name.
						stationRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesInformationAsync(stationId, includeDeletedRules, silentMode)
						If stationRules Is Nothing Then Return Nothing
					End If
					Dim allClockElements As List(Of ClockInfo) = Await _MyriadDatabase.ScheduleStorage.ReadClockInfosAsync(stationId, includeDeletedItems, silentMode)
					' If the clock read returns Nothing, this branch still returns an empty list
					' rather than Nothing.
					If allClockElements Is Nothing = False Then
						' Caches names per call, so a presenter found once is not looked up again
						' for later clocks; ids whose lookup failed or returned Nothing are not
						' cached and are tried again.
						Dim allPresenters As New Dictionary(Of Integer, String)
						For Each thisClock As ClockInfo In allClockElements
							If stationRules Is Nothing = False Then
								' Only set for ClocksWithRules. A reference of 0 or less gives
								' "(Default)". A reference of 7 gives the name of the rule set
								' whose RulesReference is 7, or an empty string if no set matches.
								thisClock.SecondaryInformation = If(thisClock.StationRulesReference > 0, If(stationRules.Where(Function(r) r.RulesReference = thisClock.StationRulesReference).Select(Function(r) r.RulesName).FirstOrDefault(), ""), "(Default)")
							End If
							Dim presentersText As New List(Of String)
							If directoryDatabase Is Nothing = False Then
								If thisClock.ShowPresenters Is Nothing = False AndAlso thisClock.ShowPresenters.Count > 0 Then
									For Each presenterId In thisClock.ShowPresenters
										If allPresenters.ContainsKey(presenterId) Then
											presentersText.Add(allPresenters(presenterId))
										Else
											' A failed lookup is swallowed, so that presenter is
											' simply left out instead of the whole read failing.
											Try
												Dim contactName As Tuple(Of String, String) = Await directoryDatabase.ReadContactNameAsync(presenterId, silentMode)
												If contactName Is Nothing = False Then
													presentersText.Add(contactName.Item1)
													allPresenters.Add(presenterId, contactName.Item1)
												End If
											Catch ex As Exception
											End Try
										End If
									Next
								End If
							End If
							Dim clockText As String = thisClock.ShowTitle
							' For example, title "Breakfast" with presenters A and B gives
							' "Breakfast (A, B)"; with no presenters the text is the title alone.
							If presentersText.Count > 0 Then clockText &= String.Format(" ({0})", String.Join(", ", presentersText))
							thisClock.TertiaryInformation = clockText
							clockInfos.Add(thisClock)
						Next
					End If
					Return New List(Of IScheduleElement)(clockInfos)
			End Select
			Return Nothing
		End Function


		Public Overloads Async Function ReadDeckItemsAsync(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, order As ReadDeckItemsOrderEnum) As Task(Of ObjectResult(Of List(Of MediaDeckItemExtended)))
#If DEBUG Then
			EnterMethod2
#End If
			#If DEBUG Then
				' This guard is compiled only in debug builds.
				If _MyriadDatabase Is Nothing Then
					ExitMethod2("No DB Object")
					Return New ObjectResult(Of List(Of MediaDeckItemExtended)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
				End If
			#End If
			Try

				Using myConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

					' A negative MediaId marks a packet whose reference is the negated id, and the
					' sign conditions let only one of the two LEFT JOINs match. Artist names are
					' joined with FOR XML PATH, each prefixed by ", ", and SUBSTRING from position
					' 3 strips the leading separator.
					Dim sqlText As String = "SELECT        MediaDeck.MediaId, MediaDeck.CategoryIndex, MediaDeck.CategoryNumber, MediaDeck.Position, MediaDeck.CurTimesTested, MediaDeck.AvgTimesTestedBeforeSchedule, MediaDeck.NumTimesInAverage, MediaDeck.CurTimesPlayed,
                ItemTitles.ItemTitle, SUBSTRING((SELECT ', '+Artists.ArtistName as [text()]
                                        FROM MediaArtists INNER JOIN 
                                                Artists ON MediaArtists.ArtistId = Artists.ArtistId 
                                        WHERE MediaId = MediaDeck.MediaId 
                                        ORDER BY ArtistIndex 
                                        FOR XML PATH('')),3,10000) AS ItemSubTitle, 
                Media.ExtroStart,
                MediaPackets.PacketName,
                (SELECT COUNT(MediaPacketItems.Reference) FROM MediaPacketItems WHERE MediaPacketItems.PacketReference=-MediaDeck.MediaId) as ItemCount                

FROM            MediaDeck 
LEFT JOIN  Media ON MediaDeck.MediaId>0 AND Media.MediaId=MediaDeck.MediaId 
LEFT JOIN  MediaPackets ON MediaDeck.MediaId<0 AND MediaPackets.PacketReference = -MediaDeck.MediaId
LEFT JOIN  ItemTitles ON Media.ItemTitleId = ItemTitles.ItemTitleId 

WHERE        (MediaDeck.StationId = @StationId) AND (MediaDeck.ItemType = @itemType) AND (MediaDeck.CategoryNumber = @categoryNumber) "

					' Any other order value adds no ORDER BY, so row order is left to the server.
					Select Case order
						Case ReadDeckItemsOrderEnum.Name
							sqlText &= " ORDER by ItemTitles.ItemTitle"
						Case ReadDeckItemsOrderEnum.Position
							sqlText &= " ORDER by Position"
					End Select
					Dim returnList As New List(Of MediaDeckItemExtended)
					Using cmd As New SqlCommand(sqlText, myConnection)
						cmd.Parameters.AddWithValue("@StationId", stationId)
						cmd.Parameters.AddWithValue("@itemType", CInt(itemType))
						cmd.Parameters.AddWithValue("@categoryNumber", categoryNumber)
						Using myReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
							While Await myReader.ReadAsync
								'CategoryIndex, Position, CurTimesTested, AvgTimesTestedBeforeSchedule, NumTimesInAverage, CurTimesPlayed,
								'ItemTitle, ItemSubTitle, ExtroStart,
								'StationID, MediaID, ItemType, CategoryNumber 
								Dim newItem As New MediaDeckItemExtended
								With newItem
									.MediaId = SafeItem(Of Integer)(myReader, "MediaID", 0)
									If .MediaId > 0 Then
										.ItemTitle = SafeItem(myReader, "ItemTitle")
										Dim itemSubTitle As String = SafeItem(myReader, "ItemSubTitle")
										' FOR XML PATH escapes characters such as & as entities,
										' so decoding is needed only when an & appears.
										If String.IsNullOrWhiteSpace(itemSubTitle) = False AndAlso itemSubTitle.IndexOf("&", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
											itemSubTitle = WebUtility.HtmlDecode(itemSubTitle)
										End If
										.ItemSubTitle = itemSubTitle
									Else
										' Packets have no Media or ItemTitles row. The title comes
										' from the packet name, and the subtitle from the count of
										' packet items.
										.ItemTitle = SafeItem(myReader, "PacketName")
										Dim itemCount As Integer = SafeItem(Of Integer)(myReader, "ItemCount", 0)
										.ItemSubTitle = String.Format(My.Resources.DatabaseResources.ValueItemsWithBracketsText, itemCount)
									End If
									' ExtroStart is stored in seconds, and a null value, as on
									' packets, becomes zero.
									.ExtroStart = TimeSpan.FromSeconds(SafeItem(Of Double)(myReader, "ExtroStart", 0))
									.StationId = stationId
									.ItemType = itemType
									' The shared helper fills the remaining deck columns from the
									' same row.
									FillMediaDeckItemFromReader(myReader, newItem)
								End With
								returnList.Add(newItem)
							End While
						End Using
					End Using
#If DEBUG Then
					ExitMethod2("Returning " & returnList.Count)
#End If
					Return New ObjectResult(Of List(Of MediaDeckItemExtended))(returnList)

				End Using

			Catch ex As Exception
				' Any failure, whether opening the connection or running the query, is reported
				' and returned as a failed result with its message and exception rather than
				' rethrown.
				Dim errorMessage As String = ReportError("opening a connection to the database to read the Scheduling Decks", ex, True)
#If DEBUG Then
				ExitMethod2()
#End If
				Return New ObjectResult(Of List(Of MediaDeckItemExtended))(errorMessage, ex)

			End Try

		End Function


	End Class
End Namespace
