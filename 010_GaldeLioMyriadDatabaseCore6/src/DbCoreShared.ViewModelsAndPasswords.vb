Imports System.Security.Cryptography
Imports System.Transactions
Imports System.Windows
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MediaItem
Imports GaldeLio.MyriadDatabaseCore6.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Utility
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports Microsoft.SqlServer.Management.Smo.Agent
Imports Newtonsoft.Json

Partial Public Class DbCoreShared


	''' <summary>
	''' Fills the view model's attribute properties by resolving each attribute number stored on its
	''' media item against the station's attribute definitions. It returns False only when item is
	''' Nothing. With no database or no media item it clears every attribute property and still
	''' returns True, so callers can treat "nothing to look up" as a successful reset.
	''' </summary>
	Public Shared Function SetMediaItemViewModelFromDatabase(item As MediaItemViewModel, databaseBase As IMyriadDatabaseBase, stationId As Integer, attributeStationId As Integer) As Boolean

		If item Is Nothing Then
			Return False
		End If

		If databaseBase Is Nothing OrElse item.MediaItem Is Nothing Then

			item.ItemTypeInfo = Nothing
			item.CategoryAttribute = Nothing
			item.SecondCategoryAttribute = Nothing
			item.TypeAttribute = Nothing
			item.GenderAttribute = Nothing
			item.EraAttribute = Nothing
			item.TagAttributes = Nothing

			item.EnergyAttribute = Nothing
			item.TempoAttribute = Nothing
			item.TextureAttribute = Nothing
			item.MoodAttribute = Nothing
			item.BurnoutAttribute = Nothing
			item.CharacteristicPercentages = Nothing

			Return True
		End If

		' A negative stationId falls back to station 0, and a negative attributeStationId is
		' looked up from that station. For example, (stationId -5, attributeStationId -1) becomes
		' station 0 with whatever attribute station GetStationAttributesId(0) returns. Both
		' resolved ids are stored on the item before any lookup.
		If stationId < 0 Then stationId = 0
		If attributeStationId < 0 Then
			attributeStationId = databaseBase.GetStationAttributesId(stationId)
		End If

		item.StationId = stationId
		item.AttributesStationId = attributeStationId

		Dim stationSettings = databaseBase.GetStationSettings(stationId, True)
		If stationSettings IsNot Nothing Then
			item.ItemTypeInfo = stationSettings.GetMyriadItemTypeDetails(item.MediaItem.ItemType)

			' The threshold is only written when the station enables it; otherwise the item keeps
			' whatever value it already held.
			If stationSettings.Library.UseRecentPlayWarningThreshold Then
				item.RecentPlayWarningThreshold = stationSettings.Library.RecentPlayWarningThreshold
			End If
		End If

		item.CategoryAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Category, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Category))

		' The second category is the category at position 2 on the media item, as opposed to
		' GetFirstAttribute used for every other single attribute.
		item.SecondCategoryAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Category, item.MediaItem.GetAttribute(attributeStationId, MyriadAttributeTypes.Category, 2))
		item.TypeAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Type, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Type))
		item.GenderAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Gender, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Gender))
		item.EraAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Era, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Era))


		item.EnergyAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Energy, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Energy))
		item.TempoAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Tempo, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Tempo))
		item.TextureAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Texture, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Texture))
		item.MoodAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Mood, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Mood))
		item.BurnoutAttribute = databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Burnout, item.MediaItem.GetFirstAttribute(attributeStationId, MyriadAttributeTypes.Burnout))

		' Characteristic percentages are only available from the concrete MyriadDatabase. For any
		' other IMyriadDatabaseBase implementation the property is left as it was, not cleared.
		Dim database = TryCast(databaseBase, MyriadDatabase)
		If database IsNot Nothing Then
			item.CharacteristicPercentages = database.GetCharacteristicPercentagesForMediaItem(item.MediaItem, attributeStationId)
		End If

		' Each Special attribute number becomes a tag, and numbers the station cannot resolve
		' (lookup returns Nothing) are dropped. An empty number list therefore yields an empty tag
		' list, while a Nothing list yields Nothing.
		Dim tagIds = item.MediaItem.GetAttributeNumbers(attributeStationId, MyriadAttributeTypes.Special)
		If tagIds IsNot Nothing Then
			item.TagAttributes = (From n In tagIds
								  Select databaseBase.GetStationAttribute(attributeStationId, item.MediaItem.ItemType,
			MyriadAttributeTypes.Special, n)).ToList().Where(Function(t) t IsNot Nothing).ToList()
		Else
			item.TagAttributes = Nothing
		End If

		Return True
	End Function


	''' <summary>
	''' Resolves display attributes for a log entry. The category comes from the log item's own
	''' CategoryNumber, and the remaining attributes come from its linked media item. Unlike the
	''' media-item version, a negative attribute station id becomes 0 rather than being looked up
	''' from a station.
	''' </summary>
	Public Shared Function SetLogItemViewModelFromDatabase(item As LogItemViewModel, databaseBase As IMyriadDatabaseBase,
														   attributesStationId As Integer) As Boolean

		If item Is Nothing Then
			Return False
		End If

		If attributesStationId < 0 Then attributesStationId = 0
		item.AttributesStationId = attributesStationId

		With item
			' With no database or log item only the category is cleared; the other attribute
			' properties keep their previous values.
			If databaseBase Is Nothing OrElse .LogItem Is Nothing Then
				.CategoryAttribute = Nothing
			Else
				' Category number -2 is not looked up in the database. Songs and web links get a
				' shared "(Simulcast)" attribute that is built once and cached in a shared field,
				' so every log item reuses the same instance; the web-link one is green. For other
				' item types with -2, CategoryAttribute is left unchanged.
				If item.CategoryNumber = -2 Then

					If item.LogItem.ItemType = MyriadItemTypes.Song Then
						If _SimulcastSongCategory Is Nothing Then
							_SimulcastSongCategory = New StationAttribute(-1, MediaItemTypes.Song, MyriadAttributeTypes.Category, -2, "(Simulcast)")
						End If
						.CategoryAttribute = _SimulcastSongCategory
					End If

					If .LogItem.ItemType = MyriadItemTypes.WebLink Then
						If _SimulcastLinkCategory Is Nothing Then
							_SimulcastLinkCategory = New StationAttribute(-1, MediaItemTypes.WebLink, MyriadAttributeTypes.Category, -2, "(Simulcast)") With {.BackColor = Colors.Green}
						End If
						.CategoryAttribute = _SimulcastLinkCategory
					End If

				ElseIf item.CategoryNumber = -101 Then

					' Category -101 on a song maps to a cached virtual category attribute. Other
					' item types with -101 leave CategoryAttribute unchanged.
					If item.LogItem.ItemType = MyriadItemTypes.Song Then
						If _VirtualSongCategory Is Nothing Then
							_VirtualSongCategory = GetNewVirtualCategoryStationAttribute(-1, MediaItemTypes.Song)
						End If
						.CategoryAttribute = _VirtualSongCategory
					End If

				Else
					.CategoryAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
					MyriadAttributeTypes.Category, .CategoryNumber)
				End If

				' Type, gender, era, characteristic and tag attributes need the linked media item.
				' Log items without one keep whatever values these properties already had.
				If .LogItem.MediaItem IsNot Nothing Then


					With item
						.TypeAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
						MyriadAttributeTypes.Type, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Type))
						.GenderAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
						MyriadAttributeTypes.Gender, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Gender))
						.EraAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
						MyriadAttributeTypes.Era, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Era))

						.EnergyAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
										MyriadAttributeTypes.Energy, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Energy))
						.TempoAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
										MyriadAttributeTypes.Tempo, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Tempo))
						.TextureAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
										MyriadAttributeTypes.Texture, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Texture))
						.MoodAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
										MyriadAttributeTypes.Mood, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Mood))
						.BurnoutAttribute = databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
										MyriadAttributeTypes.Burnout, .LogItem.MediaItem.GetFirstAttribute(attributesStationId, MyriadAttributeTypes.Burnout))

						Dim tagIds As List(Of Integer) = (.LogItem.MediaItem.GetAttributeNumbers(attributesStationId, MyriadAttributeTypes.Special))
						' HasItems means an empty tag list sets TagAttributes to Nothing, whereas
						' SetMediaItemViewModelFromDatabase would produce an empty list.
						' Unresolvable tag numbers are filtered out as there.
						If HasItems(tagIds) Then
							.TagAttributes = (From n In tagIds
											  Select databaseBase.GetStationAttribute(attributesStationId, .LogItem.ItemType,
													MyriadAttributeTypes.Special, n)).ToList().Where(Function(t) t IsNot Nothing).ToList()
						Else
							.TagAttributes = Nothing
						End If
					End With

				End If

			End If
		End With

		Return True
	End Function



	Public Shared Function CheckValidationCode(validationCode As String) As Boolean

		' Checks on validation code. This is used by a web script to let people make changes to Myriad.

		' Allows one minute either side of the current minute to account for clock discrepancies.

		If String.IsNullOrEmpty(validationCode) Then Return False

		' Tries the minute offsets -1, 0 and +1 in that order, hashing the UTC time formatted as
		' month, hour, day, four-digit year, minute. At 14:05 UTC the three candidates come from
		' 14:04, 14:05 and 14:06, and the first match returns True.
		Dim dif As Integer = -1

		Do
			Dim value = GetMD5CheckSum(Format(Date.UtcNow.AddMinutes(dif), "MMHHddyyyymm"))
			' Case is ignored, so a hash submitted in upper or lower case hex still matches.
			If validationCode.Equals(value, StringComparison.CurrentCultureIgnoreCase) Then
				Return True
			End If
			dif += 1
		Loop While dif <= 1

		Return False
	End Function


	Public Shared Sub NotificationSubscriberHelp(parent As FrameworkElement)
		MessageBox.Show(My.Resources.DatabaseResources.MyriadCanSendNotificationsLongInfoText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
	End Sub


	Public Shared Property DownloadTVClientCommand As Prism.Commands.DelegateCommand

	Public Shared Sub DownloadTeamViewerClient()

		EnterMethod2()

		Dim result = MessageBox.Show($"{My.Resources.DatabaseResources.ThisWillDownloadTeamviewerClientToAllowGaldeLioSupportEngineersToAssistYouText}{vbLf}{vbLf}{My.Resources.DatabaseResources.AreYouSureYouWantToContinueQuestionText}",
									 GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question)

		' The download page opens for any answer other than No.
		If result <> MessageBoxResult.No Then

			Helpers.ExecuteOpenUrl("https://vendor.example/tv")

		End If
	End Sub

	Private Const CRYPTO_PASSWORD As String = "<CRYPTO_PASSWORD>"
	Private Const CRYPTO_SALT As String = "<CRYPTO_SALT>"
	Private Const CRYPTO_INIT_VECTOR As String = "<CRYPTO_INIT_VECTOR>"

	''' <summary>
	''' Both methods use the same three constants, so text encrypted here only round-trips through
	''' DecryptPassword.
	''' </summary>
	Public Shared Function EncryptPassword(password As String) As String

		Return CryptoAES.Encrypt(password, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)

	End Function


	''' <summary>
	''' Blank input and any decryption failure both return Nothing, so callers cannot tell a corrupt
	''' value from a missing one.
	''' </summary>
	Public Shared Function DecryptPassword(encryptedPassword As String) As String

		If String.IsNullOrWhiteSpace(encryptedPassword) Then Return Nothing

		Try

			Return CryptoAES.Decrypt(encryptedPassword, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)

		Catch ex As Exception

			Return Nothing

		End Try

	End Function


	''' <summary>
	''' Builds per-item scheduling from an XML document whose "i" elements each carry an item id in
	''' "s" and a scheduling type in "t". A Nothing or empty string compares as not greater than "",
	''' so it returns an empty dictionary without parsing. Malformed XML as a whole throws from
	''' XElement.Parse, but a bad individual element is skipped by the per-element Try.
	''' </summary>
	Public Shared Function FillItemSchedulingFromAllSchedulingString(allScheduling As String) As Dictionary(Of Integer, MediaItemScheduling)

		Dim itemsDictionary As New Dictionary(Of Integer, MediaItemScheduling)

		If allScheduling > "" Then

			Dim allDetails As XElement = XElement.Parse(allScheduling)
			Dim oneItem As MediaItemScheduling
			Dim itemId As Integer
			Dim x As Integer
			Dim type As MediaItemScheduling.SchedulingItemTypeEnum

			For Each element In allDetails.Descendants("i")

				Try

					itemId = element.<s>.Value
					type = element.<t>.Value

					oneItem = Nothing
					' Several "i" elements with the same item id merge into one
					' MediaItemScheduling. An entry is created for every parsed element, even when
					' its type is not DayHourRestrictions and nothing else is filled in.
					If Not itemsDictionary.TryGetValue(itemId, oneItem) Then
						oneItem = New MediaItemScheduling(itemId)
						itemsDictionary.Add(itemId, oneItem)
					End If

					If type = MediaItemScheduling.SchedulingItemTypeEnum.DayHourRestrictions Then

						' Any non-zero "v" value marks the item's scheduling as inhibited, and 0
						' clears it.
						If element.<v>.Value IsNot Nothing Then
							x = element.<v>.Value
							oneItem.SchedulingInhibited = (x <> 0)
						End If

						' Set all inhibit values for individual hours on in DayHourRestrictionItems
						For n As Integer = 1 To 7
							' Elements v1 to v7 feed DayHourRestrictions indexes 1 to 7. Missing
							' or non-numeric values leave that entry untouched.
							Dim strDayHourValues As String = element.Element("v" & n)?.Value
							If strDayHourValues IsNot Nothing AndAlso IsNumeric(strDayHourValues) Then
								oneItem.DayHourRestrictions(n).SetDayHourRestrictionValue(CInt(strDayHourValues))
							End If
						Next

						' Get json stuff if there is any and set to specified parts of the restrictions object
						If element.<sv>.Value IsNot Nothing Then
							Dim str As String = element.<sv>.Value
							If str > "" Then
								Try
									Dim newSchedulingRestrictions As MediaItemSchedulingRestrictions = JsonConvert.DeserializeObject(Of MediaItemSchedulingRestrictions)(str)
									' The deserialized object replaces Restrictions as a whole. A
									' JSON "null" or an unparseable string keeps the existing
									' restrictions.
									If newSchedulingRestrictions IsNot Nothing Then
										oneItem.Restrictions = newSchedulingRestrictions
									End If
								Catch ex As Exception
									' Do nothing, but this is just in case the structure is dodgy
								End Try
							End If
						End If

					End If

				Catch ex As Exception

				End Try
			Next
		End If

		Return itemsDictionary

	End Function


	''' <summary>
	''' Opens a fresh connection and delegates the write to the overload that takes a connection.
	''' The Using block disposes the connection only after the awaited write finishes. Any
	''' exception, including failing to connect, is returned as a failed BooleanResult whose
	''' FailMessage comes from ReportError rather than being thrown.
	''' </summary>
	Public Shared Async Function WriteStationConnectionsAsync(database As MyriadDatabase, settingsStationId As Integer, connections As IList(Of SettingsBase)) As Task(Of BooleanResult)

		Try

			Using connection = Await database.GetNewDbConnectionAsync(False)

				Return Await WriteStationConnectionsAsync(database, connection, settingsStationId, connections)

			End Using

		Catch ex As Exception

			Return New BooleanResult(ex) With {.FailMessage = ReportError("getting a connection to the station database to write the Connections list", ex, True)}

		End Try

	End Function

End Class
