' Opens two remote-database tasks from a main window: full replication in a modal window, and
' browsing remote media in a modeless window. Both first ask the user for a remote connection and
' do nothing if none is chosen. The media path shows a cancellable progress window while a
' replication client is prepared, either by profile or through a ResClient. It then loads the
' remote stations and settings, may ask for a station, and passes the client, settings wrapper and
' station to the media window.
Option Compare Binary
Option Explicit On

Imports System.Net.Mime.MediaTypeNames
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Forms.VisualStyles
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.NewsWires.UI
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.EventArgs
Imports GaldeLio.MyriadDatabaseCore6.UI.Replication
Imports GaldeLio.MyriadMediaEngineCore6.UI.MediaItems
Imports GaldeLio.MyriadMediaEngineCore6.UI.MediaItems.EventArgs
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports GaldeLio.MyriadPlayoutCore6.UI.Connections
Imports GaldeLio.MyriadPlayoutCore6.UI.Replication

Partial Friend Class DesktopAppShared

	Public Shared Async Sub ReplicateAsync(ByVal sender As IMainWindow, ByVal localStationId As Integer)

		Dim remoteConnection = Await DbCoreUIShared.SelectRemoteDatabaseReplicationConnection(sender, sender.MyriadDatabase, SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.Replication)
		If remoteConnection IsNot Nothing Then
			Dim w As New ReplicationWindow(sender.MyriadDatabase, My.Application.DirectoryDatabase, My.Application.CurrentUser, localStationId)
			w.Owner = sender
			' Information is loaded before ShowDialog, so the modal window opens already filled.
			Await w.LoadInformationAsync(remoteConnection)
			w.ShowDialog()
		End If

	End Sub

	Public Shared Async Sub BrowseRemoteMediaAsync(ByVal sender As IMainWindow, ByVal localStationId As Integer)

		Dim remoteConnection = Await DbCoreUIShared.SelectRemoteDatabaseReplicationConnection(sender, sender.MyriadDatabase, SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.MediaReplication)
		If remoteConnection IsNot Nothing Then
			' The same token source drives the progress window's Cancel button and both
			' preparation calls, so a user cancel reaches the connect step.
			Dim cts As New CancellationTokenSource()
			Dim progress As New ProgressClass(Global.GaldeLio.MyriadSchedule6.My.Resources.ReplicationResources.ConnectingToRemoteDatabaseText) With {
				.MultiLine = False,
				.ShowCancel = True,
				.CancellationTokenSource = cts
			}
			Dim w As New ProgressBarWindow(progress)
			w.Owner = sender
			w.ShowEventLog = False
			HelperWpf.CenterOverElement(w, sender)
			w.Show()

			Try

				Using _waitCursor As New WaitCursor

					Dim res As ObjectResult(Of ReplicationClient)

					' Profile connections use local preparation. Any other connection goes through
					' a ResClient created for this application type.
					If remoteConnection.ConnectByProfile Then

						res = Await PlayoutCoreShared.PrepareLocalReplicationAsync(remoteConnection, sender.MyriadDatabase, sender.DirectoryDatabase, 0, sender.CurrentUser, Nothing, progress, sender.WindowWatcher, cts.Token, False)

					Else

						Dim resClient As New ResClient(ClientApplicationTypeEnum.GaldeLio_MyriadSchedule)

						res = Await PlayoutCoreShared.PrepareResReplicationAsync(remoteConnection, sender.MyriadDatabase, sender.DirectoryDatabase, 0, sender.CurrentUser, resClient, Nothing, progress, sender.WindowWatcher, cts.Token, False)

						' Only the ResClient path checks for cancellation here. It disconnects the
						' client before leaving so the remote session is not left open.
						If cts.IsCancellationRequested = True Then
							Await resClient.DisconnectAsync()
							w.Close()
							Exit Sub
						End If

					End If

					' A Nothing result means preparation failed or was cancelled. A warning
					' appears only when a non-empty message came back.
					If res.Result Is Nothing Then

						w.Close()
						If res.FailOrExceptionMessage > "" Then
							MessageBox.Show($"{res.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
						End If
						Exit Sub
					End If

					Dim replicationClient = res.Result

					Dim replicationWrapper As New MyriadDatabaseReplicationWrapper
					Await replicationWrapper.InitializeAsync(replicationClient.RemoteReplication)

					Dim stationId As Integer = 0

					Dim stations = replicationWrapper.Stations.Values.ToList

					' The station prompt appears only when per-station attributes are on and the
					' remote side lists at least one station. Otherwise stationId stays 0.
					If replicationWrapper.DatabaseSettings.Media.EnablePerStationAttributes AndAlso stations.Count > 0 Then

						' The wait-cursor override is suspended so the station dialog shows a
						' normal cursor.
						_waitCursor.DisableCursorOverride = True

						Dim stationParams As New SelectStationWindow.SelectStationParams With {
							.OverrideStationsList = stations
						}

						stationId = SelectStationWindow.Show(sender, Nothing, StationInfo.StationTypeEnum.All, stationParams)

						_waitCursor.DisableCursorOverride = False

					End If

					' A negative id means the station dialog was cancelled. The Finally block
					' still closes the progress window.
					If stationId < 0 Then Exit Sub 'Cancelled

					Dim w2 As New ReplicateMediaWindow(sender.MyriadDatabase, sender.DirectoryDatabase, sender.CurrentUser, localStationId)
					w2.MediaWindowLibraryPreferences = My.Application.ReplicateMediaWindowLibraryPreferences
					w2.Owner = sender
					Await w2.LoadInformationAsync(replicationClient, replicationWrapper, remoteConnection, stationId)
					' Show is modeless, so this method finishes and the progress window closes
					' while the media window stays open.
					w2.Show()

				End Using

			Catch ex As Exception
				ReportError(Global.GaldeLio.MyriadSchedule6.My.Resources.DatabaseResources.CommunicatingWithTheRemoteStationErrorText, ex, False)

			Finally
				w?.Close()
				w = Nothing

			End Try

		End If
	End Sub

End Class
