' Downloads the chosen remote media items into the local database and handles the window's load,
' close and unload events. The start handler filters and confirms the items, then sets up a log, a
' cancellable progress window and telemetry counts. On a worker task it exports each remote item's
' files to a temporary folder, imports them under the local id and writes the local item's
' details. IsBusy blocks closing while a run is active, and LastLogFileName exposes the run's log
' to the hyperlink afterwards.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DirectoryMenuStruct
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.File
Imports GaldeLio.Common6.ListExtensions
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Control
Imports GaldeLio.Common6.UI.Threading.TaskExtensions
Imports GaldeLio.Multimedia6.UI.Controls
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Extensions
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Extensions
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Extensions
Imports GaldeLio.MyriadMediaEngineCore6.ItemPlayback
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.OperationalPreferences
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports Microsoft.Win32
Imports MyriadPublicData.Core
Imports MyriadPublicData.Core.SqlEntity
Imports Prism.Commands
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.Visitors
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

Namespace Replication

Partial Public Class ReplicateMediaWindow
    Inherits Window
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Only items whose Action is neither DoNothing nor Delete are downloaded: three items marked
    ''' DoNothing, Delete and AddAsNewLink yield one. An empty set, a declined mapping warning or a
    ''' declined confirmation returns before any state changes.
    ''' </summary>
    Public Async Sub StartButton_Click(sender As Object, e As RoutedEventArgs)
        Dim itemsToReplicate As New List(Of ReplicateMediaItemInfo)
        For Each i In MediaItems
            If i.Action <> ReplicateMediaActionEnum.DoNothing AndAlso i.Action <> ReplicateMediaActionEnum.Delete Then
                itemsToReplicate.Add(i)
            End If
        Next
        If itemsToReplicate.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.ThereAreNoItemsSelectedToDownloadText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        If MatchedAttributes.Count = 0 Then
            ' The default result is No, so pressing Enter on this warning cancels the run.
            If MessageBox.Show(PlayoutStringResources.WarningYouHaveNotSetUpAnyAttributeMappingsDoYouWantToContinueQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) <> MessageBoxResult.Yes Then
                Return
            End If
        End If

        If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToDownloadItemsToYourLocalMediawallImportantAttributesCategoryTagsEtcWillOnlyBeDownloadedTheyMatchViaAttrbuteMappingText, itemsToReplicate.Count), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then
            Return
        End If

        ' Disabling Start and setting IsBusy before the first Await stops a second click from
        ' starting another run, and makes Closing refuse until the Finally block resets both.
        StartButton.IsEnabled = False
        IsBusy = True
        _Cts = New CancellationTokenSource()
        ' The token is held in a local, so the worker loop never reads _Cts, which Unloaded sets
        ' to Nothing.
        Dim token As CancellationToken = _Cts.Token

        ' Clearing the name raises a change, so the previous run's log link goes away until this
        ' run ends.
        LastLogFileName = Nothing
        _AppLog = New AppLog()
        _AppLog.SetupLogging(Path.Combine(_MyriadDatabase.FileLocations.Logs, "Replication"), My.Computer.Name.ToUpper, CType(3, AppLog.FileFlags), True)

        ' The progress object holds _Cts, so its Cancel button signals the same token the loop
        ' checks.
        Progress = New ProgressClass(PlayoutStringResources.DownloadingMediaEllipsisText) With {.MultiLine = False, .ShowCancel = True, .CancellationTokenSource = _Cts}
        Dim progressBarWindow = New ProgressBarWindow(Progress) With {
            .Owner = Me, .ShowEventLog = True}

        Call HelperWpf.CenterOverElement(progressBarWindow, Me)

        progressBarWindow.Show()
        ' Kept in a field so the Finally block can close it however the run ends.
        _ProgressBarWindow = progressBarWindow

        Dim trackProperties As New Dictionary(Of String, String)
        Dim trackMetrics As New Dictionary(Of String, Double)

        trackProperties("connectBy") = If(_RemotePlayoutServerDetails.ConnectByProfile, "profile", "remote")

        ' Counts mappings per remote item type and attribute type. For example, two mappings
        ' sharing both types give one metric with the value 2.
        Dim matchedGroupsCounts = (From attr In MatchedAttributes
                                       Group By attr.RemoteAttribute.ItemType, attr.RemoteAttribute.AttributeType Into Group
                                       Select ItemType, AttributeType, Count = Group.Count).ToList

        For Each c In matchedGroupsCounts
            trackMetrics($"matchedAttributes.{c.ItemType}.{c.AttributeType}") = c.Count
        Next

        Dim newGroupsCounts = (From attr In NewAttributes
                               Group By attr.ItemType, attr.AttributeType Into Group
                               Select ItemType, AttributeType, Count = Group.Count).ToList


        For Each c In newGroupsCounts
            trackMetrics($"newAttributes.{c.ItemType}.{c.AttributeType}") = c.Count
        Next

        Dim downloadCount = 0
        Dim downloaded As Boolean

        Try
            ' The loop runs on a thread-pool task so the window stays responsive. Progress,
            ' _AppLog and downloadCount are touched from that task.
            Await Task.Run(
                Async Function()
                    For Each itemToReplicate In itemsToReplicate
                        Dim displayName = If(itemToReplicate.Action = ReplicateMediaActionEnum.AddAsNewLink,
                                            $"Link {itemToReplicate.NewLinkSourceInfo.Link.ClusterName}",
                                            $"Media {itemToReplicate.MediaItem.ItemSubTitle}")

                        Select Case itemToReplicate.Action
                            Case ReplicateMediaActionEnum.DoNothing,
                                 ReplicateMediaActionEnum.Delete
                                Continue For
                        End Select
                        ' Cancellation is checked only between items, so the item in progress
                        ' finishes first. A cancelled run still counts and reports the items
                        ' already done.
                        If token.IsCancellationRequested Then Exit For

                        ' The remote item's files come down to a folder of their own, its audio is
                        ' imported into the local id, and the local copy of its details (attributes
                        ' mapped) is written over what the import read.
                        Progress?.AddAction(displayName)
                        ' Each item gets a new GUID-named folder, so one item's exported files
                        ' never mix with another's.
                        Dim tempFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
                        Try
                            Dim exported = Await _ReplicationClient.RemoteReplication.ExportMediaItemFilesAsync(itemToReplicate.RemoteItem.MediaId, Progress, tempFolder)
                            ' A missing export result is logged and the item is skipped without
                            ' counting it. The Finally block still deletes the folder.
                            If exported?.Result Is Nothing Then
                                _AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Information, "Replication", $"{displayName}: {exported?.FailOrExceptionMessage()}")
                                Continue For
                            End If
                            Dim imported = Await _ReplicationClient.LocalReplication.ImportMediaItemFilesAsync(itemToReplicate.LocalMediaId, tempFolder, New MyriadMedia.ImportMediaFileParams With {.Progress = Progress}, True)
                            If imported?.Result Is Nothing Then
                                _AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Information, "Replication", $"{displayName}: {imported?.FailOrExceptionMessage()}")
                                Continue For
                            End If
                            ' The local details are written only when a local item with media
                            ' exists; otherwise the imported values stand.
                            If itemToReplicate.LocalItem?.MediaItem IsNot Nothing Then
                                Await _ReplicationClient.LocalReplication.WriteMediaItemAsync(itemToReplicate.LocalItem.MediaItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.None)
                            End If
                            ' The count is bumped on the worker task and read only after the Await
                            ' has finished.
                            downloadCount += 1
                            _AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Information, "Replication", $"{displayName} -> {itemToReplicate.LocalMediaId}")
                        Finally
                            ' Runs on success, on a skip and on an exception, deleting the folder
                            ' and everything in it.
                            If IO.Directory.Exists(tempFolder) Then IO.Directory.Delete(tempFolder, True)
                        End Try
                    Next
                End Function)

            trackMetrics("totalItems") = itemsToReplicate.Count
            trackMetrics("downloadedItems") = downloadCount

            ' downloaded is True only when at least one item came through. It gates the success
            ' box shown after the telemetry is sent.
            If (downloadCount <> 0) Then
                downloaded = True
                _AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Information, "Replication", String.Format(PlayoutStringResources.SuccessfullyDownloaded0ItemsFromRemoteDatabase1Text, downloadCount, _RemoteDatabaseDescription.Description))
            Else
                downloaded = False
                _AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Information, "Replication", String.Format(PlayoutStringResources.NoItemsWereDownloadedFromRemoteDatabase0Text, _RemoteDatabaseDescription.Description))
            End If

        Catch ex As Exception
            ' An exception ends the whole run and skips the remaining items. downloaded stays
            ' False and the item metrics are not set.
            ReportError(PlayoutStringResources.ReplicatingWithRemoteStationText, ex, False)
        Finally
            ' Runs whether the run completed, was cancelled or threw. This re-enables Start and
            ' clears IsBusy so the window can close again.
            _ProgressBarWindow?.Close()
            _ProgressBarWindow = Nothing
            StartButton.IsEnabled = True
            IsBusy = False

        End Try

        ' Sent after failures too, carrying whatever properties and metrics were set before the
        ' failure.
        Call _WindowWatcher.TrackEvent("ReplicateMediaResult", trackProperties, trackMetrics)

        If downloaded Then
            MessageBox.Show(String.Format(PlayoutStringResources.Downloaded01FromRemoteDatabaseText, downloadCount, Pluralise("item", downloadCount)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If

        ' Falls back to an empty string when there is no log. This sets a non-null name, so later
        ' assignments compare values.
        LastLogFileName = If(_AppLog?.GetLogFileName(), "")
    End Sub

    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            ' Raises PropertyChanged only on a real change, so bindings are not refreshed
            ' needlessly.
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged(NameOf(IsBusy))
            End If
        End Set
    End Property

    Public Property LastLogFileName As String
        Get
            Return _LastLogFileName
        End Get
        Set(value As String)
            ' The Nothing test guards the Equals call. As a result, assigning Nothing while the
            ' name is already Nothing still raises a change each time.
            If _LastLogFileName Is Nothing OrElse Not _LastLogFileName.Equals(value) Then
                _LastLogFileName = value
                NotifyPropertyChanged(NameOf(LastLogFileName))
            End If
        End Set
    End Property

    Private Sub LastLogFileHyperlink_Click(sender As Object, e As RoutedEventArgs) Handles LastLogFileHyperlink.Click
        Try
            ' Any exception, such as from an empty or missing name, is swallowed, so the click
            ' then does nothing.
            Process.Start(LastLogFileName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closing is refused while the download runs; otherwise the remote database is let go.
    ''' </summary>
    Private Async Sub ReplicateMediaWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' e.Cancel must be set before the first Await, because WPF reads it as soon as the handler
        ' yields.
        If IsBusy Then
            MessageBox.Show(PlayoutStringResources.YouMustWaitForProcessToCompleteBeforeYouCanCloseThisWindowText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            e.Cancel = True
            Return
        End If
        ' Awaiting hands control back to WPF, so the window goes on closing while the disconnect
        ' completes.
        Await DisconnectFromRemoteAsync()
    End Sub

    ''' <summary>
    ''' Applies the application's culture, so dates and numbers in bindings format as elsewhere.
    ''' </summary>
    Private Sub ReplicateMediaWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

    ''' <summary>
    ''' Drops the log and the token once the window is gone; Closing has let the remote database go.
    ''' </summary>
    Private Sub ReplicateMediaWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Nothing is disposed here; the log and token source are only dropped from their fields.
        _AppLog = Nothing
        _Cts = Nothing
    End Sub

End Class
End Namespace
