Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.Credentials
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadMediaEngineCore6

' The database settings window's lists (media ranges, custom fields, locations, connections,
' notifications, stations and credentials), how they are read, the commands that edit them, and
' the maintenance buttons of the Advanced tab.
Partial Friend Class DatabaseSettingsWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Lists"

    Private _ShowExternalPlayoutSettings As Boolean
    Public Property ShowExternalPlayoutSettings As Boolean
        Get
            Return _ShowExternalPlayoutSettings
        End Get
        Set(value As Boolean)
            If _ShowExternalPlayoutSettings <> value Then
                _ShowExternalPlayoutSettings = value
                NotifyPropertyChanged(NameOf(ShowExternalPlayoutSettings))
            End If
        End Set
    End Property

    Private _ShowSplitPlaybackOptions As Boolean
    Public Property ShowSplitPlaybackOptions As Boolean
        Get
            Return _ShowSplitPlaybackOptions
        End Get
        Set(value As Boolean)
            If _ShowSplitPlaybackOptions <> value Then
                _ShowSplitPlaybackOptions = value
                NotifyPropertyChanged(NameOf(ShowSplitPlaybackOptions))
            End If
        End Set
    End Property

    Private _MediaRanges As ObservableCollection(Of MediaRange)
    Public Property MediaRanges As ObservableCollection(Of MediaRange)
        Get
            Return _MediaRanges
        End Get
        Set(value As ObservableCollection(Of MediaRange))
            _MediaRanges = value
            NotifyPropertyChanged(NameOf(MediaRanges))
        End Set
    End Property

    Private _MediaCustomFieldTypes As ObservableCollection(Of MediaCustomFieldType)
    Public Property MediaCustomFieldTypes As ObservableCollection(Of MediaCustomFieldType)
        Get
            Return _MediaCustomFieldTypes
        End Get
        Set(value As ObservableCollection(Of MediaCustomFieldType))
            _MediaCustomFieldTypes = value
            NotifyPropertyChanged(NameOf(MediaCustomFieldTypes))
        End Set
    End Property

    Private _CustomCopyrightFields As ObservableCollection(Of CustomCopyrightFieldWrapper)
    Public Property CustomCopyrightFields As ObservableCollection(Of CustomCopyrightFieldWrapper)
        Get
            Return _CustomCopyrightFields
        End Get
        Set(value As ObservableCollection(Of CustomCopyrightFieldWrapper))
            _CustomCopyrightFields = value
            NotifyPropertyChanged(NameOf(CustomCopyrightFields))
        End Set
    End Property

    Public Property AllLocations As List(Of LocationInfo)
        Get
            Return _AllLocations
        End Get
        Set(value As List(Of LocationInfo))
            _AllLocations = value
            NotifyPropertyChanged(NameOf(AllLocations))
        End Set
    End Property

    ''' <summary>
    ''' The remote database connections being edited; written back on OK when they have changed.
    ''' </summary>
    Public Property RemoteConnectionSettings As ObservableCollection(Of SettingsBase)
        Get
            Return _RemoteConnectionSettings
        End Get
        Set(value As ObservableCollection(Of SettingsBase))
            _RemoteConnectionSettings = value
            NotifyPropertyChanged(NameOf(RemoteConnectionSettings))
        End Set
    End Property

    Public Property NotificationChannels As List(Of ChannelBase)
        Get
            Return _NotificationChannels
        End Get
        Set(value As List(Of ChannelBase))
            _NotificationChannels = value
            NotifyPropertyChanged(NameOf(NotificationChannels))
        End Set
    End Property

    Public Property EmailChannel As EmailChannel
        Get
            Return _EmailChannel
        End Get
        Set(value As EmailChannel)
            _EmailChannel = value
            NotifyPropertyChanged(NameOf(EmailChannel))
        End Set
    End Property

    Public Property NotificationSubscriptions As List(Of Subscription)
        Get
            Return _NotificationSubscriptions
        End Get
        Set(value As List(Of Subscription))
            _NotificationSubscriptions = If(value, New List(Of Subscription))
            _NotificationsCollectionViewSource = New CollectionViewSource With {.Source = _NotificationSubscriptions}
            NotificationsListBox.ItemsSource = _NotificationsCollectionViewSource.View
            NotifyPropertyChanged(NameOf(NotificationSubscriptions))
        End Set
    End Property

    Public Property Stations As ObservableCollection(Of StationInfoViewModel)
        Get
            Return _Stations
        End Get
        Set(value As ObservableCollection(Of StationInfoViewModel))
            _Stations = value
            NotifyPropertyChanged(NameOf(Stations))
        End Set
    End Property

    Public ReadOnly Property PoolCredential As UsernamePasswordCredential
        Get
            Return _PoolCredential
        End Get
    End Property

    Public ReadOnly Property IlmCredential As UsernamePasswordClientSecretCredential
        Get
            Return _IlmCredential
        End Get
    End Property

#End Region

#Region "Reading"

    ''' <summary>
    ''' Reads the stored pool (PromoOnly) and ILM credentials into the password boxes; a missing one
    ''' starts empty. The secrets read are kept so OK writes only what changed.
    ''' </summary>
    Public Async Function LoadSettingsAsync() As Task
        Dim pool = Await _MyriadDatabase.CredentialsStorage.ReadDatabaseCredentialsAsync(CredentialTypeEnum.PromoOnly, True)
        _PoolCredential = If(TryCast(pool?.Result?.FirstOrDefault, UsernamePasswordCredential), New UsernamePasswordCredential With {.CredentialType = CredentialTypeEnum.PromoOnly})
        _OriginalPoolCredentialSecret = If(_PoolCredential.Secret, "")
        PoolPasswordBox.Password = If(_PoolCredential.Password, "")
        NotifyPropertyChanged(NameOf(PoolCredential))

        Dim ilm = Await _MyriadDatabase.CredentialsStorage.ReadDatabaseCredentialsAsync(CredentialTypeEnum.ILM, True)
        _IlmCredential = If(TryCast(ilm?.Result?.FirstOrDefault, UsernamePasswordClientSecretCredential), New UsernamePasswordClientSecretCredential With {.CredentialType = CredentialTypeEnum.ILM})
        _OriginalIlmCredentialSecret = If(_IlmCredential.Secret, "")
        IlmCredentialsPasswordBox.Password = If(_IlmCredential.Password, "")
        NotifyPropertyChanged(NameOf(IlmCredential))
    End Function

    ''' <summary>
    ''' The database-wide notification subscriptions.
    ''' </summary>
    Private Async Sub ReadNotificationSubscriptionsAsync()
        Dim result = Await _MyriadDatabase.NotificationManager.Storage.ReadAllSubscriptionsAsync()
        Dim types = Subscription.GetAllNotificationTypesForClass(NotificationClassEnum.Database)
        NotificationSubscriptions = If(result?.Result, New List(Of Subscription)).Where(Function(s) types.Contains(s.NotificationType)).ToList()
    End Sub

    ''' <summary>
    ''' Every station, each with its enabler code (which decides what the database's playout mode may
    ''' be set to).
    ''' </summary>
    Private Async Sub LoadStations()
        Dim infos = Await _MyriadDatabase.ReadStationInfosAsync(Nothing, Nothing, True)
        Dim models As New ObservableCollection(Of StationInfoViewModel)
        For Each info In If(infos, New List(Of StationInfo)).OrderBy(Function(s) s.StationId)
            models.Add(New StationInfoViewModel(info) With {.EnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(info.StationId, False, False, True)})
        Next
        Stations = models
    End Sub

    ''' <summary>
    ''' The locations that use the database; only playout locations and, unless asked, not the hidden
    ''' ones.
    ''' </summary>
    Private Async Sub ReadLocationsAsync()
        Dim locations = Await _MyriadDatabase.ReadLocationInfosAsync(If(_ShowPlayoutLocationsOnly, LocationInfo.SoftwareTypeEnum.Playout, CType(Nothing, LocationInfo.SoftwareTypeEnum?)), Nothing, True)
        AllLocations = If(locations, New List(Of LocationInfo)).Where(Function(l) _ShowHiddenLocations OrElse Not l.IsHidden).ToList()
    End Sub

#End Region

#Region "Commands"

    Private Sub RemoveLocationRoomPairing(location As LocationInfo)
        If location Is Nothing Then Return
        location.LiveRoomId = Nothing
        location.LiveStudioKey = Nothing
    End Sub

    Private Sub AddConnection(connectionType As ConnectionTypeEnum?)
        If connectionType.GetValueOrDefault(ConnectionTypeEnum.RemoteDatabase) <> ConnectionTypeEnum.RemoteDatabase Then Return
        Dim number As Integer = If(RemoteConnectionSettings.Any, RemoteConnectionSettings.Max(Function(c) c.ConnectionNumber) + 1, 1)
        RemoteConnectionSettings.Add(New RemoteDatabaseSettings With {.ConnectionNumber = number, .StationId = -1})
        _RemoteConnectionSettingsChanged = True
    End Sub

    ''' <summary>
    ''' Connections are edited in the grid's cells; this selects the row and marks the list changed.
    ''' </summary>
    Private Sub EditConnection(connection As SettingsBase)
        If connection Is Nothing Then Return
        ConnectionsListView.SelectedItem = connection
        _RemoteConnectionSettingsChanged = True
    End Sub

    Private Sub RemoveConnection(connection As SettingsBase)
        If connection Is Nothing Then Return
        If RemoteConnectionSettings.Remove(connection) Then _RemoteConnectionSettingsChanged = True
    End Sub

    Private Function CanExecuteEditNotificationReference(subscription As Subscription) As Boolean
        Return subscription IsNot Nothing
    End Function

    ''' <summary>
    ''' Asks for the reference that narrows the subscription (for example one task's); blank means
    ''' every notification of its type.
    ''' </summary>
    Private Sub ExecuteEditNotificationReference(subscription As Subscription)
        If subscription Is Nothing Then Return
        Dim answer As String = If(subscription.NotificationReference, "")
        If GoodInputbox.Show(Me, subscription.NotificationTypeDescription, answer, answer, ___BRGeneral.GetApplicationTitle()) Then
            subscription.NotificationReference = If(String.IsNullOrWhiteSpace(answer), Nothing, answer.Trim())
        End If
    End Sub

    Private Async Sub AddStationAsync()
        Await AddNewStationAsync(Nothing)
    End Sub

    ''' <summary>
    ''' A split station is added under the first playout station.
    ''' </summary>
    Private Async Sub AddSplitStationAsync()
        Dim parent = Stations?.FirstOrDefault(Function(s) s.Model?.StationType = StationInfo.StationTypeEnum.Playout)
        If parent Is Nothing Then Return
        Await AddNewStationAsync(parent.Model)
    End Sub

    Private Async Function AddNewStationAsync(parentStation As StationInfo) As Task
        Dim name As String = ""
        If Not GoodInputbox.Show(Me, "What is the name of the new station?", name, "", ___BRGeneral.GetApplicationTitle()) OrElse String.IsNullOrWhiteSpace(name) Then Return
        Dim info As New StationInfo With {
            .StationId = If(Stations IsNot Nothing AndAlso Stations.Any, Stations.Max(Function(s) s.Model.StationId) + 1, 1),
            .StationName = name.Trim(),
            .StationType = If(parentStation Is Nothing, StationInfo.StationTypeEnum.Playout, StationInfo.StationTypeEnum.SplitPlayer),
            .ParentStationId = parentStation?.StationId,
            .IsEnabled = True,
            .IsVisible = True
        }
        Using New WaitCursor(Me)
            Dim result = Await _MyriadDatabase.CreateStationAsync(New MyriadDatabase.CreateStationParams With {.StationInfo = info}, Nothing, False)
            If result?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(result.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End Using
        LoadStations()
    End Function

    Private Async Sub EditStationAsync(station As StationInfoViewModel)
        If station?.Model Is Nothing Then Return
        If Await DbCoreUIShared.DisplayStationSettingsAsync(Me, _MyriadDatabase, station.Model.StationId) Then LoadStations()
    End Sub

    Private Async Sub EditStationsSettings(station As StationInfoViewModel)
        If station?.Model Is Nothing Then Return
        Await DbCoreUIShared.DisplayStationSettingsAsync(Me, _MyriadDatabase, station.Model.StationId)
    End Sub

#End Region

#Region "Element handlers"

    ''' <summary>
    ''' Keys typed into an editor inside a tree item are left to the editor; elsewhere Space does not
    ''' toggle the settings tree's items.
    ''' </summary>
    Private Sub TreeViewKeyDownPreviewHandler(sender As Object, e As KeyEventArgs)
        If TypeOf e.OriginalSource Is System.Windows.Controls.Primitives.TextBoxBase OrElse TypeOf e.OriginalSource Is System.Windows.Controls.PasswordBox Then Return
        If e.Key = Key.Space AndAlso TypeOf e.OriginalSource Is Telerik.Windows.Controls.RadTreeViewItem Then e.Handled = True
    End Sub

    ''' <summary>
    ''' A space in a connection address is not allowed.
    ''' </summary>
    Private Sub LocationConnAddressTextBox_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Space Then e.Handled = True
    End Sub

    Private Sub RefreshLocationsListButton_Click(sender As Object, e As RoutedEventArgs) Handles RefreshLocationsListButton.Click
        ReadLocationsAsync()
    End Sub

    Private Sub NotificationSubscriberHelpButton_Click(sender As Object, e As RoutedEventArgs) Handles NotificationSubscriberHelpButton.Click
        DbCoreShared.NotificationSubscriberHelp(Me)
    End Sub

    Private Sub RemoveNewsDatabaseLinkButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveNewsDatabaseLinkButton.Click
        RemoveConnection(TryCast(ConnectionsListView.SelectedItem, SettingsBase))
    End Sub

    ''' <summary>
    ''' Fewer than six custom field types are not allowed, so a delete that would leave fewer is
    ''' refused.
    ''' </summary>
    Private Sub CustomMediaFieldsGridView_Deleting(sender As Object, e As Telerik.Windows.Controls.GridView.GridViewDeletingEventArgs) Handles CustomMediaFieldsGridView.Deleting
        Dim deleting = If(e.Items?.Cast(Of Object).Count, 0)
        If MediaCustomFieldTypes IsNot Nothing AndAlso MediaCustomFieldTypes.Count - deleting < 6 Then
            e.Cancel = True
            MessageBox.Show(My.Resources.DatabaseSettingsResources.MustHaveAtLeast6MediaCustomFieldTypesText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Private Sub ExplainOneMusicCertaintyButton_Click(sender As Object, e As RoutedEventArgs) Handles ExplainOneMusicCertaintyButton.Click
        Dim certainty As Double = If(DatabaseSettings?.SmartInfo?.SearchMinimumCertainty, 0.7)
        MessageBox.Show(String.Format("OneMusic gives each artist or release it finds a certainty, from 0% (no match) to 100% (an exact match).{0}{0}Smart info only uses a OneMusic match whose certainty is at least {1:P0}; a lower setting finds more matches, and more wrong ones.", vbLf, certainty),
                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ''' <summary>
    ''' Starts the database housekeeping now, in the background, as the housekeeping task does.
    ''' </summary>
    Private Async Sub RunHousekeepingButton_Click(sender As Object, e As RoutedEventArgs) Handles RunHousekeepingButton.Click
        Dim question = String.Join(vbLf & vbLf, My.Resources.DatabaseSettingsResources.HousekeepingRunsAutomaticallyEveryFewHoursButThisWillStartTheProcessRunningNowText,
                                   My.Resources.DatabaseSettingsResources.ThisHousekeepingIncludesDeletingAnyMediaItemsThatArePastTheirDeletionDateText,
                                   String.Format(My.Resources.DatabaseSettingsResources.AreYouSureYouWantToStartHousekeepingRunNowQuestionText, vbLf))
        If MessageBox.Show(question, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
        Dim housekeeping As New CLHousekeepingMyriadTask(Nothing, _MyriadDatabase, _DirectoryDatabase)
        Dim result = Await housekeeping.PrepareTaskAsync(New EmptyMyriadTaskParams, Nothing)
        If result?.Result = True Then result = housekeeping.StartTask()
        If result?.Result = True Then
            MessageBox.Show(My.Resources.DatabaseSettingsResources.MyriadDatabaseSecurityDatabaseHousekeepingHaveBeenStartedWillRunInBackgroundText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            MessageBox.Show(result?.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Private Async Sub ResetMediaReservationsButton_Click(sender As Object, e As RoutedEventArgs) Handles ResetMediaReservationsButton.Click
        Dim question = String.Format(My.Resources.DatabaseSettingsResources.ResetMediaReservationsQuestionPart1Text & My.Resources.DatabaseSettingsResources.ResetMediaReservationsQuestionPart2Text &
                                     My.Resources.DatabaseSettingsResources.ResetMediaReservationsQuestionPart3Text & My.Resources.DatabaseSettingsResources.ResetMediaReservationsQuestionPart4Text, vbLf, vbLf, vbLf)
        If MessageBox.Show(question, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
        Using New WaitCursor(Me)
            Dim result = Await _MyriadDatabase.Media.ResetAllReservationsAsync()
            If result.FailOrExceptionMessage() > "" Then
                MessageBox.Show(result.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
        End Using
        MessageBox.Show(My.Resources.DatabaseSettingsResources.MediaItemTypeReservationsHaveBeenResetInDatabaseText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Async Sub ClearDeletedMediaItemInfoButton_Click(sender As Object, e As RoutedEventArgs) Handles ClearDeletedMediaItemInfoButton.Click
        If MessageBox.Show(My.Resources.DatabaseSettingsResources.RemoveAllChangedDeletedMediaItemInstructionsFromTheDatabaseText & "?", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
        Using New WaitCursor(Me)
            Dim result = Await _MyriadDatabase.Media.ExpungeDeletedItemsAsync()
            If result.FailOrExceptionMessage() > "" Then
                MessageBox.Show(result.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End Using
    End Sub

    Private Async Sub RemoveDisusedSharedMediaAttributesButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveDisusedSharedMediaAttributesButton.Click
        Dim question = String.Format(My.Resources.DatabaseSettingsResources.RemoveDisusedAttributesQuestionPart1Text & My.Resources.DatabaseSettingsResources.RemoveDisusedAttributesQuestionPart2Text &
                                     My.Resources.DatabaseSettingsResources.RemoveDisusedAttributesQuestionPart3Text, vbLf, vbLf, vbLf)
        If MessageBox.Show(question, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
        Using New WaitCursor(Me)
            Dim result = Await _MyriadDatabase.Media.RemoveDisusedSharedAttributesAsync()
            If result.FailOrExceptionMessage() > "" Then
                MessageBox.Show(result.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Clears the external information (profiles and links) stored for the artist named, so smart
    ''' info looks it up afresh.
    ''' </summary>
    Private Async Sub ClearArtistExternalInfo_Click(sender As Object, e As RoutedEventArgs) Handles ClearArtistExternalInfo.Click
        Dim artistName As String = ""
        If Not GoodInputbox.Show(Me, "Which artist's external information do you want to clear?", artistName, "", ___BRGeneral.GetApplicationTitle()) OrElse String.IsNullOrWhiteSpace(artistName) Then Return
        Dim names = Await _MyriadDatabase.Media.ReadAllArtistNamesAsync(artistName.Trim())
        If names Is Nothing OrElse Not names.Any(Function(n) String.Equals(n, artistName.Trim(), StringComparison.CurrentCultureIgnoreCase)) Then
            MessageBox.Show($"No artist called '{artistName.Trim()}' was found.", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        Dim artistId = Await _MyriadDatabase.Media.ReadOrInsertArtistNameAsync(artistName.Trim())
        If artistId?.Result > 0 Then
            For Each infoType As ArtistExternalInfo.ExternalInfoTypesEnum In [Enum].GetValues(GetType(ArtistExternalInfo.ExternalInfoTypesEnum)).Cast(Of ArtistExternalInfo.ExternalInfoTypesEnum).Distinct
                Await _MyriadDatabase.Media.WriteArtistExternalInfoAsync(artistId.Result, infoType, "")
            Next
        End If
    End Sub

#End Region

End Class
