' Applies one set of mass-change settings to a list of media items, one item at a time, and
' returns how many item writes succeeded. The settings are first narrowed by schedulability and by
' the current user's permissions, and an optional hour-restriction preset is decoded once before
' the loop. Each item is read with only the extra data the chosen changes need, edited in memory,
' and written back with matching flags. When the item is or becomes an Advert, its Advert lines
' are then rewritten. Images are added or removed in the database during the edit step, before the
' item itself is written. A failure on one item is logged or prompted about, and the loop moves on
' unless the user declines to continue or cancellation is requested.
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadMedia

	Implements Media.IMedia, ComponentModel.INotifyPropertyChanged

	''' <summary>
	''' Writes a Mass Change of Media Items to the database
	''' </summary>
	''' <param name="attributesStationId">The Station ID to use when reading/writing Media Attributes</param>
	''' <param name="params">The parameters, including Media IDs, for the Items to Mass Change</param>
	''' <param name="silentMode">Silent Mode - if True, this function will not show any user prompts; if False, it will</param>
	''' <param name="progress">This Progress Class, if passed, will be used to update progress of the Mass Change</param>
	''' <param name="ct">This CancellationToken, when passed and subsequently cancelled, will indicate to this function that it should cancel what it is doing</param>
	''' <returns>The number of items successfully updated</returns>
	Public Async Function MassChangeMediaAsync(attributesStationId As Integer,
											   params As MassChangeMediaParams,
											   silentMode As Boolean,
											   progress As ProgressClass,
											   ct As CancellationToken) As Task(Of Integer)
		' These preconditions throw before tracing starts and before any item is touched. Callers
		' therefore get an exception rather than a zero count when there is nothing to change or
		' nothing selected.
		If params Is Nothing OrElse Not params.HasAnyChanges Then Throw New InvalidOperationException(My.Resources.DatabaseResources.NoMassChangeParametersWereSuppliedSoThereWereNoChangesToMakeText)
		If params.MediaIds Is Nothing OrElse params.MediaIds.Count = 0 Then Throw New InvalidOperationException(My.Resources.DatabaseResources.NoMediaItemsWereSelectedText)
		Const DebugName As String = NameOf(MassChangeMediaAsync)
		EnterMethod2(DebugMode.Database, "", DebugName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMediaMassChange.vb", 28)
		' This test uses the schedulability of the target type held in params. The per-item test
		' further down uses the item's own type after any type change has been applied.
		If Not params.IsItemTypeSchedulable Then
			' Do not allow changes to Allow Schedule and Apply Hour Restrictions fields if the selected type is not schedulable
			params.UseAllowScheduling = False
			params.UseApplyHourRestrictionsPreset = False
		End If
		' Because of the null-conditional chain, a missing user, permission set or General section
		' makes the condition Nothing, which If treats as False. In that case the restrictions
		' below are not applied. Only a user who is present and explicitly lacks the permission
		' has these options switched off.
		If Not MyriadDatabase.CurrentUser?.MyriadPermissions?.General?.CanSetMediaItemScheduling Then
			' If the user is not permitted to set scheduling permissions, prevent the mass change from affecting them. This should only happen on an Import
			With params
				.UseCategory = False
				.UseSecondaryCategory = False
				.UseType = False
				.UseGender = False
				.UseEra = False
				.UseEnergy = False
				.UseTempo = False
				.UseTexture = False
				.UseMood = False
				.UseBurnout = False
				' Setting TagsMode to None stops both tag lists from being processed, and it also
				' drops the Attributes term from the read flags computed for each item.
				.TagsMode = MassChangeMediaParams.TagsModeEnum.None
				.UseAllowScheduling = False
				.UseApplyHourRestrictionsPreset = False
				.UseAdvertPositionInBreak = False
				.UseAdvertAssignTailItem = False
			End With
		End If
		' This is declared outside the loop so the per-item catch block can include the item title
		' in its message.
		Dim currentItem As MediaItem = Nothing
		' count holds successful media item writes and is the return value. totalCount holds every
		' ID visited, including skipped or failed ones, and drives the progress percentage.
		Dim count As Integer = 0, totalCount As Integer = 0
		Try
			' One progress action is registered for the whole mass change. Each item then only
			' updates that action's caption and percentage.
			If progress IsNot Nothing Then progress.AddAction()
			Dim dctDayHourRestrictions As Dictionary(Of Integer, DayHourRestriction) = Nothing
			' For a target type of Advert the same preset is applied later in a different shape,
			' as an Advert line week assignment, so it is not decoded here.
			If params.UseApplyHourRestrictionsPreset AndAlso params.SelectedHourRestrictionPreset IsNot Nothing AndAlso params.ItemType <> MediaItemTypes.Advert Then
				' If not changing the Item Type to Advert, and the user is setting an Hour Restrictions Preset,
				' deserialise that Preset to get a Dictionary of Day Hour Restrictions objects that we'll use in this Mass Change
				Try
					Dim restrictions As List(Of DayHourRestriction) = JsonConvert.DeserializeObject(Of List(Of DayHourRestriction))(params.SelectedHourRestrictionPreset.PresetSettings)
					If restrictions IsNot Nothing Then
						Dim dct As New Dictionary(Of Integer, DayHourRestriction)
						For Each restriction As DayHourRestriction In restrictions
							' If the preset repeats a day of the week, the first entry for that
							' day is kept and later ones are ignored.
							If Not dct.ContainsKey(restriction.DayOfWeek) Then dct.Add(restriction.DayOfWeek, restriction)
						Next
						' The preset is used only when it covers seven distinct days. For example,
						' a list with one day given twice and another day missing yields six keys,
						' so dctDayHourRestrictions stays Nothing and no hour restrictions are
						' applied to any item.
						If dct.Count = 7 Then dctDayHourRestrictions = dct
					End If
				Catch ex As Exception
					' We won't show the user an error if there was a problem loading the Preset from JSON and we'll just carry on
				End Try
			End If
			For Each mediaId As Integer In params.MediaIds
				' Cancellation is checked only at the start of each item, so an item already being
				' processed finishes. The count returned then covers only the items done so far.
				If ct.IsCancellationRequested Then Exit For
				totalCount += 1
				Try
					If progress IsNot Nothing Then
						progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.UpdatingMediaItem0EllipsisText, ToInvariantString(mediaId))
						' Progress is the share of IDs visited so far. For example, with four IDs
						' the third one reports 3 / 4 * 100 = 75.
						progress.CurrentActionProgress = totalCount / params.MediaIds.Count * 100
					End If
					' Scheduling and Notes are always read. Each flag added below pulls in one
					' more set of data so the later write does not overwrite it with empty values.
					Dim additionalInfo As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.Scheduling Or MediaItemAdditionalInfoEnum.Notes
					If params.UseAlbumTitle Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.AlbumTitle 'If we don't have this bit, Album Title will be reset
					If params.UseCategory OrElse params.UseSecondaryCategory OrElse params.UseType OrElse params.UseGender OrElse params.UseEra OrElse params.UseEnergy OrElse params.UseTempo OrElse params.UseTexture OrElse params.UseMood OrElse params.UseBurnout OrElse params.TagsMode <> MassChangeMediaParams.TagsModeEnum.None Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Attributes
					If params.HasNotesChanges Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.NoteDocuments
					If params.HasCopyrightChanges Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.CopyrightInfo
					If params.CustomFields IsNot Nothing AndAlso params.CustomFields.Count > 0 Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.CustomFields
					' ItemSchedule is also added later per item, whenever scheduling is changed or
					' cleared, because additionalInfo is rebuilt for each item.
					If params.UseAllowScheduling Or params.UseApplyHourRestrictionsPreset Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.ItemSchedule
					' Attributes are edited below whenever the type or tags change, and Levels are
					' read by the soft-normalisation step further down.
					additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Attributes Or MediaItemAdditionalInfoEnum.Levels 'We need these always in a Mass Change
					currentItem = _MyriadDatabase.Media.ReadItem(mediaId, attributesStationId, additionalInfo, False, True)
					' When an item cannot be read, or is not marked as saved, it is skipped
					' without being counted. Answering No to the prompt stops the whole run, and
					' the count so far is returned.
					If currentItem Is Nothing OrElse Not currentItem.SavedInDatabase Then
						If silentMode Then
							Append2(DebugMode.Database, String.Format("Media Item {0} could not be read from the database, and therefore could not be updated.", ToInvariantString(mediaId)))
						Else
							If MessageBox.Show(String.Format("{0}{1}{1}{2}", String.Format(My.Resources.DatabaseResources.MediaItem0CouldNotBeReadFromDatabaseThereforeCouldNotBeUpdatedText, ToInvariantString(mediaId)), Environment.NewLine, Localisation.My.Resources.GeneralResources.DoYouWantToContinuePromptText),
							   GetApplicationTitle() & " - Mass Change", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Exit For
						End If
						Continue For
					End If

					Dim currentAdvert As Advert = Nothing
					' The type is captured before params can change it. The Advert clean-up
					' further down needs to know whether the item started out as an Advert.
					Dim originalItemType As MediaItemTypes = currentItem.ItemType
					' If changing the Item Type to Advert, get the Advert information here
					If originalItemType = MediaItemTypes.Advert OrElse (params.UseItemType AndAlso params.ItemType = MediaItemTypes.Advert) Then
						' The Advert record is loaded both when the item already is an Advert and
						' when it is about to become one, since both Advert branches below edit
						' its Lines.
						currentAdvert = Await MyriadDatabase.AdvertsStorage.ReadAdvertAsync(currentItem.MediaId, Nothing, False, True)
					End If

					' IngestCategoryName is cleared on every item. It is set to an empty string
					' only when a category change is applied.
					currentItem.IngestCategoryName = Nothing
					' Write the changes to the Media Item object, depending on the parameters
					With params
						If .UseItemTitle Then currentItem.ItemTitle = .ItemTitle
						If .UseRemoveArtist Then
							' Iterating backwards lets RemoveAt run without skipping the element
							' that shifts into the removed slot. The name match ignores case.
							For i As Integer = currentItem.Artists.Count - 1 To 0 Step -1
								If String.Compare(currentItem.Artists(i).ArtistName, .RemoveArtistName, True) = 0 Then
									currentItem.Artists.RemoveAt(i)
								End If
							Next
						End If
						If .UseAddArtist Then
							' Removal runs before addition. So removing and adding the same name
							' leaves exactly one artist of that name, and ReplaceAll empties the
							' list before the new artist is added.
							If .AddArtistType = MassChangeMediaParams.AddArtistTypeEnum.ReplaceAll Then currentItem.Artists.Clear()
							currentItem.AddArtist(New ArtistInfo(0, .AddArtistName))
						End If
						If .UseDescription Then currentItem.ItemDescription = .Description
						If .UseDisplayAs Then currentItem.DisplayAs = .DisplayAs
						If .UseDisplayBy Then currentItem.DisplayBy = .DisplayBy
						' Category, attribute and tag changes all sit inside this block. They take
						' effect only when UseItemType is set, even if their own flags are on.
						If .UseItemType Then
							If currentItem.ItemType <> .ItemType Then
								currentItem.ItemType = .ItemType
								' A real type change wipes every attribute, so the settings below
								' are applied to an empty attribute list.
								currentItem.ItemAttributes.Clear()
							End If
							If .UseCategory Then
								' The primary category is written when it is being cleared (0),
								' when the secondary category is also changing, or when
								' HasAttribute reports the item lacks that category. Otherwise the
								' existing category is left in place.
								If .Category = 0 OrElse .UseSecondaryCategory OrElse Not currentItem.HasAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, .Category) Then
									currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, .Category)
								End If
								currentItem.IngestCategoryName = ""
							End If
							If .UseSecondaryCategory Then
								If .SecondaryCategory = 0 OrElse .UseCategory OrElse Not currentItem.HasAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, .SecondaryCategory) Then
									' The secondary category goes through SetAttribute with 2 as
									' its third argument. The primary goes through
									' SetFirstAttribute instead, and the skip test mirrors the
									' primary one.
									currentItem.SetAttribute(New MyriadMediaEngineCore6.ItemAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, 2, .SecondaryCategory))
								End If
							End If
							If .UseType Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Type, .Type)
							End If
							If .UseGender Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Gender, .Gender)
							End If
							If .UseEra Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Era, .Era)
							End If
							If .UseEnergy Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Energy, .Energy)
							End If
							If .UseTempo Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tempo, .Tempo)
							End If
							If .UseTexture Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Texture, .Texture)
							End If
							If .UseMood Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Mood, .Mood)
							End If
							If .UseBurnout Then
								currentItem.SetFirstAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Burnout, .Burnout)
							End If
							If .TagsMode <> MassChangeMediaParams.TagsModeEnum.None Then
								If .StationTags IsNot Nothing Then
									' Only station tags marked as selected are used, and each one
									' is added with its chosen level. Remove mode ignores the
									' level.
									For Each tag As SelectableStationAttribute In .StationTags.Where(Function(t) t.IsSelected)
										Select Case .TagsMode
											Case MassChangeMediaParams.TagsModeEnum.Add
												If currentItem.AddAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tag, tag.Attribute.AttributeNumber, tag.SelectedLevel) IsNot Nothing Then
												End If
											Case MassChangeMediaParams.TagsModeEnum.Remove
												currentItem.RemoveAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tag, tag.Attribute.AttributeNumber)
										End Select
									Next
								End If
								If .TagsToChange IsNot Nothing Then
									' Plain tag numbers are processed in the same mode as the
									' station tags, and they are always added at level 0.
									For Each tagNum As Integer In .TagsToChange
										Select Case .TagsMode
											Case MassChangeMediaParams.TagsModeEnum.Add
												If currentItem.AddAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tag, tagNum, 0) IsNot Nothing Then
												End If
											Case MassChangeMediaParams.TagsModeEnum.Remove
												currentItem.RemoveAttribute(.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Tag, tagNum)
										End Select
									Next
								End If
							End If
						End If
						If .UseSetAsSweeper Then currentItem.IsSweeper = .SetAsSweeper
						If .UseEndingType Then currentItem.Ending = .EndingType
						' The item's own type is used here, after any type change has been
						' applied. So a type switched to a non-schedulable one loses its
						' scheduling below.
						If currentItem.IsItemTypeSchedulable Then
							If .UseAllowScheduling Then
								If currentItem.ItemScheduling IsNot Nothing Then
									' The hour-restriction preset reaches media scheduling only
									' under UseAllowScheduling, and only when the item already has
									' a scheduling dictionary and the preset produced seven days.
									Dim scheduling As MediaItemScheduling = currentItem.GetScheduling(.AttributesStationId, True)
									If .UseAllowScheduling Then scheduling.SchedulingInhibited = Not .AllowScheduling
									If .UseApplyHourRestrictionsPreset AndAlso dctDayHourRestrictions IsNot Nothing Then scheduling.DayHourRestrictions = dctDayHourRestrictions
								End If
								additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.ItemSchedule
							End If
						Else
							' Clear the Scheduling if the Item Type is not schedulable
							currentItem.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
							' ItemSchedule is added so that the emptied dictionary is actually
							' written and the stored scheduling is removed.
							additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.ItemSchedule
						End If
						If .NoteChangeType = MassChangeMediaParams.ChangeNoteTypeEnum.PurgeAll Then
							' A backward loop is used for safe removal. Only notes whose type
							' matches the selected note type are purged, and notes of other types
							' stay.
							For i As Integer = currentItem.Notes.Count - 1 To 0 Step -1
								If CType(currentItem.Notes(i), ItemNote).NoteType = .NoteType.NoteType Then currentItem.Notes.RemoveAt(i)
							Next
						ElseIf .NoteChangeType = MassChangeMediaParams.ChangeNoteTypeEnum.Add Then
							' The same ItemNote instances from params are stamped with the
							' selected type and added to every item in the run.
							For Each note As ItemNote In .Notes
								note.NoteType = .NoteType.NoteType
							Next
							currentItem.Notes.AddRange(.Notes)
						End If
						If .HasCopyrightChanges Then
							additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.CopyrightInfo Or MediaItemAdditionalInfoEnum.CopyrightArtists
							Dim cr As MediaCopyright = currentItem.Copyright
							If .UseCRTitle Then cr.CopyrightTitle = .Copyright.CopyrightTitle
							If .UseCRPerformer Then cr.Performer = .Copyright.Performer
							If .UseCRRecordingNumber Then cr.RecordingNumber = .Copyright.RecordingNumber
							If .UseCRRecordLabel Then cr.RecordLabel = .Copyright.RecordLabel
							If .UseCRComposer Then cr.Composer = .Copyright.Composer
							If .UseCRPublisher Then cr.Publisher = .Copyright.Publisher
							If .UseCRPRS Then cr.PRS = .Copyright.PRS
							If .UseCRCustom1 Then cr.Custom1 = .Copyright.Custom1
							If .UseCRCustom2 Then cr.Custom2 = .Copyright.Custom2
							If .UseCRCustom3 Then cr.Custom3 = .Copyright.Custom3
							If .UseCRCustom4 Then cr.Custom4 = .Copyright.Custom4
							If .UseCRISRC Then cr.ISRC = .Copyright.ISRC
							If .UseCRLicense Then cr.License = .Copyright.License
							If .UseCRLyricist Then cr.Lyricist = .Copyright.Lyricist
							If .UseCRPromoter Then cr.Promoter = .Copyright.Promoter
							If .UseCRAddress Then cr.Address = .Copyright.Address
							If .Copyright.HasMusicDurationOverride Then cr.MusicDuration = .Copyright.MusicDuration
							If .Copyright.HasTotalDurationOverride Then cr.TotalDuration = .Copyright.TotalDuration
							currentItem.Copyright = cr
						Else
							currentItem.Copyright = Nothing
						End If
						If .ClearSoftNormalisation AndAlso currentItem.Levels IsNot Nothing Then currentItem.Levels.CustomGaindB = Nothing
						If .UseBoundItems Then
							' A bound position of 0 means no binding, so the bound media ID is
							' cleared. Any other position takes the ID from params.
							If .BoundItemPosition = 0 Then
								currentItem.BoundItemMediaId = Nothing
							Else
								currentItem.BoundItemMediaId = .BoundItemMediaId
							End If
							currentItem.BoundItemPosition = .BoundItemPosition
						End If
						If .UseTimeStretch Then
							' TimeStretchOption stores 0 when time-stretch is allowed and -1 when
							' it is not.
							currentItem.TimeStretchOption = If(.TimeStretchAllowed, 0, -1)
						End If
						If .UseAlbumTitle Then currentItem.AlbumTitle = .AlbumTitle
						If .UseFirstReleaseYear Then currentItem.FirstReleaseYear = .FirstReleaseYear
						If .UseOutCue Then currentItem.OutCue = .OutCue
						' The three date blocks run in order and keep start no later than end and
						' delete no earlier than either. For example, setting start to day 10
						' while end is day 5 moves end to day 10.
						If .UseStartDateTime Then
							currentItem.StartDateTime = .StartDateTime
							If currentItem.StartDateTime IsNot Nothing Then
								If currentItem.StartDateTime IsNot Nothing AndAlso currentItem.EndDateTime < currentItem.StartDateTime Then
									currentItem.EndDateTime = currentItem.StartDateTime
								End If
							End If
							If currentItem.DeleteDateTime IsNot Nothing AndAlso currentItem.DeleteDateTime < currentItem.StartDateTime Then currentItem.DeleteDateTime = currentItem.StartDateTime
						End If
						' When start and end are both set with end earlier than start, this later
						' block wins. Start is pulled back to the new end.
						If .UseEndDateTime Then
							currentItem.EndDateTime = .EndDateTime
							If currentItem.EndDateTime IsNot Nothing Then
								If currentItem.StartDateTime IsNot Nothing AndAlso currentItem.StartDateTime > currentItem.EndDateTime Then
									currentItem.StartDateTime = currentItem.EndDateTime
								End If
							End If
							If currentItem.DeleteDateTime IsNot Nothing AndAlso currentItem.DeleteDateTime < currentItem.EndDateTime Then currentItem.DeleteDateTime = currentItem.EndDateTime
						End If
						If .UseDeleteDateTime Then
							currentItem.DeleteDateTime = .DeleteDateTime
							' A new delete date pulls both start and end back so that neither
							' falls after it.
							If currentItem.DeleteDateTime IsNot Nothing Then
								If currentItem.StartDateTime IsNot Nothing AndAlso currentItem.StartDateTime > currentItem.DeleteDateTime Then
									currentItem.StartDateTime = currentItem.DeleteDateTime
								End If
								If currentItem.EndDateTime IsNot Nothing AndAlso currentItem.EndDateTime > currentItem.DeleteDateTime Then
									currentItem.EndDateTime = currentItem.DeleteDateTime
								End If
							End If
						End If
						' CustomColours decides whether colours are touched at all.
						' UseCustomColours then chooses between the supplied colours and the
						' defaults.
						If .CustomColours Then
							If .UseCustomColours Then
								currentItem.TextColor = .TextColor
								currentItem.BackColor = .BackColor
							Else
								currentItem.TextColor = MediaItem.DefaultTextColor
								currentItem.BackColor = MediaItem.DefaultBackColor
							End If
						End If

						' A missing CustomFields list is treated as empty. Only enabled fields are
						' written, each as an invariant-culture string that overwrites or adds its
						' key.
						For Each field As MassChangeCustomField In If(.CustomFields, Enumerable.Empty(Of MassChangeCustomField)())
							If field.IsEnabled Then
								Dim sMediaFieldValue As String = ""
								Select Case field.FieldType.FieldValueType
									Case MediaFieldValueTypeEnum.String
										sMediaFieldValue = field.Value
									Case MediaFieldValueTypeEnum.Integer
										sMediaFieldValue = ToInvariantString(field.IntegerValue)
									Case MediaFieldValueTypeEnum.Double
										sMediaFieldValue = ToInvariantString(field.NumberValue)
									Case MediaFieldValueTypeEnum.Boolean
										' The If yields the Integer 1 or 0, which is stored
										' through implicit conversion as the text "1" or "0".
										sMediaFieldValue = If(field.BooleanValue, 1, 0)
								End Select
								If currentItem.CustomFields.ContainsKey(field.FieldType.FieldType) Then
									currentItem.CustomFields(field.FieldType.FieldType) = sMediaFieldValue
								Else
									currentItem.CustomFields.Add(field.FieldType.FieldType, sMediaFieldValue)
								End If
							End If
						Next

						Select Case .ImagesType
							Case MassChangeMediaParams.ImagesTypeEnum.Add
								If HasItems(.Images) Then
									Dim selectableImages As IEnumerable(Of Byte()) = .Images.Where(Function(i) i IsNot Nothing)
									If selectableImages.Any Then
										' New images are numbered after the existing ones. For
										' example, an item with two images that gets two more
										' stores them at positions 3 and 4.
										Dim iCount As Integer = MyriadDatabase.Media.ReadItemImages(mediaId, False).Count + 1
										For Each imageData As Byte() In selectableImages
											Using ms As New MemoryStream(imageData)
												' Images are imported straight into the database by
												' media ID. They are stored even if the item write
												' that follows fails.
												MyriadDatabase.Media.ImportImageForMediaItemFromStream(mediaId, ms, iCount)
											End Using
											iCount += 1
										Next
									End If
								End If
							Case MassChangeMediaParams.ImagesTypeEnum.RemoveAll
								Dim iCount As Integer = MyriadDatabase.Media.ReadItemImages(mediaId, False).Count
								' Images are removed from the highest position down to 1, so that
								' all of them are removed.
								For n As Integer = iCount To 1 Step -1
									Await MyriadDatabase.Media.RemoveItemImageAsync(mediaId, n, True)
								Next
						End Select
					End With
					Dim writeFlags As WriteMediaItemFlags = WriteMediaItemFlags.None
					If silentMode Then writeFlags = writeFlags Or WriteMediaItemFlags.SilentMode
					' Metadata is written back to the audio file only when the database-wide media
					' setting asks for it on mass changes.
					If _MyriadDatabase.DatabaseSettings.Media.WriteMetadataOnMassChange Then writeFlags = writeFlags Or WriteMediaItemFlags.WriteMetadataToFile
					If Not _MyriadDatabase.Media.WriteItem(currentItem, additionalInfo, writeFlags) Then
						If silentMode Then
							Append2(DebugMode.Database, String.Format("There was a problem updating the Media Item {0} - '{1}'.", ToInvariantString(mediaId), currentItem?.ItemTitle))
						Else
							If MessageBox.Show(String.Format(My.Resources.DatabaseResources.ThereWasProblemUpdatingMediaItem01223Text, ToInvariantString(mediaId), currentItem?.ItemTitle, Environment.NewLine, Localisation.My.Resources.GeneralResources.DoYouWantToContinuePromptText),
										   GetApplicationTitle() & " - Mass Change", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Exit For
						End If
					Else
						' Only a successful media item write counts. An Advert line failure below
						' is reported but does not reduce the count.
						count += 1
					End If

					' Now update the Advert
					Dim updateAdvert As Boolean = False
					' An item that was an Advert and is changed to another type keeps its Advert
					' record, but all of its lines are cleared.
					If originalItemType = MediaItemTypes.Advert AndAlso params.UseItemType AndAlso params.ItemType <> MediaItemTypes.Advert Then
						' Changing Item Type from Advert, remove Advert programming
						If currentAdvert IsNot Nothing Then
							updateAdvert = True
							currentAdvert.Lines.Clear() 'This will clear all the Advert Lines including programming and restrictions
						End If
					ElseIf params.UseItemType AndAlso params.ItemType = MediaItemTypes.Advert Then
						' Changing Item Type to Advert, set up default programming
						' If applying the Hour restrictions preset, the preset will be applied to the Advert Line's week assignment
						Dim attributesStationIdAdvert As Integer = _MyriadDatabase.GetStationAdvertLinesId(params.StationId.Value)
						If params.UseAllowScheduling Then
							' Allowing scheduling makes sure a line exists for this station.
							' Disallowing it removes that station's lines, and marks the Advert
							' for saving only if something was removed.
							If params.AllowScheduling Then
								' Live programming
								Dim advertLine As AdvertLine = currentAdvert.Lines.FirstOrDefault(Function(a) a.StationId = attributesStationIdAdvert)
								If advertLine Is Nothing Then
									advertLine = New AdvertLine With {.StationId = attributesStationIdAdvert}
									currentAdvert.Lines.Add(advertLine)
								End If
								If params.UseAdvertStartDateTime OrElse params.UseAdvertEndDateTime Then
									For Each line As AdvertLine In currentAdvert.Lines
										If line.StationId = attributesStationIdAdvert Then
											' Dates entered in local time are stored on the line
											' as UTC, on every line for this station.
											If params.UseAdvertStartDateTime AndAlso params.AdvertStartDateTime IsNot Nothing Then line.StartDateUtc = params.AdvertStartDateTime.Value.ToUniversalTime
											If params.UseAdvertEndDateTime AndAlso params.AdvertEndDateTime IsNot Nothing Then line.EndDateUtc = params.AdvertEndDateTime.Value.ToUniversalTime
										End If
									Next
									updateAdvert = True
								End If
								If params.UseAdvertPositionInBreak Then
									advertLine.PositionInBreak = params.AdvertPositionInBreak
									' A tail item applies only to FirstInBreak positions. Every
									' other position turns the tail off, and the tail ID is reset
									' to 0 whenever the tail is off.
									If advertLine.PositionInBreak = AdvertLine.PositionInBreakEnum.FirstInBreak Then
										advertLine.UseTailMediaItem = params.UseAdvertAssignTailItem
										If advertLine.UseTailMediaItem Then
											advertLine.TailMediaId = params.AdvertTailMediaId
										End If
									Else
										advertLine.UseTailMediaItem = False
									End If
									If Not advertLine.UseTailMediaItem Then advertLine.TailMediaId = 0
									updateAdvert = True
								End If
							ElseIf currentAdvert.Lines.Count > 0 AndAlso currentAdvert.Lines.RemoveAll(Function(l) l.StationId = attributesStationIdAdvert) > 0 Then
								updateAdvert = True
							End If
						End If
						If params.UseApplyHourRestrictionsPreset AndAlso params.SelectedHourRestrictionPreset IsNot Nothing Then
							' Deserialise the Selected Preset into a Week Assignment object
							Dim weekAssignment As AdvertLineWeekAssignment = JsonConvert.DeserializeObject(Of AdvertLineWeekAssignment)(params.SelectedHourRestrictionPreset.PresetSettings)
							If weekAssignment IsNot Nothing Then
								' CheckDaysAllExist is called on the preset before each line day
								' looks up its matching preset day with First.
								weekAssignment.CheckDaysAllExist()
								' Apply the Preset Days to the Advert Line
								Dim advertLine As AdvertLine = currentAdvert.Lines.FirstOrDefault(Function(l) l.StationId = attributesStationIdAdvert)
								If advertLine Is Nothing Then
									advertLine = New AdvertLine With {.StationId = attributesStationIdAdvert}
									currentAdvert.Lines.Add(advertLine)
								End If
								Dim weekAssignment1 As AdvertLineWeekAssignment = currentAdvert.Lines.First(Function(l) l.StationId = attributesStationIdAdvert).Settings.WeekAssignment
								' Each day of the line's existing week assignment gets the
								' preset's A to F range play counts and all 24 hourly
								' required-play counts.
								For Each dayAssignment As AdvertLineDayAssignment In weekAssignment1.Days
									Dim dayAssignment2 As AdvertLineDayAssignment = weekAssignment.Days.Where(Function(d) d.DayOfWeek = dayAssignment.DayOfWeek).First
									dayAssignment.ARangeRequiredPlays = dayAssignment2.ARangeRequiredPlays
									dayAssignment.BRangeRequiredPlays = dayAssignment2.BRangeRequiredPlays
									dayAssignment.CRangeRequiredPlays = dayAssignment2.CRangeRequiredPlays
									dayAssignment.DRangeRequiredPlays = dayAssignment2.DRangeRequiredPlays
									dayAssignment.ERangeRequiredPlays = dayAssignment2.ERangeRequiredPlays
									dayAssignment.FRangeRequiredPlays = dayAssignment2.FRangeRequiredPlays
									For i As Integer = 0 To 23
										dayAssignment.Hours(i).RequiredPlays = dayAssignment2.Hours(i).RequiredPlays
									Next
								Next
								updateAdvert = True
							End If
						End If
					End If
					If updateAdvert Then
						' Save the Advert Lines here
						Dim result As Boolean = Await MyriadDatabase.AdvertsStorage.WriteAdvertLinesAsync(currentItem, currentAdvert.Lines, True)
						If Not result Then
							If silentMode Then
								Append2(DebugMode.Database, String.Format("There was a problem updating the Advert information for Media Item {0} - '{1}'.", ToInvariantString(mediaId), currentItem?.ItemTitle))
							Else
								If MessageBox.Show(String.Format(My.Resources.DatabaseResources.ThereWasProblemUpdatingAdvertInformationForMediaItem01223Text, ToInvariantString(mediaId), currentItem?.ItemTitle, Environment.NewLine, Localisation.My.Resources.GeneralResources.DoYouWantToContinuePromptText),
								   GetApplicationTitle() & " - Mass Change", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Exit For
							End If
						End If
					End If
				Catch ex As Exception
					' An exception affects only the current item. It is logged and then either
					' written to the debug log or shown in a prompt, where No stops the run.
					AppendException2(ex)
					Dim msg As String = String.Format(My.Resources.DatabaseResources.ThereWasProblemUpdatingMediaItemDescriptionReportedAsColonText, mediaId, currentItem?.ItemTitle, ex.Message)
					If silentMode Then
						Append2(DebugMode.Database, msg)
					Else
						If MessageBox.Show(String.Format(My.Resources.DatabaseResources.ThereWasProblemUpdatingMediaItem01ErrorsDescriptionWasReportedAs223224Text, mediaId, currentItem?.ItemTitle, Environment.NewLine, ex.Message, Localisation.My.Resources.GeneralResources.DoYouWantToContinuePromptText),
							   GetApplicationTitle() & " - Mass Change", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Exit For
					End If
				End Try
			Next
			' The return value is the number of media item writes that succeeded. It can be lower
			' than the number of IDs because of skips, failures, cancellation or an early stop.
			Return count
		Catch ex As Exception
			' Errors outside the per-item handling, such as a failure to register progress, are
			' logged and rethrown to the caller.
			AppendException2(ex)
			Throw
		Finally
			' Exit tracing runs on every path, including normal return, cancellation and rethrown
			' exceptions.
			ExitMethod2(DebugMode.Database, "", DebugName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMediaMassChange.vb", 729)
		End Try
	End Function
End Class
