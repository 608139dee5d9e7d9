' Pairs the stations in the local Myriad database with those of a replication partner and lets the
' user repair or extend that pairing. The constructor stores the database and partner, sets both
' station lists, then calls UpdateMatchingStationsList, which enumerates those lists; that is why
' the lists must be set first. The three button handlers let the user edit a local station
' reference, copy an unmatched remote station into the local database, or copy an unmatched local
' station to the partner. After each successful change, the handler rereads the affected list and
' rebuilds the matched and unmatched collections. The property setters raise PropertyChanged so
' the bound lists refresh.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.Replication

Namespace Replication

Public Class EditReplicationStationsWindow

	Implements INotifyPropertyChanged

	''' <summary>
	''' Raised by NotifyPropertyChanged whenever one of the bound list properties is given a
	''' different instance.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Callers pass literal property names, which must match the public property names exactly or
  ''' bindings will not refresh.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	'App variables
	Private ReadOnly _WindowWatcher = New GaldeLio.Common6.Metrics.WindowWatcher(Me)

	''' <summary>
	''' Local database used for all reads, the reference write and local station creation.
	''' </summary>
	Private _MyriadDatabase As MyriadDatabase
	''' <summary>
	''' Remote side of replication; supplies remote station lists, station info and settings, and
	''' creates remote stations.
	''' </summary>
	Private _RemotePartner As IReplicationPartner
	Private _LocalStations As List(Of StationInfo)
	Private _RemoteStations As List(Of StationInfo)
	''' <summary>
	''' List(Of T).Equals is reference equality, so assigning a freshly read list always replaces
	''' the field and notifies, while reassigning the same instance does nothing.
	''' </summary>
	Public Property LocalStations As List(Of StationInfo)
		Get
			Return Me._LocalStations
		End Get
		Set
			' When the field is still Nothing, any value is stored and notified, including
			' Nothing.
			If Me._LocalStations Is Nothing OrElse Not Me._LocalStations.Equals(Value) Then
				Me._LocalStations = Value
				Me.NotifyPropertyChanged("LocalStations")
			End If
		End Set
	End Property
	''' <summary>
	''' Same replace-and-notify rule as LocalStations; only replaced by the constructor and after a
	''' successful upload.
	''' </summary>
	Public Property RemoteStations As List(Of StationInfo)
		Get
			Return Me._RemoteStations
		End Get
		Set
			If Me._RemoteStations Is Nothing OrElse Not Me._RemoteStations.Equals(Value) Then
				Me._RemoteStations = Value
				Me.NotifyPropertyChanged("RemoteStations")
			End If
		End Set
	End Property
	''' <summary>
	''' Rebuilt as a new collection on every update rather than edited in place, so this setter's
	''' notification is what refreshes the binding.
	''' </summary>
	Private _MatchedStations As ObservableCollection(Of MatchedStation)
	Public Property MatchedStations As ObservableCollection(Of MatchedStation)
		Get
			Return Me._MatchedStations
		End Get
		Set
			If Me._MatchedStations Is Nothing OrElse Not Me._MatchedStations.Equals(Value) Then
				Me._MatchedStations = Value
				Me.NotifyPropertyChanged("MatchedStations")
			End If
		End Set
	End Property
	''' <summary>
	''' Local stations with no entry in MatchedStations, ordered by StationId.
	''' </summary>
	Private _UnmatchedLocalStations As ObservableCollection(Of StationInfo)
	Public Property UnmatchedLocalStations As ObservableCollection(Of StationInfo)
		Get
			Return Me._UnmatchedLocalStations
		End Get
		Set
			If Me._UnmatchedLocalStations Is Nothing OrElse Not Me._UnmatchedLocalStations.Equals(Value) Then
				Me._UnmatchedLocalStations = Value
				Me.NotifyPropertyChanged("UnmatchedLocalStations")
			End If
		End Set
	End Property
	''' <summary>
	''' Remote stations with no entry in MatchedStations, ordered by StationId.
	''' </summary>
	Private _UnmatchedRemoteStations As ObservableCollection(Of StationInfo)
	Public Property UnmatchedRemoteStations As ObservableCollection(Of StationInfo)
		Get
			Return Me._UnmatchedRemoteStations
		End Get
		Set
			If Me._UnmatchedRemoteStations Is Nothing OrElse Not Me._UnmatchedRemoteStations.Equals(Value) Then
				Me._UnmatchedRemoteStations = Value
				Me.NotifyPropertyChanged("UnmatchedRemoteStations")
			End If
		End Set
	End Property


	'*********************************************************************
	'Sub New
	'
	'
	'**********************************************************************
	Public Sub New(database As MyriadDatabase, remotePartner As IReplicationPartner, localStations As List(Of StationInfo), remoteStations As List(Of StationInfo))

		' This call is required by the designer.
		Me.InitializeComponent()

		Me._MyriadDatabase = database
		Me._RemotePartner = remotePartner

		Me.LocalStations = localStations
		Me.RemoteStations = remoteStations

		' Both lists must be non-Nothing here, or the For Each and LINQ queries in the update will
		' throw.
		Me.UpdateMatchingStationsList()
	End Sub
#If NET5_0_OR_GREATER Then
#Else
	''' <summary>
	''' Only compiled for targets before .NET 5; hooks the background colour when the Telerik theme
	''' is dark.
	''' </summary>
	Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    If TelerikMethods.Current.IsDarkTheme Then
      Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub
#End If

	''' <summary>
	''' This and EditReplicationStationsWindow_Loaded both handle Me.Loaded, so culture is set by
	''' each of them.
	''' </summary>
	Private Sub ReplicationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		HelperWpf.SetFrameworkElementCulture(Me)
	End Sub

	'*********************************************************************
	'Private Sub UpdateMatchingStationsList
	'
	'
	'
	'**********************************************************************
	Private Sub UpdateMatchingStationsList()
		' Pairs each local station with the first remote station that has an equal
		' StationReference. Example: local references A and B against remote B and C give one
		' match, B. Two locals with the same reference would both pair with the same remote.
		Dim foundMatches As New ObservableCollection(Of MatchedStation)
		For Each localStation In Me.LocalStations
			Dim remoteStation = Me.RemoteStations.FirstOrDefault(Function(s) s.StationReference = localStation.StationReference)
			If remoteStation IsNot Nothing Then foundMatches.Add(New MatchedStation With {.LocalStation = localStation, .RemoteStation = remoteStation})
		Next
		Me.MatchedStations = foundMatches

		' Unmatched status is decided by StationId membership in the matches, not by reference. In
		' the example above, local A and remote C end up unmatched.
		Dim unmatchedLocal = From s In Me.LocalStations Where Not (From m In Me.MatchedStations Where m.LocalStation.StationId = s.StationId).Any
		Me.UnmatchedLocalStations = New ObservableCollection(Of StationInfo)(unmatchedLocal.OrderBy(Function(info) info.StationId))

		Dim unmatchedRemote = From s In Me.RemoteStations Where Not (From m In Me.MatchedStations Where m.RemoteStation.StationId = s.StationId).Any
		Me.UnmatchedRemoteStations = New ObservableCollection(Of StationInfo)(unmatchedRemote.OrderBy(Function(info) info.StationId))
	End Sub


	''' <summary>
	''' Strips the window's control boxes once it is loaded.
	''' </summary>
	Private Sub EditReplicationStationsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		HelperWpf.RemoveWindowControlBoxes(Me)
		HelperWpf.SetFrameworkElementCulture(Me)

	End Sub


	''' <summary>
	''' Lets the user change the reference of a matched or unmatched local station, then validates
	''' it, writes it and rebuilds the lists.
	''' </summary>
	Private Async Sub EditLocalStationReferenceButton_Click(sender As Object, e As RoutedEventArgs)

		' Anonymous holder for the selected station, kept across the Await.
		Dim vars = New With {.SelectedStation = CType(Nothing, StationInfo)}

		If TypeOf sender Is Button AndAlso TypeOf DirectCast(sender, Button).DataContext Is StationInfo Then
			Dim selectedStation As StationInfo = DirectCast(DirectCast(sender, Button).DataContext, StationInfo)

			'We need to re-read the station information just to make sure the localstations is up to date - with the ot files messing with the data
			vars.SelectedStation = Await Me._MyriadDatabase.ReadStationInfoAsync(selectedStation.StationId, False)

			' A station that no longer exists in the database is silently ignored.
			If vars.SelectedStation IsNot Nothing Then
				If GoodInputbox.Show(Me, PlayoutStringResources.WhatNewStationReferenceQuestionText, vars.SelectedStation.StationReference, vars.SelectedStation.StationReference, PlayoutStringResources.EditStationReferenceText, Nothing) Then
					' After the dialog is accepted, StationReference is treated as the entered
					' value; blank or whitespace-only input is rejected before anything is
					' written.
					If String.IsNullOrWhiteSpace(vars.SelectedStation.StationReference) Then
						MessageBox.Show(PlayoutStringResources.YouMustEnterStationReferenceText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
						Exit Sub
					Else
						vars.SelectedStation.StationReference = vars.SelectedStation.StationReference.Trim()

						'Make sure the name is unique
						Dim existingStation = Me.LocalStations.FirstOrDefault(Function(s) s.StationId <> vars.SelectedStation.StationId AndAlso String.Equals(s.StationReference, vars.SelectedStation.StationReference, StringComparison.InvariantCultureIgnoreCase))
						If existingStation IsNot Nothing Then
							MessageBox.Show(String.Format(PlayoutStringResources.AnotherStationAlreadyHasThatStationReference0Text, existingStation.Summary), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
						Else
							' Synchronous write of the edited station; its result decides whether
							' the lists are rebuilt.
							Dim result = Me._MyriadDatabase.WriteStationInfo(vars.SelectedStation)

							If Common6.CommonMethods.IsSuccess(result) Then
								' Rereads every local station so the new reference takes part in
								' matching.
								Me.LocalStations = Me._MyriadDatabase.ReadStationInfos(Nothing, Nothing, False)
								Me.UpdateMatchingStationsList()

								MessageBox.Show(PlayoutStringResources.YourStationInformationHasBeenUpdatedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
							ElseIf result?.FailOrExceptionMessage > vbNullString Then
								MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
							End If
						End If
					End If
				End If
			End If

		End If
	End Sub

	''' <summary>
	''' Creates a new local station from an unmatched remote station, copying its info and, when
	''' available, its settings under a station id chosen by the user.
	''' </summary>
	Private Async Sub DownloadSelectedUnmatchedStationButton_Click(sender As Object, e As RoutedEventArgs)
		Dim vars = New With {.SelectedStation = CType(Nothing, StationInfo), .NewStationId = 0}

		If TypeOf sender Is Button AndAlso TypeOf DirectCast(sender, Button).DataContext Is StationInfo Then
			Dim selectedStation As StationInfo = DirectCast(DirectCast(sender, Button).DataContext, StationInfo)

			If selectedStation IsNot Nothing Then
				vars.SelectedStation = selectedStation
				' Placeholder id, kept only when no local stations exist in the id-clash branch.
				vars.NewStationId = -1

				'Get list of local stations
				Dim currentLocalStations As List(Of StationInfo) = Await Me._MyriadDatabase.ReadStationInfosAsync(Nothing, Nothing, False)

				' If the remote id is already taken locally, the suggestion becomes the highest
				' local id plus one. Otherwise the remote id itself is suggested.
				Dim match = currentLocalStations?.FirstOrDefault(Function(s) s.StationId = vars.SelectedStation.StationId)
				If match IsNot Nothing Then
					'Get the highest id of the local stations +1 - to get ready for a new station
					If currentLocalStations IsNot Nothing AndAlso currentLocalStations.Count > 0 Then
						' Example: local ids 1, 2 and 5 give a suggested id of 6.
						vars.NewStationId = (From s In currentLocalStations Order By s.StationId Descending Select s.StationId).FirstOrDefault + 1
					End If
					Dim newStationIdText As String = ToInvariantString(vars.NewStationId)
					' Input is limited to digits and parsed with Val, so an empty entry becomes 0.
					' Cancelling leaves without changes.
					If Not GoodInputbox.Show(PlayoutStringResources.WhatStationIdForNewStationQuestionText, newStationIdText, newStationIdText, PlayoutStringResources.CreateNewLocalStationText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numbers)) Then
						Exit Sub
					Else
						vars.NewStationId = CInt(Val(newStationIdText))
					End If
				Else
					'Make initial suggestion for station Id for this new station of this remote station's id
					vars.NewStationId = vars.SelectedStation.StationId
					Dim suggestedIdText As String = ToInvariantString(vars.NewStationId)
					If Not GoodInputbox.Show(String.Format(PlayoutStringResources.WhatIsStationIdForNewStation0IsSuggestedToMatchRemoteStationYouCanChangeHereYouWishText, suggestedIdText, vbLf), suggestedIdText, suggestedIdText, PlayoutStringResources.CreateNewLocalStationText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numbers)) Then
						Exit Sub
					Else
						vars.NewStationId = CInt(Val(suggestedIdText))
					End If


				End If

				'Make sure selected station id is not already in use
				If currentLocalStations.Any(Function(s) s.StationId = vars.NewStationId) Then
					' The chosen id is rechecked against the local list, since the user may have
					' typed an id that is taken; this aborts before any remote call.
					Dim existing = (From s In currentLocalStations Where s.StationId = vars.NewStationId).FirstOrDefault
					MessageBox.Show(String.Format(PlayoutStringResources.StationIdAlreadyInUseBy1Text, vars.NewStationId, existing.Summary), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If


				'Download station information
				Dim result = Await Me._RemotePartner.ReadStationInfoAsync(vars.SelectedStation.StationId)

				' A remote read failure with a message stops the process before any progress
				' window is opened.
				If result?.FailOrExceptionMessage > vbNullString Then
					MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If

				' The downloaded info is re-keyed to the new id. Its parent link and BRApiKey are
				' cleared, and it keeps the remote reference so the next rebuild pairs it with the
				' remote station. Example: remote id 3 with reference X becomes local id 7 with
				' reference X.
				Dim newStationInfo = result.Result
				newStationInfo.StationId = vars.NewStationId
				newStationInfo.ParentStationId = Nothing
				newStationInfo.StationReference = vars.SelectedStation.StationReference
				newStationInfo.BRApiKey = ""

				'Open progress reporting window
				Dim progress As New Common6.ProgressClass(PlayoutStringResources.CreatingLocalStationText, True) With {.MultiLine = True, .ShowSuccess = True}
				' Shown modelessly and owned by this window, so the awaited calls below keep
				' running while it reports progress.
				Dim progressWindow As New Common6.UI.ProgressBarWindow(progress) With {.Owner = Me}
				progressWindow.Show()

				'In this case need to pass this information on
				Dim params = New MyriadDatabase.CreateStationParams() With {.StationInfo = newStationInfo}


				'Get the station settings
				Dim stationSettingsResult = Await Me._RemotePartner.ReadStationSettingsAsync(vars.SelectedStation.StationId)

				' Settings read failure closes the progress window first, then shows a top-most
				' message so the message is not hidden.
				If stationSettingsResult?.FailOrExceptionMessage > vbNullString Then
					progressWindow.Close()
					HelperWpf.TopMostMessageBox.Show(String.Format(PlayoutStringResources.StationSettingsCouldNotBeReadFromRemoteDatabase0Text, stationSettingsResult.FailOrExceptionMessage, vbLf), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If
				' Settings are optional; when present, both of their station id fields are
				' remapped to the new id.
				If stationSettingsResult?.Result IsNot Nothing Then
					params.StationSettings = stationSettingsResult.Result
					params.StationSettings.StationId = vars.NewStationId
					params.StationSettings.SettingsStationId = vars.NewStationId
				End If

				' Creation reports into the same ProgressClass shown in the window.
				Dim createStationResult = Await Me._MyriadDatabase.CreateStationAsync(params, progress, False)

				If Common6.CommonMethods.IsSuccess(createStationResult) Then
					' Progress reaches 95 before the local reread and 100 after it.
					progress.CurrentActionProgress = 95

					'Update the list of local stations to include the new one
					Me.LocalStations = Me._MyriadDatabase.ReadStationInfos(Nothing, Nothing, False)
					Me.UpdateMatchingStationsList()

					progress.CurrentActionProgress = 100
					progress.CurrentActionSuccess = Common6.ProgressItem.SuccessEnum.Successful

					progressWindow.Close()

					MessageBox.Show(PlayoutStringResources.YourNewLocalStationHasBeenCreatedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
				Else
					' On failure the window just closes; no message is shown here.
					progressWindow.Close()
				End If

			End If
		End If

	End Sub

	''' <summary>
	''' Mirror of the download handler: copies an unmatched local station and its settings to the
	''' partner under a user-chosen remote id.
	''' </summary>
	Private Async Sub UploadSelectedUnmatchedStationButton_Click(sender As Object, e As RoutedEventArgs)
		Dim vars = New With {.SelectedStation = CType(Nothing, StationInfo), .NewStationId = 0}

		If TypeOf sender Is Button AndAlso TypeOf DirectCast(sender, Button).DataContext Is StationInfo Then
			Dim selectedStation As StationInfo = DirectCast(DirectCast(sender, Button).DataContext, StationInfo)

			If selectedStation IsNot Nothing Then
				vars.SelectedStation = selectedStation
				vars.NewStationId = -1

				'Get list of remote stations
				Dim remoteStationsResult = Await Me._RemotePartner.ReadStationsAsync(Nothing)

				' A Nothing result from the partner ends the handler silently.
				If remoteStationsResult Is Nothing Then Exit Sub
				If remoteStationsResult?.FailOrExceptionMessage > vbNullString Then
					MessageBox.Show(remoteStationsResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If
				Dim currentRemoteStations = remoteStationsResult.Result

				Dim match = currentRemoteStations.FirstOrDefault(Function(s) s.StationId = vars.SelectedStation.StationId)
				' If the local id is already used remotely, the suggestion becomes the highest
				' remote id plus one. Otherwise the local id is suggested.
				If match IsNot Nothing Then
					'Get the highest id of the remote stations +1 - to get ready for a new station
					If currentRemoteStations IsNot Nothing AndAlso currentRemoteStations.Count > 0 Then
						' Example: remote ids 4 and 9 give a suggested id of 10.
						vars.NewStationId = (From s In currentRemoteStations Order By s.StationId Descending Select s.StationId).FirstOrDefault + 1
					End If
					Dim newStationIdText As String = ToInvariantString(vars.NewStationId)
					If GoodInputbox.Show(PlayoutStringResources.WhatStationIdForNewStationQuestionText, newStationIdText, newStationIdText, PlayoutStringResources.CreateNewRemoteStationText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numbers)) Then
						vars.NewStationId = CInt(Val(newStationIdText))
					Else
						Exit Sub
					End If
				Else
					'Make initial suggestion for station Id for this new station of this local station's id
					vars.NewStationId = vars.SelectedStation.StationId
					Dim suggestedIdText As String = ToInvariantString(vars.NewStationId)

					If GoodInputbox.Show(String.Format(PlayoutStringResources.WhatIsStationIdForNewStation0IsSuggestedToMatchLocalStationYouCanChangeHereYouWishText, suggestedIdText, vbLf), suggestedIdText, suggestedIdText, PlayoutStringResources.CreateNewRemoteStationText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numbers)) Then
						vars.NewStationId = CInt(Val(suggestedIdText))
					Else
						Exit Sub
					End If
				End If

				'Make sure selected station id is not already in use
				If currentRemoteStations.Any(Function(s) s.StationId = vars.NewStationId) Then
					' Rejects an id already present in the remote list read above.
					Dim existing = (From s In currentRemoteStations Where s.StationId = vars.NewStationId).FirstOrDefault
					MessageBox.Show(String.Format(PlayoutStringResources.StationIdAlreadyInUseBy1Text, vars.NewStationId, existing.Summary), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If

				'Get local station
				Dim localStation = Await Me._MyriadDatabase.ReadStationInfoAsync(vars.SelectedStation.StationId, False)

				' A local station that no longer exists ends the handler silently.
				If localStation Is Nothing Then Exit Sub

				' These changes apply only to the object sent to the partner; nothing is written
				' back to the local database.
				localStation.StationId = vars.NewStationId
				localStation.ParentStationId = Nothing
				localStation.StationReference = vars.SelectedStation.StationReference
				localStation.BRApiKey = ""

				'Open progress reporting window
				Dim progress As New Common6.ProgressClass(PlayoutStringResources.CreatingRemoteStationText, True) With {.MultiLine = True, .ShowSuccess = True}
				Dim progressWindow As New Common6.UI.ProgressBarWindow(progress) With {.Owner = Me}
				progressWindow.Show()

				Dim params = New MyriadDatabase.CreateStationParams() With {.StationInfo = localStation}
				' Local settings are read synchronously; a failure message aborts after closing
				' the progress window.
				Dim settings = Me._MyriadDatabase.ReadStationSettings(vars.SelectedStation.StationId)
				If settings?.FailOrExceptionMessage > vbNullString Then
					progressWindow.Close()
					HelperWpf.TopMostMessageBox.Show(String.Format(PlayoutStringResources.LocalStationSettingsCouldNotBeReadFromLocalDatabase0Text, settings.FailOrExceptionMessage, vbLf), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				End If
				' As with download, both settings id fields must follow the new station id.
				If settings?.Result IsNot Nothing Then
					params.StationSettings = settings.Result
					params.StationSettings.StationId = vars.NewStationId
					params.StationSettings.SettingsStationId = vars.NewStationId
				End If

				Dim result = Await Me._RemotePartner.CreateStationWithParamsAsync(params)

				' A message-bearing failure is reported. A result that is neither a failure with a
				' message nor a success just closes the window.
				If result IsNot Nothing AndAlso result.FailOrExceptionMessage > vbNullString Then
					progressWindow.Close()
					MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					Exit Sub
				Else
					If Common6.CommonMethods.IsSuccess(result) Then
						progress.CurrentActionProgress = 95

						'Update the list of remote stations to include the new one
						Dim refreshedRemoteStations = (Await Me._RemotePartner.ReadStationsAsync(Nothing))?.Result
						' If the reread fails, RemoteStations keeps its previous contents and the
						' lists are not rebuilt.
						If refreshedRemoteStations IsNot Nothing Then
							Me.RemoteStations = refreshedRemoteStations
							Me.UpdateMatchingStationsList()
						End If

						progress.CurrentActionProgress = 100
						progress.CurrentActionSuccess = Common6.ProgressItem.SuccessEnum.Successful

						progressWindow.Close()

						' Tells the user that the new remote station must be enabled in Myriad on
						' the remote system before it can be used.
						MessageBox.Show(PlayoutStringResources.NewStationCreatedInRemoteDatabaseNeedToUseMyriadOnRemoteSystemToAddStationEnablerBeforeCanBeUsedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

					Else
						progressWindow.Close()
					End If

				End If

			End If
		End If


	End Sub

End Class

End Namespace
