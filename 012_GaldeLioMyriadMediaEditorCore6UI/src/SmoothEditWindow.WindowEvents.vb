' Handles the editor window's lifecycle and keyboard events: loading, user settings, first
' activation, the Escape key and closing. Loaded builds the editor control and command editor,
' then clears the details. LoadSettingsAsync sets the user, sets up media devices and loads
' view-model data in a fixed order. Activation updates hardware status lines every time, but its
' one-time work runs only once, guarded by _IsLoaded. Closing is normally turned into a hide, and
' the real close happens only when _AllowClose is set.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Smx6
Imports Prism.Commands
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
	Inherits Window
	Implements INotifyPropertyChanged, IJogable

#Region "Public Methods"

	Public Async Function LoadSettingsAsync(currentUser As MyriadUser) As Task(Of Boolean)
		EnterMethod()
		Me.CurrentUser = currentUser
		' Raises change notifications for both display settings, which may depend on the user just
		' assigned.
		NotifyPropertyChanged(NameOf(Me.ShowDescriptions))
		NotifyPropertyChanged(NameOf(Me.ShowTimings))
		LoadEditorControl()
		SetupMediaDevices()
		' The view model loads from the databases before its station ids are assigned, and presets
		' and stations load only after those ids are set.
		Await ViewModel.LoadInformationAsync(_MyriadDatabase, _DirectoryDatabase, _CurrentUser)
		ViewModel.StationId = _StationId
		ViewModel.AttributesStationId = _AttributesStationId
		Await ViewModel.LoadHourRestrictionsPresets()
		Await ViewModel.ReadAllStationsAndAttributesAsync(False)

		ExitMethod()
		Return True
	End Function

	''' <summary>
	''' Try and resolve the media location, local or MMS
	''' </summary>
	''' <param name="sender">Media player engine that loaded the media</param>
	''' <param name="item">Media item to resolve</param>
	Public Async Function ResolveMediaLocationAsync(sender As MediaPlayerBase, item As MediaItem) As Task
		' Location lookup goes through the directory database; the sender is not used.
		Await DbCoreShared.ResolveMediaItemLocationAsync(item, _DirectoryDatabase)
	End Function

	Private Async Sub SmoothEditWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		EnterMethod()

		' Send the smoothedit status to Hardware pages
		If _HardwareManager IsNot Nothing Then
			_HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(1, HardwareLineStateEnum.Pending, TimeSpan.FromSeconds(1), "SmoothEditActivated")
			_HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(2, HardwareLineStateEnum.Off, TimeSpan.FromSeconds(1), "SmoothEditActivated")
		End If

		' Runs on every activation, before the first-run guard, so the paste command's enabled
		' state is re-evaluated.
		PasteImageCommand.RaiseCanExecuteChanged()

		' Everything below runs only on the first activation that has a media item.
		If _IsLoaded Then
			ExitMethod()
			Return 'not the first time in
		End If

		'check media item isn't undefined
		If _MediaItem Is Nothing Then
			'no media file, not expecting this, but just in case
			ExitMethod("No media item yet")
			Return 'and get out quickly
		End If

		'first activation complete, set the flag
		_IsLoaded = True

		' A zero MediaId skips closing players.
		If _MediaItem.MediaId <> 0 Then

			' Selects the engine's players that are the same instance as _Player.
			Dim musicEditors =
					From x In _MediaEngine.MediaPlayers.Players.Values
					Where x Is _Player

			For Each editor As MediaPlayerBase In musicEditors
				Await editor.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.NotSet)
			Next

		End If

		UpdateButtons()

		ExitMethod("finished first activation")
	End Sub

	Private Async Sub SmoothEditWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		HelperWpf.SetFrameworkElementCulture(Me)
		LoadEditorControl()
		IsLoading = True
		' The command editor is built once here, with the window's grid, database and view model.
		MediaCommandEditor = New MediaCommandEditor(WebView2Grid, _MyriadDatabase, ViewModel)
		AllowEditInformation = True

		Await ClearDetailsAsync(DetailsFlagsEnum.None)
	End Sub

#End Region

#Region "Transport Hardware Control"

	Private Async Sub SmoothEditWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		Select Case e.Key
			Case Key.Escape
				e.Handled = True
				' While recording, Escape does nothing; while playing, playback stops before the
				' hide or close.
				Select Case TransportStatus
					Case SmoothEditTransportStatusEnum.Recording
						Return
					Case SmoothEditTransportStatusEnum.Playing
						Await StopPlaybackAsync()
				End Select

				' Closes without the flag only when CancelHideAsync returns False.
				If Not Await CancelHideAsync() Then
					Await CloseMeAsync(False)
				End If
		End Select
	End Sub

	Private Async Sub SmoothEditWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		Const debugLevel As DebugMode = DebugMode.Trivia

		EnterMethod2(debugLevel, "", NameOf(SmoothEditWindow_Closing))

		If _AllowClose Then
			'allow the window to close
			ExitMethod2(debugLevel, "Close allowed", NameOf(SmoothEditWindow_Closing))
			Return
		End If

		'set e to true and hide window
		e.Cancel = True

		Try
			If Await CancelHideAsync() Then
				e.Cancel = True
				ExitMethod2(debugLevel, "User cancelled", NameOf(SmoothEditWindow_Closing))
				Return
			End If
		Catch ex As Exception
			AppendException(debugLevel, ex)
			ExitMethod2(debugLevel, "Exception during CancelHide", NameOf(SmoothEditWindow_Closing))
			Return
		End Try

		If Await CloseMeAsync(True) Then
			If ShowStandaloneFeatures Then
				' In standalone mode, setting _AllowClose lets the repeated Close() pass the guard
				' above and actually close.
				_AllowClose = True
				Close()
			End If
		Else
			e.Cancel = True
		End If

		ExitMethod2(debugLevel, "", NameOf(SmoothEditWindow_Closing))
	End Sub

#End Region

End Class
