' Copies selected metadata for a list of media items from the Songs and Links tables of a SQL
' Server database into the media items held by a MyriadDatabase, and writes back only the items
' whose values changed. The caller passes the ids, station and silent mode to the constructor,
' chooses fields through Params, can attach a ProgressClass, and then awaits RunImportAsync. That
' method builds one song query and one link query from the Params flags. For each id it reads the
' item, finds its row by HDReference, merges each enabled field through UpdateField or
' UpdateStringField, which share one edited flag, and saves the item. It returns the number of
' items saved and sets Failed when an exception escapes.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SqlClient

''' <summary>
''' Implements INotifyPropertyChanged so a bound view can follow MyriadDatabase, MediaIds, Params
''' and Progress as they change.
''' </summary>
Public Class ImportPlayout4Info
	Implements INotifyPropertyChanged

	Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Raises PropertyChanged for the given name. Passing Nothing, as the Params setter does, tells
	''' listeners that every property may have changed.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	''' <summary>
	''' Cleared at the start of each RunImportAsync run and set only when an exception leaves it. It
	''' stays False after a cancelled run or one the user stopped.
	''' </summary>
	Private _Failed As Boolean
	Public ReadOnly Property Failed As Boolean
		Get
			Return _Failed
		End Get
	End Property

	''' <summary>
	''' Station whose category, attribute, style and scheduling entries are read and written on each
	''' media item.
	''' </summary>
	Private _StationId As Integer
	Public ReadOnly Property StationId As Integer
		Get
			Return _StationId
		End Get
	End Property

	''' <summary>
	''' Stores the inputs without checking them. A Nothing or empty id list is rejected only when
	''' RunImportAsync starts.
	''' </summary>
	Public Sub New(mediaIds As List(Of Integer), myriadDatabase As MyriadDatabase, stationId As Integer, silentMode As Boolean)
		Me.MyriadDatabase = myriadDatabase
		Me.MediaIds = mediaIds
		_StationId = stationId
		_SilentMode = silentMode
	End Sub

	Private _MyriadDatabase As MyriadDatabase
	Public Property MyriadDatabase As MyriadDatabase
		Get
			Return _MyriadDatabase
		End Get
		Set(value As MyriadDatabase)
			' Assigns and notifies only when nothing is stored yet or when the new value differs
			' by Equals.
			If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
				_MyriadDatabase = value
				NotifyPropertyChanged("MyriadDatabase")
			End If
		End Set
	End Property

	Private _MediaIds As List(Of Integer)
	Public Property MediaIds As List(Of Integer)
		Get
			Return _MediaIds
		End Get
		Private Set(value As List(Of Integer))
			If _MediaIds Is Nothing OrElse Not _MediaIds.Equals(value) Then
				_MediaIds = value
				NotifyPropertyChanged("MediaIds")
			End If
		End Set
	End Property

	''' <summary>
	''' Declared WithEvents so a change to any import flag is forwarded as a change of Params by the
	''' handler below. The instance exists from construction, so flags can be set before
	''' RunImportAsync.
	''' </summary>
	Private WithEvents _Params As New ImportInfoFromPlayout4Params()
	Public Property Params As ImportInfoFromPlayout4Params
		Get
			Return _Params
		End Get
		Private Set(value As ImportInfoFromPlayout4Params)
			If _Params Is Nothing OrElse Not _Params.Equals(value) Then
				_Params = value
				NotifyPropertyChanged(Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' Optional. When it is Nothing the import runs with no progress display and no way to cancel.
	''' Its Cancel flag is polled while the queries are built and before each media item.
	''' </summary>
	Private _Progress As ProgressClass
	Public Property Progress As ProgressClass
		Get
			Return _Progress
		End Get
		Set(value As ProgressClass)
			If _Progress Is Nothing OrElse Not _Progress.Equals(value) Then
				_Progress = value
				NotifyPropertyChanged("Progress")
			End If
		End Set
	End Property

	''' <summary>
	''' When True, connections open in silent mode, failed writes are logged to the console and
	''' trace instead of asking the user, bound-item errors go to ReportError in silent mode, and
	''' items are written with the SilentMode flag.
	''' </summary>
	Private _SilentMode As Boolean

	''' <summary>
	''' Returns the reader's string for fieldName. It returns currentValue instead when SafeItem
	''' yields Nothing or when both values are blank, so a blank column never flags an edit against
	''' a blank value. isEdited is only ever set True here and never reset, so one flag gathers
	''' changes across many calls. Passing a literal False discards the flag.
	''' </summary>
	Private Function UpdateStringField(reader As SqlDataReader, fieldName As String, currentValue As String, ByRef isEdited As Boolean) As String
		Dim result As String = currentValue
		Dim temp As String = SafeItem(reader, fieldName, CStr(Nothing))
		If temp Is Nothing Then
			Return currentValue
		End If
		If String.IsNullOrWhiteSpace(temp) AndAlso String.IsNullOrWhiteSpace(currentValue) Then
			Return currentValue
		End If
		' String.Equals is ordinal and case-sensitive. For example, a current value "Rock" and a
		' column value "rock" returns "rock" and sets isEdited.
		If Not temp.Equals(currentValue) Then
			isEdited = True
		End If
		result = temp
		Return result
	End Function

	''' <summary>
	''' Value-type counterpart of UpdateStringField, but it always returns what SafeItem yields.
	''' SafeItem receives the type's default, so currentValue is used only for the comparison and is
	''' never a fallback. For example, if SafeItem yields 0 for "Throw" with currentValue 100, the
	''' call returns 0 and sets isEdited.
	''' </summary>
	Private Function UpdateField(Of t As Structure)(reader As SqlDataReader, fieldName As String, currentValue As t, ByRef isEdited As Boolean) As t
		Dim result As t = currentValue
		Dim temp As t = SafeItem(Of t)(reader, fieldName, Nothing)
		If Not temp.Equals(currentValue) Then
			isEdited = True
		End If
		result = temp
		Return result
	End Function

	''' <summary>
	''' Re-raises any change inside the Params object as a change of the Params property itself.
	''' </summary>
	Private Sub _Params_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Params.PropertyChanged
		NotifyPropertyChanged("Params")
	End Sub

	''' <summary>
	''' Returns the number of items written successfully. Cancelling through Progress, or answering
	''' No to the continue prompt, returns the count so far without setting Failed. An empty id list
	''' or any unhandled exception sets Failed and rethrows. Ids of zero or less, unreadable items
	''' and items with no matching row are skipped and not counted.
	''' </summary>
	Public Async Function RunImportAsync(databaseDescription As GaldeLio.Common6.DatabaseDescription) As Task(Of Integer)

		Const TRACENAME As String = "RunImportAsync"

		Dim traceMode As DebugMode = DebugMode.Normal
		' Trace entry, paired with ExitMethod2 in the Finally block, which logs the item count
		' however the method ends.
		EnterMethod2(traceMode, "", TRACENAME, "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Reports\Media\ImportPlayout4Info.vb", 91)
		_Failed = False
		Dim result As Integer
		Try
			Try
				' Rejects a Nothing or empty list before any connection opens. The outer Catch
				' sets Failed before this exception reaches the caller.
				If MediaIds Is Nothing OrElse Not MediaIds.Any Then Throw New InvalidOperationException(My.Resources.PlayoutStringResources.NoMediaItemsSpecifiedText)
				Using importConnection = Await MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(databaseDescription.DBName, _SilentMode)
					' A second connection is opened because the bound-item lookup runs its own
					' command while a reader from the first connection is still open. A
					' SqlConnection normally allows only one open reader at a time.
					Using updateSongConnection = Await MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(databaseDescription.DBName, _SilentMode)
						Dim copyMP3LinkFollowedBy As Boolean = False
						' Decides which attribute type a link's FollowSongTypes characters map to.
						' When the setting reads with no failure message, any nonzero value
						' selects ItemType and zero selects Category. When the read fails, the
						' flag stays False and Category is used.
						Dim r As DoubleResult = ReadNumericSettingResultFromDatabase(importConnection, "LinksUseFollowSongType", 99, True)
						If String.IsNullOrWhiteSpace(r.FailOrExceptionMessage) Then
							copyMP3LinkFollowedBy = Not r.Result.Equals(0.0R)
						End If
						Dim getSongSql As String = ""
						Dim getLinkSql As String = ""
						' Pass 1 builds the Songs query and pass 2 the Links query. Each selects
						' only the columns the enabled Params flags need. Each always starts with
						' LastEdited,LastEditedDate, so the list is never empty and every added
						' column can begin with a comma.
						For i As Integer = 1 To 2
							' Cancelling before the queries exist returns 0 without touching any
							' item.
							If Not Progress Is Nothing AndAlso Progress.Cancel Then Return result
							Dim s As String = "LastEdited,LastEditedDate"

							If i = 1 Then
								With Params
									If .ImportTitle Then s &= ",SongTitles.ItemTitle as ItemTitle"
									If .ImportArtists Then s &= ", Artists_1.ArtistName AS Artist1Name, Artists_2.ArtistName AS Artist2Name,Artists_3.ArtistName AS Artist3Name"
									If .ImportDisplayAs Then s &= ",DisplayTitle,DisplayBy"
									If .ImportAlbum Then s &= ",Albums.AlbumTitle"
									If .ImportBoundItems Then s &= ",[BoundItemType],[BoundItemNumber],[BoundItemPosition]"
								End With
							Else
								With Params
									If .ImportTitle Then s &= ",LinkSubType,ItemTitle,OtherInformation"
									If .ImportIsSweeper Then s &= ", IsSweeper"
									If .ImportLinkFollowedByAttributes Then s &= ",FollowSongTypes"
								End With
							End If
							With Params
								If .ImportDescription AndAlso i <> 1 Then s &= ", OtherInformation"
								' Category, throw depth, type, gender, era, styles and
								' characteristic columns are requested only under ImportItemType.
								' The merge below reads them under the same flag, so their own
								' flags have no effect without it.
								If .ImportItemType Then
									If .ImportCategory Then s &= ", Category, AlternateCategory"
									If .ImportThrowDepth Then s &= ", Throw"
									If .ImportType Then s &= ", Type"
									If .ImportGender Then s &= ", Gender"
									If .ImportEra Then s &= ", Era"
									' Styles are requested only in pass 1, so only the Songs query
									' selects them.
									If i = 1 AndAlso .ImportStylesAsTags Then s &= ", Styles"
									If .ImportCharacteristics Then
										s &= ",[CharacteristicStart1],[CharacteristicEnd1]
,[CharacteristicStart2],[CharacteristicEnd2]
,[CharacteristicStart3],[CharacteristicEnd3]
,[CharacteristicStart4],[CharacteristicEnd4]
,[CharacteristicStart5],[CharacteristicEnd5]"
									End If
								End If
								If .ImportYear Then
									s &= ",[Year]"
								End If
								If .ImportHourRestrictions Then
									s &= ",HourRestrictions1,HourRestrictions2,HourRestrictions3,HourRestrictions4,HourRestrictions5,HourRestrictions6,HourRestrictions7"
								End If
								If .ImportRunDates Then
									s &= ",StartDate,EndDate,KillDate"
								End If
								If .ImportCRTitle Then s &= ",MusicTitle"
								If .ImportCRISRC Then s &= ",ISRC"
								If .ImportCRPerformer Then s &= ",Performer"
								If .ImportCRRecordingNumber Then s &= ",RecordingNumber"
								If .ImportCRRecordLabel Then s &= ",RecordLabel"
								If .ImportCRComposer Then s &= ",Composer"
								If .ImportCRPublisher Then s &= ",Publisher"
								If .ImportCRPromoter Then s &= ",Promoter"
								If .ImportCRLicense Then s &= ",License"
								If .ImportCRLyricist Then s &= ",Lyricist"
								If .ImportCRCustom1 Then s &= ",CustomCopyright1"
								If .ImportCRCustom2 Then s &= ",CustomCopyright2"
								If .ImportCRCustom3 Then s &= ",CustomCopyright3"
							End With

							' With only ImportTitle and ImportYear set, pass 1 gives: SELECT
							' LastEdited,LastEditedDate,SongTitles.ItemTitle as ItemTitle,[Year]
							' FROM Songs LEFT OUTER JOIN SongTitles ON Songs.TitleNumber =
							' SongTitles.TitleNumber WHERE HDReference=@HDReference. Left joins
							' keep the song row even when its title, album or artist rows are
							' missing.
							If i = 1 Then
								s = "SELECT " & s & " FROM Songs "
								With Params
									If .ImportTitle Then
										s &= " LEFT OUTER JOIN SongTitles ON Songs.TitleNumber = SongTitles.TitleNumber "
									End If
									If .ImportAlbum Then
										s &= " LEFT OUTER JOIN Albums ON Songs.AlbumNumber = Albums.AlbumNumber"
									End If
									If .ImportArtists Then
										s &= " LEFT OUTER JOIN Artists AS Artists_1 ON Songs.ArtistNumber1 = Artists_1.ArtistNumber 
LEFT OUTER JOIN Artists AS Artists_2 ON Songs.ArtistNumber2 = Artists_2.ArtistNumber 
LEFT OUTER JOIN Artists AS Artists_3 ON Songs.ArtistNumber3 = Artists_3.ArtistNumber"
									End If
								End With
							Else
								s = "SELECT " & s & " FROM [Links]"
							End If
							' Both queries find the row by HDReference, which is matched against
							' the media id as invariant text. Only that value is a parameter; all
							' column text comes from fixed strings.
							s &= " WHERE HDReference=@HDReference"

							If i = 1 Then
								getSongSql = s
							Else
								getLinkSql = s
							End If
						Next
						' Each command is prepared once and reused for every media item by
						' resetting its @HDReference value.
						Using getSong As New SqlCommand(getSongSql, importConnection)
							getSong.Parameters.Add("@HDReference", SqlDbType.NVarChar)

							Using getLink As New SqlCommand(getLinkSql, importConnection)
								getLink.Parameters.Add("@HDReference", SqlDbType.NVarChar)

								' Ids are handled in list order. Each item is read, matched,
								' merged and written before the next one starts.
								For mediaIdIndex As Integer = 0 To _MediaIds.Count - 1
									If Not Progress Is Nothing Then
										If Progress.MultiLine Then
											Progress.AddAction(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.UpdatingMediaItem0EllipsisText, _MediaIds(mediaIdIndex)))
										Else
											' Single-line progress shows the share of items
											' started so far. At index 3 of 8 items it is 3 / 8 *
											' 100 = 37.5.
											Progress.CurrentActionProgress = CDbl(mediaIdIndex) / CDbl(_MediaIds.Count) * 100
											Progress.CurrentActionCaption = String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.UpdatingMediaItem0EllipsisText, _MediaIds(mediaIdIndex))
										End If
									End If

									' Ids of zero or less are skipped with no read, log entry or
									' count.
									If _MediaIds(mediaIdIndex) > 0 Then
										If Not Progress Is Nothing Then
											If Progress.Cancel Then
												' Cancelling leaves the item loop, and the method
												' then returns the count written so far.
												Exit For
											End If
										End If
										' A Nothing result is logged and the item skipped, so one
										' unreadable item does not stop the run.
										Dim mi As GaldeLio.MyriadMediaEngineCore6.MediaItem = MyriadDatabase.Media.ReadEntireItem(_MediaIds(mediaIdIndex), False)
										If mi Is Nothing Then
											Dim failMessage As String = String.Format("Failed to read Media Item {0}", ToInvariantString(_MediaIds(mediaIdIndex)))
											Append2(DebugMode.Normal, failMessage)
											Continue For
										End If
										Dim theCurrentMediaItem As GaldeLio.MyriadMediaEngineCore6.MediaItem = mi
										Dim gotSongInfo As Boolean = False
										Dim gotLinkInfo As Boolean = False
										' Tries at most three lookups and stops at the first row
										' found. Pass 1 uses the table that matches the item's
										' current type. Pass 2 tries Songs and pass 3 tries Links,
										' each unless pass 1 already tried that table. For
										' example, a Song with no Songs row skips pass 2 and tries
										' Links in pass 3. An item of any other type skips pass 1,
										' then tries Songs and then Links.
										For x As Integer = 1 To 3
											Dim getCommand As SqlCommand = Nothing
											Dim [getType] As GaldeLio.MyriadCore6.MediaItemTypes = CType(2, MediaItemTypes)
											Select Case x
												Case 1
													Select Case theCurrentMediaItem.ItemType
														Case GaldeLio.MyriadCore6.MediaItemTypes.Song
															gotSongInfo = True
															getCommand = getSong
															[getType] = MediaItemTypes.Song
														Case GaldeLio.MyriadCore6.MediaItemTypes.Link
															gotLinkInfo = True
															getCommand = getLink
															[getType] = MediaItemTypes.Link
														Case Else
															Continue For
													End Select
												Case 2
													If gotSongInfo Then Continue For
													getCommand = getSong
													[getType] = MediaItemTypes.Song
												Case 3
													If gotLinkInfo Then Continue For
													getCommand = getLink
													[getType] = MediaItemTypes.Link
											End Select
											If Not getCommand Is Nothing Then
												getCommand.Parameters("@HDReference").Value = ToInvariantString(theCurrentMediaItem.MediaId)
											End If
											' A Nothing reader moves on to the next table, and so
											' does a reader with no row.
											Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(getCommand, 5, 250)
												If reader Is Nothing Then Continue For
												If Await reader.ReadAsync Then
													' Gathers every change below, and the item is
													' written only if this ends True. Fields read with a
													' literal False as the flag do not set it
													' themselves, so their branches set it explicitly.
													Dim mediaItemWasEdited As Boolean = False
													Dim ItemNumber As Integer
													With Params
														If .ImportItemType Then
															' The item's type is set to the table its row came
															' from, so a Link found only in Songs becomes a
															' Song.
															If theCurrentMediaItem.ItemType <> [getType] Then
																theCurrentMediaItem.ItemType = [getType]
																mediaItemWasEdited = True
															End If
															If .ImportCategory Then
																Dim o As ItemAttribute = theCurrentMediaItem.GetAttributeItem(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category, 1)
																Dim category As Integer = UpdateField(reader, "Category", 0, mediaItemWasEdited)
																Dim throwDepth As Integer = 0
																If .ImportThrowDepth Then
																	' Throw depths below 1 become 100; for example, 0
																	' becomes 100.
																	throwDepth = UpdateField(reader, "Throw", 100, mediaItemWasEdited)
																	If throwDepth < 1 Then throwDepth = 100
																End If
																' The primary category, at index 1, is rewritten
																' when it is missing, when its number differs, or,
																' with ImportThrowDepth, when its throw depth
																' differs.
																If o Is Nothing OrElse o.AttributeNumber <> category OrElse (.ImportThrowDepth AndAlso o.ThrowDepth <> throwDepth) Then
																	Dim oi As ItemAttribute = theCurrentMediaItem.SetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category, category)
																	If Not oi Is Nothing Then
																		If .ImportThrowDepth Then
																			oi.ThrowDepth = throwDepth
																		End If
																	End If
																	mediaItemWasEdited = True
																End If
																' The alternate category goes into index 2 with the
																' same throw depth as the primary. It is compared
																' here rather than through UpdateField's flag.
																Dim o2 As ItemAttribute = theCurrentMediaItem.GetAttributeItem(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category, 2)
																Dim altCategory As Integer = UpdateField(reader, "AlternateCategory", 0, False)
																If o2 Is Nothing OrElse o2.AttributeNumber <> altCategory OrElse (.ImportThrowDepth AndAlso o2.ThrowDepth <> throwDepth) Then
																	Dim oi As ItemAttribute = theCurrentMediaItem.SetAttribute(New ItemAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category, 2, altCategory))
																	If Not oi Is Nothing Then
																		If .ImportThrowDepth Then
																			oi.ThrowDepth = throwDepth
																		End If
																	End If
																	mediaItemWasEdited = True
																End If
															End If

															If .ImportType Then
																Dim o As Integer = theCurrentMediaItem.GetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.ItemType)
																Dim x2 As Integer = UpdateField(reader, "Type", 0, mediaItemWasEdited)
																If x2 <> o Then
																	theCurrentMediaItem.SetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.ItemType, x2)
																	mediaItemWasEdited = True
																End If
															End If
															If .ImportGender Then
																Dim o As Integer = theCurrentMediaItem.GetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.Gender)
																Dim x2 As Integer = UpdateField(reader, "Gender", 0, mediaItemWasEdited)
																If x2 <> o Then
																	theCurrentMediaItem.SetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.Gender, x2)
																	mediaItemWasEdited = True
																End If
															End If
															If .ImportEra Then
																Dim o As Integer = theCurrentMediaItem.GetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.MusicEra)
																Dim x2 As Integer = UpdateField(reader, "Era", 0, mediaItemWasEdited)
																If x2 <> o Then
																	theCurrentMediaItem.SetFirstAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.MusicEra, x2)
																	mediaItemWasEdited = True
																End If
															End If
															' Only the CharacteristicStartN columns are read.
															' Each value N, from 1 to 5, is compared with the
															' first attribute of the matching Characteristic
															' type.
															If .ImportCharacteristics Then
																Dim attributesArray() As AttributeTypeInfo.AttributesTypeEnum = {
																	AttributeTypeInfo.AttributesTypeEnum.Characteristic1,
																	AttributeTypeInfo.AttributesTypeEnum.Characteristic2,
																	AttributeTypeInfo.AttributesTypeEnum.Characteristic3,
																	AttributeTypeInfo.AttributesTypeEnum.Characteristic4,
																	AttributeTypeInfo.AttributesTypeEnum.Characteristic5
																}
																For charaIndex As Integer = 0 To attributesArray.Count - 1
																	Dim o As Integer = theCurrentMediaItem.GetFirstAttribute(_StationId, attributesArray(charaIndex))
																	Dim x2 As Integer = UpdateField(reader, "CharacteristicStart" & ToInvariantString(charaIndex + 1), 0, mediaItemWasEdited)
																	If x2 <> o Then
																		theCurrentMediaItem.SetFirstAttribute(_StationId, attributesArray(charaIndex), x2)
																		mediaItemWasEdited = True
																	End If
																Next
															End If
															If .ImportStylesAsTags Then
																' Collects the station's existing style numbers so
																' that only missing styles are added. Styles already
																' on the item are never removed here.
																Dim styleList As List(Of Integer) = (From element As ItemAttribute In theCurrentMediaItem.ItemAttributes Where element.StationId = _StationId AndAlso element.AttributeType = AttributeTypeInfo.AttributesTypeEnum.MusicStyle Select element.AttributeNumber).ToList
																Dim styleIds As String = UpdateStringField(reader, "Styles", "", mediaItemWasEdited)
																If styleIds > "" Then
																	' Each non-blank character at 1-based position j
																	' means style j. For example, "X X" adds styles 1
																	' and 3 if they are absent.
																	For j As Integer = 1 To styleIds.Length
																		If Not String.IsNullOrWhiteSpace(styleIds.Substring(j - 1, 1)) Then
																			If Not styleList.Contains(j) Then
																				theCurrentMediaItem.AddAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.MusicStyle, j)
																				mediaItemWasEdited = True
																			End If
																		End If
																	Next
																End If
															End If
														End If
													End With

													With Params
														If .ImportTitle Then
															theCurrentMediaItem.ItemTitle = UpdateStringField(reader, "ItemTitle", theCurrentMediaItem.ItemTitle, mediaItemWasEdited)
														End If
													End With

													If [getType] = GaldeLio.MyriadCore6.MediaItemTypes.Song Then
														With Params
															If .ImportArtists Then
																' Each of the three artist columns replaces the name
																' at the same position when it differs under
																' current-culture comparison, and sets that ArtistId
																' to 0. When the item has fewer artists, AddArtist
																' is called with 0 and the name. Blank columns leave
																' the artists untouched.
																Dim art1 As String = UpdateStringField(reader, "Artist1Name", "", False)
																If art1 > "" Then
																	If theCurrentMediaItem.Artists.Count >= 1 Then
																		If Not theCurrentMediaItem.Artists(0).ArtistName.Equals(art1, StringComparison.CurrentCulture) Then
																			theCurrentMediaItem.Artists(0).ArtistId = 0
																			theCurrentMediaItem.Artists(0).ArtistName = art1
																			mediaItemWasEdited = True
																		End If
																	Else
																		theCurrentMediaItem.AddArtist(0, art1)
																		mediaItemWasEdited = True
																	End If
																End If

																art1 = UpdateStringField(reader, "Artist2Name", "", False)
																If art1 > "" Then
																	If theCurrentMediaItem.Artists.Count >= 2 Then
																		If Not theCurrentMediaItem.Artists(1).ArtistName.Equals(art1, StringComparison.CurrentCulture) Then
																			theCurrentMediaItem.Artists(1).ArtistId = 0
																			theCurrentMediaItem.Artists(1).ArtistName = art1
																			mediaItemWasEdited = True
																		End If
																	Else
																		theCurrentMediaItem.AddArtist(0, art1)
																		mediaItemWasEdited = True
																	End If
																End If

																art1 = UpdateStringField(reader, "Artist3Name", "", False)
																If art1 > "" Then
																	If theCurrentMediaItem.Artists.Count >= 3 Then
																		If Not theCurrentMediaItem.Artists(2).ArtistName.Equals(art1, StringComparison.CurrentCulture) Then
																			theCurrentMediaItem.Artists(2).ArtistId = 0
																			theCurrentMediaItem.Artists(2).ArtistName = art1
																			mediaItemWasEdited = True
																		End If
																	Else
																		theCurrentMediaItem.AddArtist(0, art1)
																		mediaItemWasEdited = True
																	End If
																End If
															End If

															If .ImportDisplayAs Then
																theCurrentMediaItem.DisplayAs = UpdateStringField(reader, "DisplayTitle", theCurrentMediaItem.DisplayAs, mediaItemWasEdited)
																theCurrentMediaItem.DisplayBy = UpdateStringField(reader, "DisplayBy", theCurrentMediaItem.DisplayBy, mediaItemWasEdited)
															End If

															If .ImportAlbum Then
																theCurrentMediaItem.AlbumTitle = UpdateStringField(reader, "AlbumTitle", theCurrentMediaItem.AlbumTitle, mediaItemWasEdited)
															End If
														End With
													End If

													If [getType] = MediaItemTypes.Link Then
														With Params
															If .ImportDescription Then
																theCurrentMediaItem.ItemDescription = UpdateStringField(reader, "OtherInformation", theCurrentMediaItem.ItemDescription, mediaItemWasEdited)
															End If
															If .ImportIsSweeper Then
																theCurrentMediaItem.IsSweeper = UpdateField(reader, "IsSweeper", theCurrentMediaItem.IsSweeper, mediaItemWasEdited)
															End If
															If .ImportLinkFollowedByAttributes Then
																' Makes sure a scheduling entry exists, creating one
																' for this station when the dictionary is empty. The
																' first value enumerated is then used.
																If theCurrentMediaItem.ItemScheduling Is Nothing Then theCurrentMediaItem.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
																If theCurrentMediaItem.ItemScheduling.Count = 0 Then
																	theCurrentMediaItem.ItemScheduling.Add(_StationId, New MediaItemScheduling(_StationId) With {.SchedulingInhibited = False})
																End If
																Dim sd As MediaItemScheduling = theCurrentMediaItem.ItemScheduling.Values.FirstOrDefault
																If sd.Restrictions Is Nothing Then sd.Restrictions = New MediaItemSchedulingRestrictions
																Dim add As String = UpdateStringField(reader, "FollowSongTypes", "", mediaItemWasEdited)
																' Each non-blank character at 0-based position j
																' becomes a followed-by attribute numbered j + 1, of
																' the type chosen from LinksUseFollowSongType. For
																' example, "  X" gives number 3. The list is rebuilt
																' rather than merged, and a blank column clears a
																' non-empty list.
																If Not String.IsNullOrWhiteSpace(add) Then
																	sd.Restrictions.ItemFollowedByAttributes = New List(Of SimpleItemAttribute)
																	Dim attributeType As AttributeTypeInfo.AttributesTypeEnum = If(copyMP3LinkFollowedBy, AttributeTypeInfo.AttributesTypeEnum.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category)
																	For j As Integer = 0 To add.Length - 1
																		If add.Substring(j, 1).Trim > "" Then
																			Dim newAttribute As New SimpleItemAttribute With {.AttributeType = attributeType, .AttributeNumber = j + 1}
																			sd.Restrictions.ItemFollowedByAttributes.Add(newAttribute)
																		End If
																	Next
																	mediaItemWasEdited = True
																ElseIf HasItems(sd.Restrictions.ItemFollowedByAttributes) Then
																	sd.Restrictions.ItemFollowedByAttributes = New List(Of SimpleItemAttribute)
																	mediaItemWasEdited = True
																End If
															End If
														End With
													End If

													With Params
														If .ImportYear Then
															' Only positive years are applied. Zero or a
															' negative value leaves the stored year as it is,
															' including Nothing.
															Dim year As Short = UpdateField(reader, "Year", 0S, False)
															If year > 0 Then
																If Not theCurrentMediaItem.FirstReleaseYear Is Nothing Then
																	If theCurrentMediaItem.FirstReleaseYear = year Then
																		'Do nothing
																	Else
																		theCurrentMediaItem.FirstReleaseYear = year
																		mediaItemWasEdited = True
																	End If
																Else
																	theCurrentMediaItem.FirstReleaseYear = year
																	mediaItemWasEdited = True
																End If
															End If
														End If
													End With

													' Checks the item's type after any change above, so
													' a Link retyped to Song from a Songs row is handled
													' here.
													If theCurrentMediaItem.ItemType = MediaItemTypes.Song AndAlso Params.ImportBoundItems Then
														Dim boundItemType As MyriadItemTypes = SafeItem(reader, "BoundItemType", CType(0, MyriadItemTypes))
														ItemNumber = SafeItem(reader, "BoundItemNumber", 0)
														Dim boundItemPosition As Double = Val(SafeItem(reader, "BoundItemPosition", 0))
														' Only bound type 3 is resolved. Any other value
														' leaves the bound item unchanged.
														If boundItemType <> 2 Then
															If boundItemType = 3 Then
																Try
																	' Runs on the second connection because the first
																	' still has the song reader open. The bound item
																	' number is turned into the HDReference of that
																	' Links row and parsed by Val. A result of 0 leaves
																	' the bound item unchanged.
																	Using getMediaId As New SqlCommand("SELECT HDReference FROM [Links] WHERE ItemNumber=@ItemNumber", updateSongConnection)
																		getMediaId.Parameters.AddWithValue("@ItemNumber", ItemNumber)
																		Dim boundMediaId As Double = Val(Await getMediaId.ExecuteScalarAsync)
																		If boundMediaId <> 0 Then
																			theCurrentMediaItem.BoundItemMediaId = CInt(boundMediaId)
																			theCurrentMediaItem.BoundItemPosition = CType(CInt(boundItemPosition), GaldeLio.MyriadMediaEngineCore6.MediaItem.BoundItemPositionEnum)
																			mediaItemWasEdited = True
																		End If
																	End Using
																Catch ex2 As Exception
																	' Lookup errors are reported, and the item's other
																	' changes are still written.
																	ReportError(String.Format(My.Resources.PlayoutStringResources.CheckingBoundInformationForSongMediaIdText, theCurrentMediaItem.MediaId), ex2, _SilentMode)
																End Try
															End If
														End If
													End If
													With Params
														If .ImportHourRestrictions Then
															If theCurrentMediaItem.ItemScheduling Is Nothing Then theCurrentMediaItem.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
															If theCurrentMediaItem.ItemScheduling.Count = 0 Then
																theCurrentMediaItem.ItemScheduling.Add(_StationId, New MediaItemScheduling(_StationId) With {.SchedulingInhibited = False})
															End If
															Dim sd As MediaItemScheduling = theCurrentMediaItem.ItemScheduling.Values.FirstOrDefault

															' Importing hour restrictions also clears
															' SchedulingInhibited, and that counts as an edit.
															If sd.SchedulingInhibited Then
																sd.SchedulingInhibited = False
																mediaItemWasEdited = True
															End If
															For dayIndex As Integer = 1 To 7
																Dim s As String = SafeItem(reader, "HourRestrictions" & ToInvariantString(dayIndex), "")
																For hourIndex As Integer = 0 To 23
																	' Hour h gets 0 when its letter (A for hour 0
																	' through X for hour 23) appears in the day's
																	' string, ignoring case, and 1 otherwise. For
																	' example, "ac" gives 0 for hours 0 and 2 and 1 for
																	' the other 22 hours.
																	Dim v As Integer = If(s.IndexOf(Chr(65 + hourIndex).ToString, StringComparison.CurrentCultureIgnoreCase) < 0, 1, 0)
																	' Missing day entries, keyed 1 to 7, are added. Hour
																	' values are written only into lists holding at
																	' least 23 entries, and only where they differ.
																	If Not sd.DayHourRestrictions.ContainsKey(dayIndex) Then sd.DayHourRestrictions.Add(dayIndex, New DayHourRestriction)
																	If sd.DayHourRestrictions(dayIndex).HourRestrictions.Count >= 23 AndAlso sd.DayHourRestrictions(dayIndex).HourRestrictions(hourIndex) <> v Then
																		sd.DayHourRestrictions(dayIndex).HourRestrictions(hourIndex) = v
																		mediaItemWasEdited = True
																	End If
																Next
															Next
														End If
													End With

													With Params
														If .ImportRunDates Then
															Dim RunStartDate As Date = UpdateField(reader, "StartDate", CDate(Nothing), False)
															' Only dates later than the default Date value are
															' applied, so the import never clears a stored
															' start, end or delete date.
															If RunStartDate > CDate(Nothing) Then
																If Not theCurrentMediaItem.StartDateTime Is Nothing Then
																	If RunStartDate = theCurrentMediaItem.StartDateTime Then
																		'Do nothing
																	Else
																		theCurrentMediaItem.StartDateTime = RunStartDate
																		mediaItemWasEdited = True
																	End If
																Else
																	theCurrentMediaItem.StartDateTime = RunStartDate
																	mediaItemWasEdited = True
																End If
															End If
															Dim RunEndDate As Date = UpdateField(reader, "EndDate", CDate(Nothing), False)
															If RunEndDate > CDate(Nothing) Then
																If Not theCurrentMediaItem.EndDateTime Is Nothing Then
																	If RunEndDate = theCurrentMediaItem.EndDateTime Then
																		'Do nothing
																	Else
																		theCurrentMediaItem.EndDateTime = RunEndDate
																		mediaItemWasEdited = True
																	End If
																Else
																	theCurrentMediaItem.EndDateTime = RunEndDate
																	mediaItemWasEdited = True
																End If
															End If
															Dim RunDeleteDate As Date = UpdateField(reader, "KillDate", CDate(Nothing), False)
															If RunDeleteDate > CDate(Nothing) Then
																If Not theCurrentMediaItem.DeleteDateTime Is Nothing Then
																	If RunDeleteDate = theCurrentMediaItem.DeleteDateTime Then
																		'Do nothing
																	Else
																		theCurrentMediaItem.DeleteDateTime = RunDeleteDate
																		mediaItemWasEdited = True
																	End If
																Else
																	theCurrentMediaItem.DeleteDateTime = RunDeleteDate
																	mediaItemWasEdited = True
																End If
															End If
														End If
													End With

													If theCurrentMediaItem.Copyright Is Nothing Then theCurrentMediaItem.Copyright = New MediaCopyright
													With theCurrentMediaItem.Copyright
														If Params.ImportCRTitle Then .CopyrightTitle = UpdateStringField(reader, "MusicTitle", .CopyrightTitle, mediaItemWasEdited)
														If Params.ImportCRPerformer Then .Performer = UpdateStringField(reader, "Performer", .Performer, mediaItemWasEdited)
														If Params.ImportCRComposer Then .Composer = UpdateStringField(reader, "Composer", .Composer, mediaItemWasEdited)
														If Params.ImportCRPublisher Then .Publisher = UpdateStringField(reader, "Publisher", .Publisher, mediaItemWasEdited)
														If Params.ImportCRLyricist Then .Lyricist = UpdateStringField(reader, "Lyricist", .Lyricist, mediaItemWasEdited)
														If Params.ImportCRPublisher Then .Publisher = UpdateStringField(reader, "Publisher", .Publisher, mediaItemWasEdited)
														If Params.ImportCRPromoter Then .Promoter = UpdateStringField(reader, "Promoter", .Promoter, mediaItemWasEdited)
														If Params.ImportCRISRC Then .ISRC = UpdateStringField(reader, "ISRC", .ISRC, mediaItemWasEdited)
														If Params.ImportCRRecordLabel Then .RecordLabel = UpdateStringField(reader, "RecordLabel", .RecordLabel, mediaItemWasEdited)
														If Params.ImportCRRecordingNumber Then .RecordingNumber = UpdateStringField(reader, "RecordingNumber", .RecordingNumber, mediaItemWasEdited)
														If Params.ImportCRLicense Then .License = UpdateStringField(reader, "License", .License, mediaItemWasEdited)
														If Params.ImportCRCustom1 Then .Custom1 = UpdateStringField(reader, "CustomCopyright1", .Custom1, mediaItemWasEdited)
														If Params.ImportCRCustom2 Then .Custom2 = UpdateStringField(reader, "CustomCopyright2", .Custom2, mediaItemWasEdited)
														If Params.ImportCRCustom3 Then .Custom3 = UpdateStringField(reader, "CustomCopyright3", .Custom3, mediaItemWasEdited)
													End With
													' Metadata is written only when the database's
													' WriteMetadataOnMassChange setting is on, and
													' silent mode is passed through as a flag.
													If mediaItemWasEdited Then
														Dim f As MyriadDatabaseCore6.MyriadMedia.WriteMediaItemFlags = 0
														If _MyriadDatabase.DatabaseSettings.Media.WriteMetadataOnMassChange Then f = f Or MyriadDatabaseCore6.MyriadMedia.WriteMediaItemFlags.WriteMetadata
														If _SilentMode Then f = f Or MyriadMedia.WriteMediaItemFlags.SilentMode
														If Not (MyriadDatabase.Media.WriteItem(theCurrentMediaItem, 65535, f)) Then
															Dim message As String = String.Format(My.Resources.PlayoutStringResources.ThereWasProblemUpdatingMediaItem0Text, theCurrentMediaItem.ToString)
															' In silent mode a failed write is logged and the
															' run continues. Otherwise the user is asked whether
															' to go on, and No returns the count so far.
															If _SilentMode Then
																Console.WriteLine(message)
																Append2(DebugMode.Normal, message)
															Else
																If System.Windows.MessageBox.Show(message & My.Resources.PlayoutStringResources.DoYouWantToContinueSuffixQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then Return result
															End If
														Else
															' Only successful writes count toward the result.
															result += 1
															If Not Progress Is Nothing Then
																If Progress.MultiLine Then
																	Progress.CurrentActionSuccess = GaldeLio.Common6.ProgressItem.SuccessEnum.Succeeded
																	Progress.CurrentActionProgress = 100
																End If
															End If
														End If
													End If
													' A row was found and handled, so the remaining
													' tables are not tried.
													Exit For
												End If
											End Using
										Next
									End If
								Next
							End Using
						End Using
					End Using
				End Using
			Catch ex As Exception
				' Marks the run as failed and rethrows with the original stack. The Finally block
				' still logs the count.
				_Failed = True
				Throw
			End Try
		Finally
			ExitMethod2(DebugMode.Normal, String.Format("{0} items modified", ToInvariantString(result)), TRACENAME, "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Reports\Media\ImportPlayout4Info.vb", 756)
		End Try
		Return result
	End Function

End Class
