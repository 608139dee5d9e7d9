Namespace Notifications

    ''' <summary>
    ''' Definitions of all available notification types, grouped by notification class
    ''' </summary>
    Public Enum NotificationTypeEnum
        ' Machine level events
        MachineStartup = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE             ' Machine has started up
        ''' <summary>
        ''' Each value is its class base plus an offset and must stay inside that class's BASE to
        ''' END range in Constants, or GetNotificationClassForType puts it in another class.
        ''' </summary>
        MachineShutdown = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 1        ' Machine is shutting down / has shut down  - mail is sent when the computer starts up following a power-down
        MachineUnresponsive = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 2    ' Machine appears to be losing network access or has hung
        ApplicationStarted = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 3     ' A program such as mediamanager has started
        ApplicationStopped = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 4     ' A program such has mediamanager has been closed
        ServiceStarted = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 5         ' A backgound service has started (receiving messages, processing queue)
        ServiceStopped = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE + 6         ' A background service has stopped (after queue processing completes)

        ' Database level events
        BlackoutsImported = Constants.DATABASE_NOTIFICATIONTYPE_BASE              ' Report on blackouts imported during a schedule import
        BlackoutsRejected = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 1          ' Report on blackouts rejected during a schedule import
        ItemDeleted = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 2                ' An item was deleted (generic)
        AlbumDeleted = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 3               ' An album was deleted
        AlbumPublished = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 4             ' An album was published
        AlbumClosed = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 5                ' An album was closed
        ActivePlaylistsMissing = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 6     ' Active playlists found to be missing   
        ActivePlaylistsRepairFailed = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 7     ' Active playlists found to be missing, repair attempt failed
        ActivePlaylistsRepaired = Constants.DATABASE_NOTIFICATIONTYPE_BASE + 8     ' Active playlists found to be missing, repair attempt succeeded   

        ' Station level events
        SystemAlert = Constants.STATION_NOTIFICATIONTYPE_BASE                     ' Misc alerts generated
        SWPrimePlaylistMissing = Constants.STATION_NOTIFICATIONTYPE_BASE + 1  ' Prime Playlist is missing from Myriad
        SWPrimePlaylistRepairFailed = Constants.STATION_NOTIFICATIONTYPE_BASE + 2 ' Prime Playlist was not updated in SW after playout backup cleared
        ''' <summary>
        ''' Station offsets are not contiguous (+10, +16, +26). A new member needs an unused offset,
        ''' because two members with one value cannot be told apart.
        ''' </summary>
        TrafficExportGenericMessage = Constants.STATION_NOTIFICATIONTYPE_BASE + 10 ' Traffic script export message
        SWRegeneratePlaylistsError = Constants.STATION_NOTIFICATIONTYPE_BASE + 16 ' When a request to regenerated playlists failed
        ''' <summary>
        ''' Declared here but numerically between TrafficPurge (+25) and TrafficMonthlySettings
        ''' (+27). Sorting and grouping use the value, never the declaration order.
        ''' </summary>
        SWRegeneratePlaylistsWarning = Constants.STATION_NOTIFICATIONTYPE_BASE + 26 ' When a request to regenerated playlists return warnings
        SyncFailed = Constants.STATION_NOTIFICATIONTYPE_BASE + 17                 ' When all syncing with SW is failing
        SyncScheduleChanged = Constants.STATION_NOTIFICATIONTYPE_BASE + 18        ' When syncing schedule record is changed
        SyncZoneStationChanged = Constants.STATION_NOTIFICATIONTYPE_BASE + 19      ' When syncing zone defn record has a station change
        MessageError = Constants.STATION_NOTIFICATIONTYPE_BASE + 20               ' When a message error occurs, such as a missing mediaID or unable to set a playout time, etc
        StartupRecovery = Constants.STATION_NOTIFICATIONTYPE_BASE + 21            ' When a the startup recovery system of SW runs and restores the subsystems (or fails)
        LargeRegeneration = Constants.STATION_NOTIFICATIONTYPE_BASE + 22          ' When a regen affects more than housekeeping options
        TrafficOverScheduled = Constants.STATION_NOTIFICATIONTYPE_BASE + 23        ' When a regen leads to overscheduling
        TrafficImportBlocked = Constants.STATION_NOTIFICATIONTYPE_BASE + 24       ' When a traffic import added one or more song overlays and left the others unchanged
        TrafficPurge = Constants.STATION_NOTIFICATIONTYPE_BASE + 25               '  When a traffic purge was run and events for a day were deleted
        TrafficMonthlySettings = Constants.STATION_NOTIFICATIONTYPE_BASE + 27     '  When a traffic monthly settings was export
        TrafficFailed = Constants.STATION_NOTIFICATIONTYPE_BASE + 28     '  When a traffic has failed to import at the required time


        ' Autoimporter events
        AutoImporterStartupFailed = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE   ' Autoimporter failed at startup
        AutoImporterImportFailed = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 1  ' Autoimporter failed at import
        AutoImporterExportSubmitFailed = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 5  ' Autoimporter export submission has failed
        AutoImporterExportResultFailed = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 6  ' Result collection of autoimporter
        AutoImporterExportResultRecovered = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 7  ' Result collection of autoimporter
        AutoImporterImportComplete = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 8  ' Autoimport completed
        AutoImporterImportTelegramComplete = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE + 9  ' Autoimport of telegram completed

        ' Local Sync events
        LocalSyncStartupFailed = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 0    ' Local sync failed at startup
        LocalSyncExportSubmitFailed = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 1    ' Local sync export submission has failed
        LocalSyncExportResultFailed = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 2    ' Local sync result has failed
        LocalSyncImportFailed = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 3    ' Local sync failed for import
        LocalSyncImportWarning = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 4    ' Local sync import has warnings
        LocalSyncImportUpdateApplied = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 5    ' Local sync has applied updates
        LocalSyncImportApplyFailed = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE + 6    ' Local sync failed to apply updates

        ' Playout Backup events
        PlayoutBackupArchiveFailed = Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE    ' Playout backup archive failed
        PlayoutBackupClearFailed = Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE + 1  ' Playout backup clear failed
        PlayoutBackupUpdateLogCleared = Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE + 2  ' On start up of application, if logs were cleared
        PlayoutBackupOrderCleared = Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE + 3  ' On start up of application, LogOrders were cleared updating DailyFlowTemporary and they were restored


        ' News Update events
        NewsItemPublished = Constants.NEWS_NOTIFICATIONTYPE_BASE                   ' An album was published for a date containing news
        NewsArchiveFailed = Constants.NEWS_NOTIFICATIONTYPE_BASE + 2              ' An album was closed but the archiving failed
        <System.ComponentModel.Description("A story marked with the 'Important' priority is captured")> Ntf400101ImportantStory = Constants.NEWS_NOTIFICATIONTYPE_BASE + 101
        <System.ComponentModel.Description("A story marked with the 'Flash' priority is captured")> Ntf400102FlashStory = Constants.NEWS_NOTIFICATIONTYPE_BASE + 102

        ' Myriad tasks
        MyriadTaskFailed = Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE               ' Dedicated to any MyriadTasks that have string notification type	
        PublishAlbumTaskFailed = Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE + 1 ' Dedicated to Publishing Albums task
        CloseAlbumTaskFailed = Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE + 2   ' Dedicated to Clossing a Album task

        ' Members the callers use with the numbers the other copy of this enum fixed
        <System.ComponentModel.Description("AI Voice Links: New audio creation failed")> AiVoiceLinkGenerateMediaFailed = 111122
        <System.ComponentModel.Description("AI Voice Links: New audio created")> AiVoiceLinkGenerateMediaSuccess = 111121
        <System.ComponentModel.Description("Myriad AutoImporter: Import Failed (will retry)")> AutoImporterImportRetryable = 200111
        <System.ComponentModel.Description("Myriad AutoImporter: Imported Successfully")> AutoImporterImportSuccess = 200101
        <System.ComponentModel.Description("Myriad Task: Finished")> MyriadTaskFinished = 500121
        <System.ComponentModel.Description("Myriad Task: Started Successfully")> MyriadTaskStarted = 500101
        <System.ComponentModel.Description("Myriad Schedule: Myriad removed old hours")> ScheduleAutoRemovedOldEntries = 109141
        <System.ComponentModel.Description("Myriad Schedule: Myriad auto-scheduled/imported Adverts")> ScheduleAutoScheduledAdverts = 109161
        <System.ComponentModel.Description("Myriad Schedule: Myriad emergency scheduled Adverts")> ScheduleEmergencyScheduledAdverts = 109171
        <System.ComponentModel.Description("Myriad Schedule: Myriad removed old hours to be replaced")> ScheduleOverwritingHours = 109145
        <System.ComponentModel.Description("Myriad Schedule: User removed scheduled hours")> ScheduleUserRemovedHours = 109149
        <System.ComponentModel.Description("Myriad Schedule: User scheduled Adverts")> ScheduleUserScheduledAdverts = 109151
        <System.ComponentModel.Description("Myriad Playout: Log auto-filled")> AutoFillLogSucceeded = 105101
        <System.ComponentModel.Description("Myriad Playout: Active items list reducing")> ActiveItemsListReducing = 105111
        <System.ComponentModel.Description("Myriad Playout: Sending log update failed")> SendLogUpdateFailed = 105121

    End Enum


    Public Enum NotificationResultCode
        Published
    End Enum

    ''' <summary>
    ''' Each class value equals its type base, so CInt(NotificationClassEnum.News) = 400000 =
    ''' NewsItemPublished.
    ''' </summary>
    Public Enum NotificationClassEnum
        Station = Constants.STATION_NOTIFICATIONTYPE_BASE
        Database = Constants.DATABASE_NOTIFICATIONTYPE_BASE
        MachineLocal = Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE
        AutoImporter = Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE
        LocalSync = Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE
        PlayoutBackup = Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE
        News = Constants.NEWS_NOTIFICATIONTYPE_BASE
        MyriadTask = Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE
    End Enum

    ''' <summary>
    ''' Texts of a notification, with fallbacks between them
    ''' </summary>
    Public Class NotificationParams

        Private _Title As String
        Public Property Title As String
            Get
                ' VB string comparison treats Nothing as "", so an unset or empty title falls
                ' back. A whitespace-only title still counts as text.
                If _Title > "" Then Return _Title
                Return FallbackInformation
            End Get
            Set(value As String)
                If _Title Is Nothing OrElse _Title.Equals(value) = False Then
                    _Title = value
                End If
            End Set
        End Property

        Private _SimpleText As String
        ''' <summary>
        ''' Plain text for pagers/sms
        ''' </summary>
        Public Property SimpleText As String
            Get
                ' Fallback chain is SimpleText, then LongText, then Title, then
                ' FallbackInformation. With only FallbackInformation set, all three texts return
                ' it.
                If _SimpleText > "" Then Return _SimpleText
                Return LongText
            End Get
            Set(value As String)
                If _SimpleText Is Nothing OrElse _SimpleText.Equals(value) = False Then
                    _SimpleText = value
                End If
            End Set
        End Property

        Private _LongText As String
        ''' <summary>
        ''' Full text for email
        ''' </summary>
        Public Property LongText As String
            Get
                If _LongText > "" Then Return _LongText
                Return Title
            End Get
            Set(value As String)
                If _LongText Is Nothing OrElse _LongText.Equals(value) = False Then
                    _LongText = value
                End If
            End Set
        End Property

        Public Property FallbackInformation As String

        ''' <summary>
        ''' Fills {n} placeholders in each stored text from the given parameters.
        ''' </summary>
        Public Sub ProcessParameters(ParamArray parameters() As String)
            ' With no parameters all four texts become "", so every getter then returns "".
            If parameters.Count <= 0 Then
                Title = ""
                LongText = ""
                SimpleText = ""
                FallbackInformation = ""
            Else
                ' Formats the backing fields, not the getters, so a text is formatted only if it
                ' was set itself. The template is overwritten, so a second call has no
                ' placeholders left to fill. Example: "{0} failed on {1}" with ("Import",
                ' "Studio1") gives "Import failed on Studio1".
                If _Title > "" Then
                    Try
                        ' A failing format, such as {2} with two parameters or an unmatched brace,
                        ' is swallowed and leaves this text unformatted.
                        _Title = String.Format(_Title, parameters)
                    Catch ex As Exception

                    End Try
                End If

                If _LongText > "" Then
                    Try
                        _LongText = String.Format(_LongText, parameters)
                    Catch ex As Exception

                    End Try
                End If

                If _SimpleText > "" Then
                    Try
                        _SimpleText = String.Format(_SimpleText, parameters)
                    Catch ex As Exception

                    End Try
                End If

                If FallbackInformation > "" Then
                    Try
                        FallbackInformation = String.Format(FallbackInformation, parameters)
                    Catch ex As Exception

                    End Try
                End If


            End If

        End Sub

        ''' <summary>
        ''' Goes through the getters, so it is True only when the texts resolve to blank after all
        ''' fallbacks, including FallbackInformation.
        ''' </summary>
        Public Function IsMissingText() As Boolean
            Return String.IsNullOrWhiteSpace(Title) And String.IsNullOrWhiteSpace(LongText) And String.IsNullOrWhiteSpace(SimpleText)
        End Function


        ''' <summary>
        ''' Copies the backing fields, so the copy resolves its own fallbacks rather than freezing
        ''' the original's resolved values. Nothing leaves this instance unchanged.
        ''' </summary>
        Friend Sub CopyFrom(original As NotificationParams)
            If original IsNot Nothing Then
                With original
                    _Title = ._Title
                    _SimpleText = ._SimpleText
                    _LongText = ._LongText
                    FallbackInformation = .FallbackInformation
                End With
            End If
        End Sub
    End Class

    ''' <summary>
    ''' An item to be shared amongst multiple 'flat' subscriptions - to ensure both common handling of changes
    ''' and a shared look
    ''' </summary>
    Public Class SubscriptionSettings
        Implements ComponentModel.INotifyPropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Dim _Summary As String
        Public ReadOnly Property Summary As String
            Get
                Return _Summary
            End Get

        End Property
    End Class


    ''' <summary>
    ''' A specific subscription from a user for a set of recipients
    ''' </summary>
    Public Class Subscription
        Implements ComponentModel.INotifyPropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Private _SubscriptionReference As Int32
        Public Property SubscriptionReference As Int32
            Get
                Return _SubscriptionReference
            End Get
            Set(value As Int32)
                ' PropertyChanged is raised only when the value actually changes.
                If _SubscriptionReference.Equals(value) = False Then
                    _SubscriptionReference = value
                    NotifyPropertyChanged("SubscriptionReference")
                End If
            End Set
        End Property


        Private _NotificationReference As String
        Public Property NotificationReference As String
            Get
                Return _NotificationReference
            End Get
            Set(value As String)
                ' While unset, any assignment is stored and raises PropertyChanged, even when the
                ' new value is also Nothing.
                If _NotificationReference Is Nothing OrElse _NotificationReference.Equals(value) = False Then
                    _NotificationReference = value
                    NotifyPropertyChanged("NotificationReference")
                End If
            End Set
        End Property

        Private _ChannelReference As Int32?
        Public Property ChannelReference As Int32?
            Get
                Return _ChannelReference
            End Get
            Set(value As Int32?)
                ' While there is no value, any assignment raises PropertyChanged, including
                ' assigning Nothing again.
                If _ChannelReference.HasValue = False OrElse _ChannelReference.Equals(value) = False Then
                    _ChannelReference = value
                    NotifyPropertyChanged("ChannelReference")
                End If
            End Set
        End Property

        Private _NotificationType As NotificationTypeEnum
        Public Property NotificationType As NotificationTypeEnum
            Get
                Return _NotificationType
            End Get
            Set(value As NotificationTypeEnum)
                If _NotificationType.Equals(value) = False Then
                    _NotificationType = value
                    NotifyPropertyChanged("NotificationType")
                    ' These read-only properties are derived from NotificationType, so bound views
                    ' need to hear about them too.
                    NotifyPropertyChanged("NotificationTypeDescription")
                    NotifyPropertyChanged("NotificationClass")
                    NotifyPropertyChanged("NotificationTypeGroup")
                    NotifyPropertyChanged("NotificationTypeGroupDescription")
                End If
            End Set
        End Property
        Public ReadOnly Property NotificationTypeDescription As String
            Get
                Return GaldeLio.Common6.EnumFunctions.EnumDescription(NotificationType)
            End Get
        End Property

        Public ReadOnly Property NotificationTypeGroup As NotificationTypeEnum
            Get
                ' Rounds down to the multiple of 1000. Examples: 100016 gives 100000
                ' (SystemAlert), and 10004 gives 10000 (MachineStartup). The result names a member
                ' only where one is defined at that multiple.
                Return CType(CInt(NotificationType) - (CInt(NotificationType) Mod 1000), NotificationTypeEnum)
            End Get
        End Property
        Public ReadOnly Property NotificationTypeGroupDescription As String
            Get
                ' Same computation as NotificationTypeGroup; keep the two in step.
                Return GaldeLio.Common6.EnumFunctions.EnumDescription(CType(CInt(NotificationType) - (CInt(NotificationType) Mod 1000), NotificationTypeEnum))
            End Get
        End Property


        ''' <summary>
        ''' The class that the notification type of this subscription belongs to
        ''' </summary>
        Public ReadOnly Property NotificationClass As NotificationClassEnum
            Get
                Return GetNotificationClassForType(NotificationType)
            End Get
        End Property

        ''' <summary>
        ''' Find the class that a notification type belongs to
        ''' </summary>
        Public Shared Function GetNotificationClassForType(notificationType As NotificationTypeEnum) As NotificationClassEnum
            ' The ranges must not overlap, because the first matching Case wins.
            Select Case notificationType
                Case Constants.STATION_NOTIFICATIONTYPE_BASE To Constants.STATION_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.Station
                Case Constants.DATABASE_NOTIFICATIONTYPE_BASE To Constants.DATABASE_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.Database
                Case Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE To Constants.MACHINELOCAL_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.MachineLocal
                Case Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE To Constants.AUTOIMPORTER_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.AutoImporter
                Case Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE To Constants.LOCALSYNC_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.LocalSync
                Case Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE To Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.PlayoutBackup
                Case Constants.NEWS_NOTIFICATIONTYPE_BASE To Constants.NEWS_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.News
                Case Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE To Constants.MYRIADTASK_NOTIFICATIONTYPE_END
                    Return NotificationClassEnum.MyriadTask
                Case Else
                    ' 0 is not a defined NotificationClassEnum member; it marks a type outside
                    ' every range.
                    Return CType(0, NotificationClassEnum)
            End Select
        End Function

        ''' <summary>
        ''' Get a list of NotificationTypes that belong to a notification class
        ''' </summary>
        Public Shared Function GetAllNotificationTypesForClass(notificationClass As NotificationClassEnum) As List(Of NotificationTypeEnum)
            Dim result As New List(Of NotificationTypeEnum)

            ' A class not listed here, such as 0 from GetNotificationClassForType, yields an empty
            ' list.
            Select Case notificationClass
                Case NotificationClassEnum.AutoImporter
                    ' The upper bound is inclusive, matching the END constants.
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.AUTOIMPORTER_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.AUTOIMPORTER_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.Database
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.DATABASE_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.DATABASE_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.LocalSync
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.LOCALSYNC_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.LOCALSYNC_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.MachineLocal
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.MACHINELOCAL_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.MACHINELOCAL_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.PlayoutBackup
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.PLAYOUTBACKUP_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.News
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.NEWS_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.NEWS_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.Station
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.STATION_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.STATION_NOTIFICATIONTYPE_END)
                Case NotificationClassEnum.MyriadTask
                    result.AddRange(From x As NotificationTypeEnum In [Enum].GetValues(GetType(NotificationTypeEnum)) Where x >= Constants.MYRIADTASK_NOTIFICATIONTYPE_BASE AndAlso x <= Constants.MYRIADTASK_NOTIFICATIONTYPE_END)
            End Select

            Return result
        End Function


        ''' <summary>
        ''' Create just enough default objects to run through the UI to enable/disable particular subscriptions.  Ensure
        ''' that it doesn't schedule transmissions or anything else
        ''' </summary>
        Public Shared Function GetNewSubscribersList(notificationClass As NotificationClassEnum) As List(Of Subscription)
            Dim result As New List(Of Subscription)

            Dim allTypes As List(Of NotificationTypeEnum) = GetAllNotificationTypesForClass(notificationClass)

            For Each x In allTypes
                ' Only NotificationType is set: ChannelReference stays unset, Recipients is empty
                ' and IsEnabled keeps its default of True.
                result.Add(New Subscription With {.NotificationType = x})
            Next

            ' ChannelReference is unset on every entry, so the order is by NotificationType value.
            Return New List(Of Subscription)((From s In result Order By s.ChannelReference, s.NotificationType))
        End Function

        ''' <summary>
        ''' New subscriptions start enabled.
        ''' </summary>
        Private _IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return _IsEnabled
            End Get
            Set(value As Boolean)
                If _IsEnabled.Equals(value) = False Then
                    _IsEnabled = value
                    NotifyPropertyChanged("IsEnabled")
                End If
            End Set
        End Property


        Private _Recipients As New List(Of String)
        Public Property Recipients As List(Of String)
            Get
                ' Never returns Nothing; a Nothing list is replaced with an empty one.
                If _Recipients Is Nothing Then _Recipients = New List(Of String)
                Return _Recipients
            End Get
            Set(value As List(Of String))
                ' List Equals compares references. Reassigning the same instance raises nothing,
                ' while a different list with equal contents counts as a change.
                If _Recipients Is Nothing OrElse _Recipients.Equals(value) = False Then
                    _Recipients = value
                    If _Recipients Is Nothing Then
                        _AllRecipientsString = ""
                    Else
                        ' Keeps the joined form in step with the list, e.g. ("a", "b") gives
                        ' "a,b".
                        _AllRecipientsString = String.Join(",", _Recipients)
                    End If
                    NotifyPropertyChanged("Recipients")
                    NotifyPropertyChanged("AllRecipientsString")
                End If
            End Set
        End Property
        Public Sub AddRecipient(recipient As String)
            ' Goes through the getter so the list exists. Adding in place keeps the same list, so
            ' only AllRecipientsString is raised.
            Me.Recipients.Add(recipient)
            _AllRecipientsString = String.Join(",", _Recipients)
            NotifyPropertyChanged("AllRecipientsString")
        End Sub

        Private _AllRecipientsString As String
        Public Property AllRecipientsString As String
            Get
                Return _AllRecipientsString
            End Get
            Set(value As String)
                If _AllRecipientsString Is Nothing OrElse _AllRecipientsString.Equals(value) = False Then
                    _AllRecipientsString = value
                    ' Clears the existing list in place, so a list already obtained from
                    ' Recipients sees the new contents.
                    _Recipients.Clear()
                    ' An empty or whitespace-only string leaves the list empty.
                    If String.IsNullOrWhiteSpace(_AllRecipientsString) = False Then
                        Try
                            ' Splits on commas without trimming. "a, b" gives "a" and " b", and
                            ' "a,,b" gives three entries, one of them empty. A recipient that
                            ' contains a comma does not survive a round trip.
                            _Recipients.AddRange(_AllRecipientsString.Split(","c))
                        Catch ex As Exception

                        End Try
                    End If
                    NotifyPropertyChanged("AllRecipientsString")
                    NotifyPropertyChanged("Recipients")
                End If
            End Set
        End Property


        Private _IsEdited As Boolean
        Public Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
            Set(value As Boolean)
                If _IsEdited.Equals(value) = False Then
                    _IsEdited = value
                    NotifyPropertyChanged("IsEdited")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Friend so caller needs to establish that they know what they are doing
        ''' </summary>
        Friend Sub SetEdited(value As Boolean)
            IsEdited = value
        End Sub


        Private _SettingsBase As SubscriptionSettings
        Public Property SettingsBase As SubscriptionSettings
            Get
                Return _SettingsBase
            End Get
            Set(value As SubscriptionSettings)
                ' Raises no change notification.
                _SettingsBase = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Joins group description, type description and the comma-separated recipients.
            Return $"{NotificationTypeGroupDescription} {NotificationTypeDescription} {AllRecipientsString}"
        End Function

    End Class

End Namespace
