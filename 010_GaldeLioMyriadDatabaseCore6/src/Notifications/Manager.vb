' Builds notification parameter sets and sends notifications to every cached channel for
' subscriptions matching a type and reference. Parameters come from a WPF application resource or
' a JSON string, with a fallback text built from the caller's arguments, and then the machine name
' is stamped into the text. SendNotificationAsync first refreshes the channel and subscription
' caches through CheckUpdateNotificationCacheFromDbAsync, which reads both from Storage at most
' every five minutes unless forced. Shutdown detaches the database, after which sends and cache
' refreshes return early.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports Newtonsoft.Json
Namespace Notifications

  Public Class Manager
    Implements ComponentModel.INotifyPropertyChanged
    Public Shadows Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Receives one TrackEvent per completed send, carrying per-channel counts of sent and failed
    ''' recipients.
    ''' </summary>
    Private ReadOnly _Metrics As New ObjectWatcher(Me)

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _Storage As Storage
    Public Property Storage As Storage
      Get
        Return _Storage
      End Get

      Private Set(value As Storage)
        ' Raises PropertyChanged only when the reference actually changes, or whenever the current
        ' value is Nothing.
        If (_Storage Is Nothing) OrElse (Not _Storage.Equals(value)) Then
          _Storage = value
          Call NotifyPropertyChanged("Storage")
        End If
      End Set
    End Property

    Public Sub New(database As MyriadDatabase)
      Storage = New Storage(database)
    End Sub

    ''' <summary>
    ''' Clears the database link before dropping Storage, so later SendNotificationAsync calls
    ''' return the no-active-database result and cache checks exit immediately.
    ''' </summary>
    Friend Sub Shutdown()
      If _Storage IsNot Nothing Then
        Storage.MyriadDatabase = Nothing
        Storage = Nothing
      End If
    End Sub

