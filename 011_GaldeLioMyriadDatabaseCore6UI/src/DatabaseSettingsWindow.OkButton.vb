' Checks the edited database settings and, only if every check passes, saves them. Validation
' stops at the first problem with a warning, sometimes after selecting the tab that holds the bad
' value. The saves run in a fixed order under a wait cursor, with the OK button disabled: media
' ranges, custom field types, changed credentials, remote connections, locations, the settings
' themselves, then notification channels and subscriptions. A checked write that fails re-enables
' the button and leaves the window open, and nothing already written is undone. A JSON snapshot
' goes to the logs folder before the dialog closes with a true result.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports System.Threading.Tasks
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.Credentials
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Friend Class DatabaseSettingsWindow
  Inherits Window

#Region "Event Handlers"
  ''' <summary>
  ''' The watcher is told about the click before any validation, so it hears of it even when a check
  ''' below rejects the settings.
  ''' </summary>
  Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
    _WindowWatcher.UserClickedOk()

    ' Any playout mode other than Normal needs at least one station whose enabler code has
    ' SchedulePlus. If Stations is Nothing, the null-conditional yields Nothing, the If is not
    ' taken, and the check passes.
    If DatabaseSettings.Media.DatabasePlayoutMode <> DatabasePlayoutModeEnum.Normal Then
      If Not Stations?.Any(Function(model) model.EnablerCodeInfo IsNot Nothing AndAlso model.EnablerCodeInfo.SchedulePlus) Then
        GeneralTabItem.IsSelected = True
        DatabasePlayoutModeOptionsTreeViewItem.IsExpanded = True
        DatabasePlayoutModeOptionsTreeViewItem.EnsureVisible()
        MessageBox.Show(My.Resources.DatabaseSettingsResources.MustHaveOneScheduleProStationToChangeDatabaseToOnlyBeUsedWith3RdPartyPlayoutText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
    End If

    ' Remote playout needs at least one enabled remote connection and replication information
    ' turned on. Each failure selects the connections tab so the user sees where to act.
    If DatabaseSettings.Remote.ConnectToRemotePlayout Then
      If Not RemoteConnectionSettings.Any(Function(base) base.IsEnabled) Then
        DatabaseConnectionsTab.IsSelected = True
        MessageBox.Show(My.Resources.ReplicationResources.NoRemoteConnectionsForRemoteBrowsingText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
      If Not _DatabaseSettings.Remote.StoreReplicationInformation Then
        DatabaseConnectionsTab.IsSelected = True
        MessageBox.Show(My.Resources.ReplicationResources.MustTurnOnOptionToStoreAdditionalInformationToAllowDatabaseToBeReplicatedText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
    End If

    ' Each range must have start no greater than end and an end within MaxMediaId, and it must not
    ' overlap any other range.
    For Each Range As MediaRange In _MediaRanges
      If Range.StartId > Range.EndId Then
        MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.StartIdHigherThanEndIdForMediaRangeStartToEndText, Range.StartId, Range.EndId), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
      If Range.EndId > DatabaseSettings.Media.MaxMediaId Then
        MessageBox.Show(My.Resources.DatabaseSettingsResources.MediaRangeEndTooHighErrorText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
      ' Two ranges overlap when each starts no later than the other ends. For 1–100 and 50–200, 50
      ' ≤ 100 and 200 ≥ 1, so they overlap. For 1–100 and 101–200, 101 ≤ 100 fails, so they do
      ' not. Ranges sharing one id, such as 1–100 and 100–200, count as overlapping. IsNot
      ' compares references, so two separate objects with the same bounds are reported.
      Dim Overlaps As List(Of MediaRange) = (From r In _MediaRanges
                                             Where r IsNot Range AndAlso r.StartId <= Range.EndId AndAlso r.EndId >= Range.StartId
                                             Select r).ToList()
      If Overlaps.Count > 0 Then
        MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.RangeStartToEndOverlapsWithOtherRangesText, Range.StartId, Range.EndId, Overlaps.Count), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
    Next

    ' Fewer than six custom field types is refused before any renumbering happens.
    If MediaCustomFieldTypes.Count < 6 Then
      MessageBox.Show(My.Resources.DatabaseSettingsResources.MustHaveAtLeast6MediaCustomFieldTypesText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Exit Sub
    End If

    ' Field types are renumbered from 1 in list order, so moving an entry in the list changes its
    ' stored number. A blank description gets a default, for example "Custom Field 3" for the
    ' third entry.
    For i As Integer = 1 To MediaCustomFieldTypes.Count
      Dim FieldType As MediaCustomFieldType = MediaCustomFieldTypes(i - 1)
      FieldType.FieldType = i
      If String.IsNullOrWhiteSpace(FieldType.Description) Then
        FieldType.Description = String.Format("Custom Field {0}", i)
      End If
    Next

    ' Captions are copied only up to the smaller of the two counts. Captions with no matching text
    ' box keep their current values.
    For i As Integer = 1 To DatabaseSettings.Media.CopyrightCustomCaptions.Count
      If i <= CustomCopyrightFields.Count Then
        DatabaseSettings.Media.CopyrightCustomCaptions(i - 1) = CustomCopyrightFields(i - 1).Text.Trim()
      End If
    Next

    ' Every location needs a name. The message shows the location's id because there is no name to
    ' show.
    For Each Location As LocationInfo In AllLocations
      If String.IsNullOrWhiteSpace(Location.LocationName) Then
        MessageBox.Show(String.Format(My.Resources.GeneralResources.YouMustEnterLocationNameForLocationText, Location.LocationId), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
    Next

    ' In VB, comparing with "" also matches Nothing, so a missing sender address is rejected as
    ' well as an empty one.
    With EmailChannel
      If .IsEnabled Then
        If .Settings.EmailSender.Address = "" Then
          MessageBox.Show(My.Resources.InternetResources.YouNeedToEnterEmailAddressToSendNotificationsFromText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
        If String.IsNullOrWhiteSpace(.Settings.EmailServer.ServerAddress) Then
          MessageBox.Show(My.Resources.InternetResources.NeedToEnterNameOrIpAddressEmailServerToUseToSendNotificationsText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
      End If
    End With

    ' Only the first channel of Pushover type is checked. When it is enabled it needs an
    ' application API key.
    Dim Pushover As PushoverChannel = DirectCast(NotificationChannels.Where(Function(c) c.ChannelType = ChannelTypeEnum.Pushover).FirstOrDefault(), PushoverChannel)
    If Pushover IsNot Nothing Then
      With Pushover
        If .IsEnabled AndAlso String.IsNullOrWhiteSpace(.Settings.ApplicationAPIKey) Then
          MessageBox.Show(My.Resources.InternetResources.NeedToEnterApiKeyFromApplicationYouCreatedInPushoverAccountViaHttpsPushoverNetText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
      End With
    End If

    ' Blank or Nothing recipients are removed and the rest trimmed. These edits land on the
    ' subscription objects even if a later check or save aborts.
    For Each NotificationSubscription As Subscription In NotificationSubscriptions
      NotificationSubscription.Recipients.RemoveAll(Function(r) String.IsNullOrWhiteSpace(If(r, "").Trim()))
      NotificationSubscription.Recipients = NotificationSubscription.Recipients.Select(Function(r) r.Trim()).ToList()
      If NotificationSubscription.Recipients.Count <> 0 Then
        For Each Recipient As String In NotificationSubscription.Recipients
          ' The position of the first "@" decides the kind of recipient. At position 0 it is an
          ' old-style handle and is refused. Later in the string it marks an email address. Absent
          ' (-1), the entry must start with "pushover:".
          Dim AtPosition As Integer = Recipient.IndexOf("@", StringComparison.CurrentCultureIgnoreCase)
          If AtPosition = 0 Then
            MessageBox.Show(My.Resources.InternetResources.NotificationsTwitterRecipientsAreNoLongerSupportedText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
          End If
          If AtPosition >= 1 Then
            If Not ModGeneral.IsInRange(Recipient.IndexOf(".", AtPosition + 1, StringComparison.InvariantCultureIgnoreCase), AtPosition + 1, Recipient.Length - 2) Then
              MessageBox.Show(String.Format(My.Resources.InternetResources.NotificationsInvalidEmailAddressesFor0Text, EnumFunctions.EnumDescription(NotificationSubscription.NotificationType)), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
              Exit Sub
            End If
          ElseIf Not Recipient.StartsWith("pushover:", StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(String.Format(My.Resources.InternetResources.NotificationsRecipientsMustBeValidPushoverAddressText, EnumFunctions.EnumDescription(NotificationSubscription.NotificationType)), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
          End If
        Next
      End If
    Next

    ' Pool import reads the password straight from the password box, since the credential object
    ' only receives it later during saving.
    If DatabaseSettings.Media.IsPoolImportEnabled Then
      If String.IsNullOrWhiteSpace(PoolCredential.Username) OrElse String.IsNullOrWhiteSpace(PoolPasswordBox.Password) Then
        MessageBox.Show(My.Resources.MediaSourceResources.YouMustEnterYourEmailAddressPasswordToUsePromoOnlyServiceText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If
    End If

    With _DatabaseSettings
      ' The seconds entered in the window are converted to TimeSpan values before the settings are
      ' written.
      DatabaseSettings.Media.PreviewIntroLeadOut = TimeSpan.FromSeconds(PreviewIntroLeadOutSeconds)
      DatabaseSettings.Media.PreviewExtroLeadIn = TimeSpan.FromSeconds(PreviewExtroLeadInSeconds)

      Using Wait As New WaitCursor(Me)
        ' Disabling the button stops a second click while the awaits below run. Each early exit
        ' re-enables it.
        OkButton.IsEnabled = False

        ' If no connection is returned, the ranges are not written and saving carries on.
        Using Connection As SqlConnection = .MyriadDatabase.GetNewDbConnection(False)
          If Connection IsNot Nothing Then
            Dim RangesResult As BooleanResult = MyriadMedia.WriteMediaRanges(Connection, _MediaRanges)
            ' A Nothing result gives a Nothing message, which VB compares as "", so only a
            ' non-empty message counts as failure. The same test is used for every result below.
            If RangesResult?.FailOrExceptionMessage() > "" Then
              MessageBox.Show(String.Format("{0}", RangesResult), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
              OkButton.IsEnabled = True
              Exit Sub
            End If
          End If
        End Using

        Dim FieldTypesResult As BooleanResult = Await _MyriadDatabase.WriteMediaCustomFieldTypesAsync(MediaCustomFieldTypes.ToList())
        If FieldTypesResult?.FailOrExceptionMessage() > "" Then
          Wait.DisableCursorOverride = True
          MessageBox.Show(FieldTypesResult.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          OkButton.IsEnabled = True
          Exit Sub
        End If

        ' The password box value is copied in before the comparison, so a changed password alone
        ' makes the secret differ. An unchanged credential is not rewritten.
        IlmCredential.Password = IlmCredentialsPasswordBox.Password
        If Not String.Equals(IlmCredential.Secret, _OriginalIlmCredentialSecret) Then
          ' Clearing both username and password deletes the stored credential, but only when it
          ' already has a reference above zero. Otherwise the credential is written.
          If String.IsNullOrWhiteSpace(IlmCredential.Username) AndAlso String.IsNullOrWhiteSpace(IlmCredential.Password) Then
            If IlmCredential.Reference > 0 Then
              Await _MyriadDatabase.CredentialsStorage.DeleteCredentialAsync(IlmCredential.Reference)
            End If
          Else
            Dim IlmResult As IntegerResult = Await _MyriadDatabase.CredentialsStorage.WriteCredentialAsync(IlmCredential)
            If IlmResult?.FailOrExceptionMessage() > "" Then
              Wait.DisableCursorOverride = True
              MessageBox.Show(IlmResult.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
              OkButton.IsEnabled = True
              Exit Sub
            End If
          End If
        End If

        ' The pool credential follows the same compare, delete-or-write sequence as the credential
        ' above.
        PoolCredential.Password = PoolPasswordBox.Password
        If Not String.Equals(PoolCredential.Secret, _OriginalPoolCredentialSecret) Then
          If String.IsNullOrWhiteSpace(PoolCredential.Username) AndAlso String.IsNullOrWhiteSpace(PoolCredential.Password) Then
            If PoolCredential.Reference > 0 Then
              Await _MyriadDatabase.CredentialsStorage.DeleteCredentialAsync(PoolCredential.Reference)
            End If
          Else
            Dim PoolResult As IntegerResult = Await _MyriadDatabase.CredentialsStorage.WriteCredentialAsync(PoolCredential)
            If PoolResult?.FailOrExceptionMessage() > "" Then
              Wait.DisableCursorOverride = True
              MessageBox.Show(PoolResult.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
              OkButton.IsEnabled = True
              Exit Sub
            End If
          End If
        End If

        ' Stored remote connections whose ConnectionNumber is no longer in the edited list are
        ' deleted first. Then every edited connection is written. If the read returns Nothing, the
        ' deletion pass is skipped.
        If _RemoteConnectionSettingsChanged Then
          Dim ExistingConnections As List(Of RemoteDatabaseSettings) = (Await _MyriadDatabase.ReadDatabaseConnectionsAsync(Of RemoteDatabaseSettings)(ConnectionTypeEnum.RemoteDatabase, Nothing))?.Result
          If ExistingConnections IsNot Nothing AndAlso ModGeneral.HasItems(ExistingConnections) Then
            For Each ExistingConnection As RemoteDatabaseSettings In ExistingConnections
              If Not RemoteConnectionSettings.Any(Function(s) s.ConnectionNumber = ExistingConnection.ConnectionNumber) Then
                Dim DeleteResult As BooleanResult = Await _MyriadDatabase.DeleteDatabaseConnectionAsync(ExistingConnection.ConnectionType, ExistingConnection.ConnectionNumber)
                If DeleteResult?.FailOrExceptionMessage() > "" Then
                  MessageBox.Show(DeleteResult.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                  OkButton.IsEnabled = True
                  Exit Sub
                End If
              End If
            Next
          End If

          For Each Setting As SettingsBase In RemoteConnectionSettings
            ' Each remote connection is stored with StationId set to -1.
            Setting.StationId = -1
            Dim WriteResult As BooleanResult = Await .MyriadDatabase.WriteDatabaseConnectionAsync(Of RemoteDatabaseSettings)(DirectCast(Setting, RemoteDatabaseSettings))
            If WriteResult?.FailOrExceptionMessage() > "" Then
              MessageBox.Show(WriteResult.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
              OkButton.IsEnabled = True
              Exit Sub
            End If
          Next

          ' Listeners hear of the connection change only after every delete and write has
          ' succeeded.
          .MyriadDatabase.TriggerSettingsChanged(New MyriadDatabase.DatabaseConnectionsChanged())
        End If

        ' A False result stops saving without a message here. The settings and notifications below
        ' are then not written.
        If Not Await .MyriadDatabase.UpdateLocationsAsync(AllLocations.ToList(), False) Then
          OkButton.IsEnabled = True
          Exit Sub
        End If

        Await DbCoreShared.WriteDatabaseSettingsAsync(.MyriadDatabase, _DatabaseSettings)

        With _MyriadDatabase.NotificationManager.Storage
          ' Channels and subscriptions are written concurrently, and both must finish before the
          ' replication flag is handled. The subscriptions are stored under the Database
          ' notification class.
          Await Task.WhenAll(.WriteChannelsAsync(_NotificationChannels, False, False), .WriteSubscriptionsAsync(NotificationClassEnum.Database, NotificationSubscriptions.ToList(), False))
        End With

        ' When the database stores replication information, the directory database's flag is
        ' switched on to match. It is written only when the flag is still off.
        If .Remote.StoreReplicationInformation AndAlso _DirectoryDatabase IsNot Nothing AndAlso Not _DirectoryDatabase.DirectorySettings.StoreReplicationInformation Then
          _DirectoryDatabase.DirectorySettings.StoreReplicationInformation = True
          _DirectoryDatabase.WriteSettings(_DirectoryDatabase.DirectorySettings)
        End If

        Try
          Dim Json As String = JsonConvert.SerializeObject(_DatabaseSettings)
          ' The snapshot file name joins the machine name with the UTC time in sortable "s"
          ' format. Colons are replaced by hyphens because Windows file names cannot contain them.
          Dim SnapshotPath As String = Path.Combine(.MyriadDatabase.FileLocations.Logs, "DatabaseSettings")
          If GaldeLio.SharedMethods.CreateDirectory(SnapshotPath, False) Then
            SnapshotPath = Path.Combine(SnapshotPath, String.Format("Snapshot-{0}-{1}.json", Environment.MachineName, Date.UtcNow.ToString("s").Replace(":", "-")))
            Try
              File.WriteAllText(SnapshotPath, Json)
              ___BRDebug.Append(String.Format("written snapshot of settings to  '{0}'", SnapshotPath), DebugMode.Verbose, DebugIndent.None)
            Catch ex As Exception
              ___BRDebug.ReportError(String.Format(My.Resources.DatabaseSettingsResources.WritingSnapshotDatabaseSettingsToValueAlthoughYourSettingsHaveBeenSavedToDatabaseText, SnapshotPath), ex, False)
            End Try
          End If
        Catch ex As Exception
          ___BRDebug.ReportError(My.Resources.DatabaseSettingsResources.CreatingSnapshotDatabaseSettingsAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText, ex, False)
        End Try

        ' The button is re-enabled before the wait cursor is disposed at End Using.
        OkButton.IsEnabled = True
      End Using
    End With

    Try
      ' Setting DialogResult closes the window. WPF throws if the window was not opened with
      ' ShowDialog, and that exception is ignored here.
      DialogResult = True
    Catch ex As Exception
    End Try
  End Sub
#End Region

End Class
