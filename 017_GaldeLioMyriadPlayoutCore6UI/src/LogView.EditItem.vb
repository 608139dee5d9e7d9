Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GongSolutions.Wpf.DragDrop
Imports GongSolutions.Wpf.DragDrop.Utilities
Imports Telerik.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.SelectTimeWindow
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Library
Imports GaldeLio.MyriadDatabaseCore6.SocialMedia
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI._Shared.Typedefs
Imports GaldeLio.MyriadDatabaseCore6.UI.EditSoftTimeWindow
Imports GaldeLio.MyriadDatabaseCore6.UI.PostCategory
Imports GaldeLio.MyriadDatabaseCore6.UI.RightClickMenu
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.ScheduledLog
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.PlayInterface
Partial Public Class LogView
	Inherits System.Windows.Controls.UserControl
	Implements INotifyPropertyChanged, IDragSource, IDropTarget, MyriadDatabaseCore6.UI.IRowReorderBehaviorDropHandler, IViewTileSmartInfoSource, MyriadDatabaseCore6.IViewTileDatabase, MyriadDatabaseCore6.IViewTileDatabaseBasic, MyriadDatabaseCore6.IViewTileStation, MyriadDatabaseCore6.IViewRibbon, IViewTilePlayout, MyriadDatabaseCore6.IViewTileEngine, IViewTileQae, IViewTileHardware, MyriadDatabaseCore6.IViewTileDirectory, MyriadDatabaseCore6.IViewTileReplication, IViewTileScheduledLog, MyriadDatabaseCore6.IViewTileNotification, IViewTilePreferences, IJogable

	#Region "Item properties"

	#Region "In-app behavior"

	#Region "Double-click behavior"
	''' <summary>
	''' Edit the information on the item.
	''' </summary>
	''' <param name="itemVm">A reference to the view model for log item.</param>
	''' <remarks>This method performs the additional checks specific to editing an item.</remarks>
	Private Async Sub EditItemAsync(ByVal itemVm As QaeLogItemViewModel)

		'Check that the log item is not nothing.
		If itemVm?.LogItem Is Nothing Then Exit Sub

		'Check if editing is allowed.
		Dim allowEdit As Boolean = CanFullyEditItem(itemVm)
		' Social utility items can still be opened when full editing is not allowed, so their
		' notes can be viewed; every other type needs full edit rights.
		If Not itemVm.LogItem.EffectiveItemType = MyriadItemTypes.UtilitySocial And Not allowEdit Then Exit Sub

		'Log metric.
		Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
		' The metric records the raw ItemType, not the effective type used for the edit check
		' above.
		Dim tel As New Dictionary(Of String, String) From {{"callerType", callerType.ToString}}
		tel.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString)
		tel.Add("itemType", itemVm.LogItem.ItemType.EnumName)
		MetricsWatcher.TrackEvent("EditItem", tel, Nothing)

		'Get the information associated with the log item.
		Dim logInfo As LogItemAdditionalInfoEnum = 0
		' Only tempo-intact items request item notes.
		Select Case itemVm.LogItem.ItemType
			Case MyriadItemTypes.TempoIntact
				logInfo = logInfo Or
						  LogItemAdditionalInfoEnum.ItemNotes Or
						  LogItemAdditionalInfoEnum.Information
			Case MyriadItemTypes.UtilityMedia
			Case MyriadItemTypes.Splits, MyriadItemTypes.Link
			Case MyriadItemTypes.UtilityBroadcast, MyriadItemTypes.UtilitySoftBroadcast
			Case MyriadItemTypes.StoredProcedure
			Case Else
				If MediaEngCoreShared.IsMyriadTypeMediaItem(itemVm.LogItem.ItemType, False) Then _
					logInfo = logInfo Or LogItemAdditionalInfoEnum.Information
		End Select
		' The item is read again from the log, and the edits go to this copy rather than to
		' the view model's item. Only tempo-intact and media items ask for extra information.
		' All other types are read with none.
		Dim li As LogItem = _Log.ReadItem(itemVm.LogItem.Reference, logInfo)

		'Check that the log item is not nothing.
		If li Is Nothing Then Exit Sub
		With li

			'Check that the time check is not fixed.
			If .ItemType = MyriadItemTypes.TimeCheck And
			   (.ItemStatus And LogItemStatusEnum.Fixed) Then Exit Sub

			'Update the can edit flag if this is an advert.
			If .ItemType = MyriadItemTypes.Advert Then
				' Social utility adverts are retyped and have edit rights removed, so they
				' reach the notes branch in read-only form.
				If .EffectiveItemType = MyriadItemTypes.UtilitySocial Then
					allowEdit = False
					.ItemType = MyriadItemTypes.UtilitySocial
				ElseIf .EffectiveItemType = MyriadItemTypes.SocialMedia Then
					'If a social media post, map the item type of the log item to the effective item type.
					'This is because we don't want to create a log item record for social media posts.
					.ItemType = MyriadItemTypes.SocialMedia
				End If
			End If

			'Edit the item.
			Select Case .ItemType

				Case MyriadItemTypes.UtilityMedia, MyriadItemTypes.StoredProcedure

					'Select the time for the item.
					Dim startTime As TimeSpan = .ReferenceDateTimeUtc.ToLocalTime.TimeOfDay
					' The chosen time is placed on the local date of the sequence base. For
					' example, picking 14:30 gives 14:30 local time on that date, which is
					' then converted to UTC.
					Dim args As New SelectTimeWindowParams With {.TimeParts = SelectTimeWindowParams.TimePartsEnum.ESTHM}
					If Not SelectTimeWindow.Show(Me, startTime, "", "Select date/time", args) Then _
						Exit Sub

					'Change the start time of the log item record.
					.ReferenceDateTimeUtc = (.SequenceBaseDateTimeUtc.ToLocalTime.Date + startTime) _
						.ToUniversalTime

				Case MyriadItemTypes.UtilitySoftBroadcast

					'Edit the item.
					Dim params As New EditSoftTimeWindowParams With {
						.SelectedTime = li.ReferenceDateTimeUtc.ToLocalTime.TimeOfDay,
						.EarlyDuration = TimeSpan.FromSeconds(li.Information(1))
						}
					If Not EditSoftTimeWindow.Show(Me, params, "", Nothing) Then Exit Sub

					'Set the time to the item.
					.ReferenceDateTimeUtc =
						(.SequenceBaseDateTimeUtc.ToLocalTime.Date + params.SelectedTime).ToUniversalTime
					.Information(1) = params.EarlyDuration.TotalSeconds

				' Fixed time checks have already been rejected above, so only floating time
				' checks and links reach this editor.
				Case MyriadItemTypes.TimeCheck, MyriadItemTypes.Link

					'Check if auto hook is enabled for the station.
					Dim autoHookEnabled As Boolean = Await MyriadDatabase.IsStationFeatureEnabledAsync(
					_Log.StationId, EnablerCodeFeaturesFlags.AutoHook)

					'Edit the link item.
					If Not (New EditAdvertBreakLogItemWindow(
							  MyriadDatabase, StationId, autoHookEnabled) With {.Owner = Window.GetWindow(Me)
							  }).EditAdvertItem(li, False) Then _
						Exit Sub

				' In remote mode, hardware lines cannot be edited and nothing is saved.
				Case MyriadItemTypes.RouterConnectorLine 'SA6-897

					'Check that this is a remote log.
					If RemoteMode Then Exit Sub

					'Edit the hardware line information.
					Dim p As New SelectHardwareLineParams With {.RequiredLineType = HardwareLineTypeEnum.DualSocket}
					p.DeviceConnectionIndex = .Information(1) \ 100
					p.LineIndex = .Information(1) Mod 100
					p.LineState = .Information(2)
					If Not PlayoutCoreUIShared.SelectHardwareLine(Me, _MyriadDatabaseBasic, HardwareManager, CurrentUser, p) Then _
						Exit Sub
					.Information(1) = p.DeviceConnectionIndex * 100 + p.LineIndex
					.Information(2) = p.LineState

					'Determine the title of the item.
					Dim strItemTitle As String = ""
					' Without a hardware manager, the title falls back to the line
					' explanation. With a manager but no line information, the title holds
					' only the state text.
					If HardwareManager Is Nothing Then
						strItemTitle &= p.LineIndexExplanation
					Else
						Dim lineInfo As HardwareLineInformation =
							HardwareManager.GetLineInformation(p.DeviceConnectionIndex, p.LineIndex)
						If lineInfo IsNot Nothing Then strItemTitle &= lineInfo.Description
					End If
					Select Case p.LineState
						Case HardwareLineStateEnum.Off
							strItemTitle &=
								" " & Localisation.My.Resources.GeneralResources.OffText
						Case HardwareLineStateEnum.On
							strItemTitle &= " " & Localisation.My.Resources.GeneralResources.OnText
						Case Else
							strItemTitle &= " " & EnumDescription(p.LineState)
					End Select

					'Assign the title to the log item.
					.ItemTitle = strItemTitle

				'Check if the log item is an AutoHook link.
				Case MyriadItemTypes.UtilityAutoHook

					'Edit the auto hook item.
					If Not Await DbCoreUIShared.EditAutoHookAsync(
						Me, _MyriadDatabaseBasic, StationId, MediaEngine, li, True, AppCallback) Then _
						Exit Sub

				Case MyriadItemTypes.TempoIntact, MyriadItemTypes.TempoAdjust

					'Check if this is an ai voice link instance.
					If li.IsAiVoiceLink Then

						'Edit the ai voice link item.
						Dim aiVoiceLink As New AiVoiceLinkItem(li)
						If Not Await DbCoreUIShared.EditAiVoiceLinkAsync(
						Me, Log, li, aiVoiceLink, MediaEngine, False) Then Exit Sub

						'Update the log item.
						Dim lis As List(Of LogItem) = GetCurrentSequenceItemsViaLock()
						If TypeOf Log Is MyriadLog Then _
							CType(Log, MyriadLog).AutoPlaceAiVoiceLink(li, aiVoiceLink, lis)
						aiVoiceLink.SetIntoLogItem(li)

						'Check if this is a voice track placeholder.
					ElseIf li.IsVoiceLinkPlaceholder Then

						'Edit the placeholder object.
						If Not Await DbCoreUIShared.EditVTPlaceholderAsync(
							Me, Log, li, False, AppCallback) Then Exit Sub

					Else

						'Pass this to the edit segments routine.
						If LogTilePreferences IsNot Nothing _
						AndAlso LogTilePreferences.OpenSegEditOnDoubleClick AndAlso
							MediaEngCoreShared.IsMyriadTypeMediaItem(li.ItemType, False) Then _
							SegEditCommand.Execute(itemVm)
						' Plain tempo items are never written back. At most, they open the
						' segment editor.
						Exit Sub

					End If

				Case MyriadItemTypes.Splits

					'Browse for a split item.
					Dim splt As SplitGroup = Await DbCoreUIShared.BrowseForSplitItemAsync(
						Me, _MyriadDatabaseBasic, StationId, CurrentUser, .Information(1))
					' If the browse is cancelled, the item is left unchanged but is still
					' written back below.
					If splt IsNot Nothing Then

						'Update the log item.
						.ItemTitle = splt.GroupTitle
						.Information(1) = splt.GroupId
						.ActualLength = splt.EffectiveLength
						.Information(2) = splt.ShortestLength.TotalSeconds
						.Information(3) = splt.LongestLength.TotalSeconds
						' A split with a positive effective length becomes Fixed. A zero
						' length makes it Floating.
						.ItemStatus = If(splt.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.Fixed,
										 LogItemStatusEnum.Floating)

					End If

				' This branch saves its own re-read copy and exits, so the shared write below
				' never runs for social utility items.
				Case MyriadItemTypes.UtilitySocial

					'Read the log item with additional information required.
					Dim li1 As LogItem = Log.ReadItem(li.Reference, LogItemAdditionalInfoEnum.ItemNotes)

					'Check that the new item is not nothing.
					If li1 IsNot Nothing Then

						'Edit the item.
						If DbCoreUIShared.EditLogItemNotes(Me, _MyriadDatabaseBasic, CurrentUser, allowEdit, li1) _
						AndAlso _Log.WriteItem(li1, False) Then _
							Await RefreshDisplayAsync()

					End If
					Exit Sub

				Case MyriadItemTypes.SocialMedia

					'Set up the parameters of the post from the log item.
					Dim postParams As New SocialMediaPostParams
					' The destinations are stored as marker substrings in ItemReference and
					' matched without regard to case. An empty reference leaves every
					' destination unset.
					If .ItemReference > "" Then
						postParams.PostToBluesky = .ItemReference.IndexOf("blue", StringComparison.CurrentCultureIgnoreCase) >= 0
						postParams.PostToTwitter = .ItemReference.IndexOf("twit", StringComparison.CurrentCultureIgnoreCase) >= 0
						postParams.PostToFacebook = .ItemReference.IndexOf("face", StringComparison.CurrentCultureIgnoreCase) >= 0
						postParams.InAppNotification = .ItemReference.IndexOf("app", StringComparison.CurrentCultureIgnoreCase) >= 0
					End If
					postParams.MessageToPost = .InformationString(1)

					'Determine the folder for social media files.
					Dim socialFolder As String = Nothing
					' A social folder is only supplied when the database is a full
					' MyriadDatabase. Otherwise Nothing is passed.
					If TypeOf _MyriadDatabaseBasic Is MyriadDatabaseCore6.MyriadDatabase Then _
						socialFolder = CType(_MyriadDatabaseBasic, MyriadDatabaseCore6.MyriadDatabase).FileLocations.Social

					'Edit the post.
					If Not DbCoreUIShared.EditSocialMediaPost(Me, _MyriadDatabaseBasic, socialFolder, CurrentUser, postParams) Then _
						Exit Sub

					'Set the post back into the log item.
					.ItemReference = ""
					' The reference is rebuilt in a fixed order from the flags alone, so any
					' other text it held is dropped. An unset flag counts as off.
					If postParams.PostToBluesky.HasValue AndAlso postParams.PostToBluesky.Value Then .ItemReference &= "blue"
					If postParams.PostToTwitter.HasValue AndAlso postParams.PostToTwitter.Value Then .ItemReference &= "twit"
					If postParams.PostToFacebook.HasValue AndAlso postParams.PostToFacebook.Value Then .ItemReference &= "face"
					If postParams.InAppNotification.HasValue AndAlso postParams.InAppNotification.Value Then .ItemReference &= "app"
					' The title mirrors the message text.
					.ItemTitle = postParams.MessageToPost
					.InformationString(1) = postParams.MessageToPost

				Case MyriadItemTypes.HourStart

					'Edit the hour start.
					Dim hourStart As New ILog.HourStartItem(li)
					Using wc As New WaitCursor
						Dim hourStartWnd As New EditHourStartWindow(MyriadDatabase, _Log, _DirectoryDatabase, hourStart)
						hourStartWnd.Owner = Window.GetWindow(Me)
						HelperWpf.CenterOverElement(hourStartWnd, Me)
						Await hourStartWnd.LoadInformationAsync()
						' The wait cursor is suspended while the dialog is open. Cancelling
						' exits inside the Using block, which still disposes the cursor.
						wc.DisableCursorOverride = True
						If Not hourStartWnd.ShowDialog Then Exit Sub
						wc.DisableCursorOverride = False
						hourStart.FillLogItem(li)
					End Using

				' Types with no editor are neither written nor refreshed.
				Case Else
					Exit Sub

			End Select

		End With 'li

		'Set the updated item back into the database.
		If _Log Is Nothing OrElse Not _Log.WriteItem(li, False) Then Exit Sub

		' Splits and links wait 500 ms before the refresh, but only while QAE is running. All
		' other cases refresh straight away.
		Select Case li.ItemType
			Case MyriadItemTypes.Splits, MyriadItemTypes.Link
				If Qae?.QaeState Is Nothing OrElse Not Qae.QaeState.IsRunning Then Exit Select
				Await Task.Delay(500)
		End Select
		Await RefreshDisplayAsync()

	End Sub
	#End Region 'Double-click behavior

	#End Region 'In-app behavior

	#End Region 'Item properties

End Class