#Region "Events"

    Public Class NotificationTriggeredArgs
      Inherits EventArgs

      ''' <summary>
      ''' Carries the type passed to SendNotificationAsync.
      ''' </summary>
      Public NotificationType As NotificationTypeEnum
    End Class

    ''' <summary>
    ''' Raised at the very start of every SendNotificationAsync call, before parameters or the
    ''' database are checked, so it fires even for sends that return early.
    ''' </summary>
    Public Shadows Event NotificationTriggered(sender As Manager, e As NotificationTriggeredArgs)

#End Region

    ''' <summary>Utility method to return the NotificationParams with the specified name from the NotificationsManager in the current Application - includes failover if there are problems retrieving these parameters from the app</summary>
    Public Shared Function GetNotificationParams(notificationType As NotificationTypeEnum, ParamArray parameters As String()) As NotificationParams
      Dim params As New NotificationParams
      Try
        ' Looks up the resource key formed from the enum name plus "NotificationParams". If there
        ' is no current application or no such resource, the exception routes to the fallback.
        Dim paramsObj As Object = System.Windows.Application.Current.FindResource(notificationType.ToString + "NotificationParams")
        params.CopyFrom(paramsObj)
      Catch ex As Exception
        params = New NotificationParams

        ' Fallback text is built only when arguments were supplied. For example, parameters
        ' {"A","B"} are joined as "A-B" after the type's enum description.
        If (parameters IsNot Nothing) AndAlso (parameters.Count > 0) Then
          params.FallbackInformation = String.Format("Myriad Playout {0}: {1}", EnumFunctions.EnumDescription(notificationType), String.Join("-", parameters))
        End If
      End Try

      ' Runs on both the resource path and the fallback path, so the machine name is always
      ' considered.
      Call PopulateNotificationParams(params, parameters)
      Return params
    End Function

    Private Shared Sub PopulateNotificationParams(result As NotificationParams, parameters() As String)
      ' Substitutes the caller's parameters before the machine-name checks, so a name that arrives
      ' through a parameter is not appended twice.
      Call result.ProcessParameters(parameters)

      'append the sending system name if required
      Dim sysName As String = Environment.MachineName
      ' The case-insensitive search keeps repeated calls from stacking the suffix. A title that
      ' already mentions the machine is left unchanged.
      If result.Title.IndexOf(sysName, StringComparison.InvariantCultureIgnoreCase) < 0 Then
        result.Title += String.Format(My.Resources.DatabaseResources.From0WithBracketsText, sysName)
      End If
      If result.LongText.IndexOf(sysName, StringComparison.InvariantCultureIgnoreCase) < 0 Then
        ' A "<br/>" in LongText is taken as a sign of HTML content, so HTML breaks are used for
        ' the separator; otherwise blank lines are used.
        If result.LongText.IndexOf("<br/>", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          result.LongText += "<br/><br/>" + String.Format(My.Resources.DatabaseResources.SentFrom0Text, sysName)
        Else
          result.LongText += Environment.NewLine & Environment.NewLine + String.Format(My.Resources.DatabaseResources.SentFrom0Text, sysName)
        End If
      End If
      If result.SimpleText.IndexOf(sysName, StringComparison.InvariantCultureIgnoreCase) < 0 Then
        ' This branch tests LongText rather than SimpleText, so SimpleText gets the same separator
        ' style as LongText.
        If result.LongText.IndexOf("<br/>", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          result.SimpleText += "<br/><br/>" + String.Format(My.Resources.DatabaseResources.SentFrom0Text, sysName)
        Else
          result.SimpleText += Environment.NewLine & Environment.NewLine + String.Format(My.Resources.DatabaseResources.SentFrom0Text, sysName)
        End If
      End If
    End Sub

    ''' <summary>Utility method to return the NotificationParams deserialized from the specified JSON string - includes failover if the string cannot be parsed</summary>
    Public Shared Function GetNotificationParamsFromString(notificationType As NotificationTypeEnum, paramsJson As String, ParamArray parameters As String()) As NotificationParams
      Dim params As NotificationParams = Nothing
      Try
        ' A Nothing string is passed as empty text. Any Nothing result, whether from the parse
        ' itself or from a caught exception, falls through to the fallback below.
        params = JsonConvert.DeserializeObject(Of NotificationParams)(If(paramsJson, ""))
      Catch ex As Exception
        ' A parse failure leaves params Nothing, so the fallback below is used.
      End Try
      If params Is Nothing Then
        params = New NotificationParams

        If (parameters IsNot Nothing) AndAlso (parameters.Count > 0) Then
          params.FallbackInformation = String.Format("Myriad Playout {0}: {1}", EnumFunctions.EnumDescription(notificationType), String.Join("-", parameters))
        End If
      End If

      Call PopulateNotificationParams(params, parameters)
      Return params
    End Function

    Public Sub ClearDatabaseInfoCache()
      ' Setting the timestamp to MinValue makes the elapsed time enormous, so the next cache check
      ' always rereads from the database.
      _DatabaseInfoLastUpdatedUtc = DateTime.MinValue
    End Sub

    ''' <summary>Triggers sending of Notifications for the given type and reference</summary>
    Public Async Sub TriggerNotificationAsync(notificationType As NotificationTypeEnum, notificationReference As String, params As NotificationParams)
      ' Fire-and-forget wrapper: the result of SendNotificationAsync is discarded.
      Await SendNotificationAsync(notificationType, notificationReference, params)
    End Sub

    ''' <summary>Triggers sending of Notifications for the given type and reference</summary>
    Public Async Function SendNotificationAsync(notificationType As NotificationTypeEnum, notificationReference As String, params As NotificationParams) As Task(Of ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult)))
      RaiseEvent NotificationTriggered(Me, New NotificationTriggeredArgs With {.NotificationType = notificationType})

      If params Is Nothing Then
        Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(Nothing, My.Resources.DatabaseResources.NoParametersWereSuppliedText)
      End If

      ' Checked before the cache refresh, because the refresh and Storage reads depend on the
      ' database object.
      If Storage?.MyriadDatabase Is Nothing Then
        Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(Nothing, My.Resources.DatabaseResources.NoActiveDatabaseObjectText)
      End If

      'check if we need to update the cache
      Await CheckUpdateNotificationCacheFromDbAsync(False, True)

      'add default parameters for title and longtext if required
      If (_ChannelCache IsNot Nothing) AndAlso (_ChannelCache.Count > 0) AndAlso (_SubscriptionsCache IsNot Nothing) AndAlso (_SubscriptionsCache.Count > 0) Then
        ' Makes the rest of the method continue asynchronously, so the caller regains control
        ' before matching and sending begin.
        Await Task.Yield

        ' Missing text is replaced by the enum description as the title and by the fallback
        ' information as the long text.
        If params.IsMissingText Then
          params.Title = EnumFunctions.EnumDescription(notificationType)
          params.LongText = params.FallbackInformation
        End If

        Try
          'find all subscriptions that match the required type and the nominated reference (or for ALL references)
          Dim matchingSubscriptions As List(Of Subscription)
          SyncLock _SubscriptionsCacheLock
            ' A Nothing reference matches subscriptions for every reference. Otherwise the match
            ' ignores case, so "Studio1" also matches "STUDIO1".
            matchingSubscriptions = _SubscriptionsCache.Where(Function(s) (s.NotificationType = notificationType) AndAlso ((notificationReference Is Nothing) OrElse (notificationReference.Equals(s.NotificationReference, StringComparison.InvariantCultureIgnoreCase)))).ToList
          End SyncLock
          ' Subscriptions with a blank recipients string are skipped. The remaining recipient
          ' lists are flattened and de-duplicated with default string equality, so the same
          ' address is sent once even when several subscriptions list it.
          Dim recipients As List(Of String) = matchingSubscriptions.Where(Function(s) Not String.IsNullOrWhiteSpace(s.AllRecipientsString)).Select(Function(s) s.Recipients).SelectMany(Function(i) i).Distinct.ToList

          If recipients.Count > 0 Then
            Try
              Dim channels As List(Of ChannelBase)
              SyncLock _ChannelCache
                ' Copies the list under the lock so that a concurrent cache refresh cannot alter
                ' it while channels are sending.
                channels = _ChannelCache.ToList
              End SyncLock
              ' Every channel is sent to in parallel with the same parameters and recipients.
              ' Results come back in channel order.
              Dim results = Await Task.WhenAll(channels.Select(Function(c) c.SendSimpleNotificationAsync(params, recipients)))

              Dim metricsDictionary As New Dictionary(Of String, String)
              metricsDictionary("NotificationType") = notificationType.ToString
              For Each entry In results
                ' Keys combine channel type and outcome. For example, a channel with three
                ' successes and one failure yields "<type>.SuccessfullySent" = 3 and
                ' "<type>.FailedToSend" = 1.
                metricsDictionary(entry.ChannelType.ToString + ".SuccessfullySent") = If(entry.SuccessfullySent Is Nothing, 0, entry.SuccessfullySent.Count)
                metricsDictionary(entry.ChannelType.ToString + ".FailedToSend") = If(entry.FailedToSend Is Nothing, 0, entry.FailedToSend.Count)
              Next
              _Metrics.TrackEvent("TriggerNotification", metricsDictionary, Nothing)

              Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(results.ToList)
            Catch ex As Exception
              Dim message As String = ReportError("sending notifications", ex, True)
              Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(ex) With {.ExceptionMessage = message}
            End Try
          End If

          ' Reached when no subscription yields any recipient.
          Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))
        Catch ex As Exception
          Dim message As String = ReportError("sending notifications", ex, True)
          Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))(ex) With {.ExceptionMessage = message}
        End Try
      Else
        Return New ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult))
      End If
    End Function

#Region "Cache"

    'cache of channels to send to
    Private ReadOnly _ChannelCache As New List(Of ChannelBase)

    'cache of subscriptions
    Private ReadOnly _SubscriptionsCacheLock As New Object
    Private ReadOnly _SubscriptionsCache As New List(Of Subscription)
    Private _DatabaseInfoLastUpdatedUtc As DateTime
    ''' <summary>
    ''' Three hundred seconds. A cache updated 299 seconds ago is reused; one updated 301 seconds
    ''' ago is reread.
    ''' </summary>
    Private Const DB_CACHE_REFRESH_INTERVAL_SECS As Integer = 5 * 60
    ''' <summary>
    ''' Initial count of one, so only a single refresh runs at a time.
    ''' </summary>
    Private ReadOnly _CacheUpdateInProgressSemaphore As New SemaphoreSlim(1)

    Public Async Function CheckUpdateNotificationCacheFromDbAsync(forceUpdate As Boolean, silentMode As Boolean) As Task
      Const debugLevel As DebugMode = DebugMode.TraceLevel1_MethodEntryExit 'for now

      EnterMethod2(debugLevel, "")
      If Storage?.MyriadDatabase Is Nothing Then
        ExitMethod2(debugLevel, "No database object")
        Exit Function
      End If

      'check if we need to update the cache
      If (Not forceUpdate) AndAlso ((DateTime.UtcNow - _DatabaseInfoLastUpdatedUtc).TotalSeconds <= DB_CACHE_REFRESH_INTERVAL_SECS) Then
        ExitMethod2(debugLevel, "Cache not stale")
        Exit Function
      End If

      ' Waits only 10 ms. A caller that cannot get the semaphore returns at once instead of
      ' queueing behind the running refresh.
      If Not Await _CacheUpdateInProgressSemaphore.WaitAsync(10) Then
        ExitMethod2(debugLevel, "Cannot get Cache Update Semaphore, update already in progress")
        Exit Function
      End If

      Try
        ' Both reads start before either is awaited, so they run concurrently.
        Dim channelsTask As Task(Of List(Of ChannelBase)) = Storage.ReadChannelsAsync(True, silentMode)
        Dim subscriptionsTask As Task(Of ObjectResult(Of List(Of Subscription))) = Storage.ReadAllSubscriptionsAsync()
        Await Task.WhenAll(channelsTask, subscriptionsTask)

        ' A Nothing result leaves the existing channel cache untouched rather than emptying it.
        If channelsTask?.Result IsNot Nothing Then
          SyncLock _ChannelCache
            _ChannelCache.Clear()
            _ChannelCache.AddRange(channelsTask.Result)
          End SyncLock
        End If

        If subscriptionsTask?.Result?.Result IsNot Nothing Then
          SyncLock _SubscriptionsCacheLock
            _SubscriptionsCache.Clear()
            ' Only enabled subscriptions are cached, so disabled ones never match in
            ' SendNotificationAsync.
            _SubscriptionsCache.AddRange(subscriptionsTask.Result.Result.Where(Function(s) s.IsEnabled))
          End SyncLock
        End If

        ' Stamped only after both reads succeed. If an exception skips this line, the cache stays
        ' stale and the next call retries.
        _DatabaseInfoLastUpdatedUtc = DateTime.UtcNow
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex, silentMode)
      Finally
        ' Released in Finally so that a failed refresh cannot block all later refreshes.
        Call _CacheUpdateInProgressSemaphore.Release()
        ExitMethod2(debugLevel, "")
      End Try
    End Function

#End Region

  End Class
End Namespace
