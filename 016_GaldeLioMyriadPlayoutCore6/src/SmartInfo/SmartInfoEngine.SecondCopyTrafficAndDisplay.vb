' Refreshes the station's traffic report and drives what the engine displays for a log item or a
' chosen artist. Traffic reading checks the station settings, blocks overlapping reads with a
' flag, and runs report clearing and publishing on the WPF dispatcher thread. Artist selection and
' log-item display share _DisplayCancellationSource: each new request cancels the previous token
' so older database and internet lookups stop. DisplayLogItemAsync also waits for the previous
' _UpdateDisplayTask before it starts its own.
Imports System.ComponentModel
Imports System.Windows

Imports Newtonsoft.Json

Imports GaldeLio.Common6.Annotations

Imports GaldeLio.HardCoreClient6

Imports GaldeLio.MyriadCore6


Imports GaldeLio.MyriadDatabaseCore6

Imports GaldeLio.MyriadMediaEngineCore6

Imports GaldeLio.MyriadPlayoutCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo.Internet

Namespace SmartInfo
Partial Public Class SmartInfoEngine
   Implements INotifyPropertyChanged
   Implements IDisposable



#Region " Read On Startup "

#Region " Traffic "

   ''' <summary>
   ''' Returns False when traffic is unavailable or disabled, when there is no dispatcher, or when a
   ''' read is already running; otherwise it returns True, even if the provider failed and the
   ''' report was cleared.
   ''' </summary>
   Private Async Function ReadLatestTrafficAsync(silentMode As Boolean) As Task(Of Boolean)

      If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return False

      ' The station id is clamped to at least 0, so a StationId of -1 reads the settings for
      ' station 0.
      Dim settings = MyriadDatabaseBasic.GetStationSettings(ModGeneral.Max(StationId, 0), True)
      ' A disabled provider resets both the report and the info level, so no stale report stays on
      ' display.
      If settings?.InternetServices Is Nothing OrElse
         settings.Traffic Is Nothing OrElse
         settings.Traffic.Provider = StationSettings.TrafficProviderEnum.Disabled Then
         Me.LatestTrafficReport = Nothing
         Me.TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
         Return False
      End If

      If Application.Current?.Dispatcher Is Nothing Then Return False
      ' The flag stops a second call from starting while a read is awaited; the Finally block
      ' resets it even when a step throws.
      If _ReadingTrafficInProgress Then Return False
      _ReadingTrafficInProgress = True
      Try
      If Me.LatestTrafficReport Is Nothing Then
         Await Application.Current.Dispatcher.InvokeAsync(AddressOf ClearLastestTrafficReport)
      End If


      Dim report As Traffic.TrafficReport = Nothing
      'Read Latest for Information
      Try
         ' The named server providers are always read; any other provider is read only when
         ' _Settings exists, otherwise report stays Nothing. Provider exceptions are swallowed, so
         ' a failed read is handled like an empty one.
         Select Case settings.Traffic.Provider
            Case StationSettings.TrafficProviderEnum.MyriadTraffic,
                 StationSettings.TrafficProviderEnum.SmartInfoServer,
                 StationSettings.TrafficProviderEnum.MagicInfoServer,
                 StationSettings.TrafficProviderEnum.VeronaServer
               report = Await _TrafficProvider.ReadFromSourceAsync(silentMode)
            Case Else
               If _Settings Is Nothing Then Exit Select
               report = Await _TrafficProvider.ReadFromSourceAsync(silentMode)
         End Select
      Catch ex As Exception
      End Try

      If report Is Nothing Then
         Await Application.Current.Dispatcher.InvokeAsync(AddressOf ClearTrafficReport)
      Else
         ' A report with no timestamp of its own (the default Date) takes the time of its newest
         ' incident so it can be compared below. With no incidents it keeps the default and is
         ' published only when no report exists yet.
         If report.LastUpdatedUtc = New Date Then
            Dim latestIncident = report.Incidents.OrderByDescending(Function(incident) incident.LastUpdatedUtc).Select(Function(incident) incident).FirstOrDefault
            If latestIncident IsNot Nothing Then report.LastUpdatedUtc = latestIncident.LastUpdatedUtc
         End If
         ' Only a strictly newer report replaces the current one; with equal timestamps the
         ' existing report is kept.
         If _LatestTrafficReport Is Nothing OrElse report.LastUpdatedUtc > _LatestTrafficReport.LastUpdatedUtc Then
            Try
               Await Application.Current.Dispatcher.InvokeAsync(Sub() ReturnTrafficReport(report))
            Catch ex As Exception
            End Try
         End If
      End If
      Finally
         _ReadingTrafficInProgress = False
      End Try
      Return True
   End Function

#End Region

#Region " Selected Artist "

   ''' <summary>
   ''' Ignores artists that are not in the current item's list. A failure in the database fill skips
   ''' the internet read.
   ''' </summary>
   Private Async Sub SelectArtistAsync(artist As ArtistInfo)
      If artist Is Nothing OrElse _SmartInfo Is Nothing OrElse _SmartInfo.Artists Is Nothing Then Exit Sub
      Dim artistIndex = _SmartInfo.Artists.IndexOf(artist)
      If artistIndex < 0 Then Exit Sub

      _SmartInfo.SelectedArtistIndex = artistIndex
      _SmartInfo.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Loading
      _SmartInfo.WikipediaPage = ""
      ' Replacing the shared source cancels any earlier display or selection lookup that is still
      ' running.
      _DisplayCancellationSource?.Cancel()

      _DisplayCancellationSource = New Threading.CancellationTokenSource

      Try
         Await FillBasicDatabaseInfoAsync(Me.SmartInfo, _DisplayCancellationSource.Token)
      Catch ex As Exception
         Exit Sub
      End Try

      Try
         Await ReadInfoFromInternetAsync(Me.SmartInfo, _DisplayCancellationSource.Token, True)
      Catch ex As Exception

      End Try

   End Sub

#End Region

#End Region

#Region " Display Methods "

   ''' <summary>
   ''' Returns the current SmartInfo unchanged when the title and first artist match.
   ''' </summary>
   Public Overridable Async Function DisplayLogItemAsync(stationId As Integer, item As LogItem, displayImmediately As Boolean, silentMode As Boolean) As Task(Of SmartInfoItem)

      Debug.EnterMethod($"displayImmediately: {displayImmediately.ToString}")

      If Me._CurrentItemIsPinned Then
         Debug.ExitMethod("Current Item is Pinned")
         Return Nothing
      End If

      If item Is Nothing Then
         Debug.ExitMethod("No Item")
         Return Nothing
      End If

      Debug.Append($"Item: {item.ToString}")
      If Me._Settings Is Nothing Then
         Debug.ExitMethod("No Settings")
         Return Nothing
      End If

      If _SmartInfo IsNot Nothing AndAlso _SmartInfo.IsSame(item.ItemTitle, item.Artists.FirstOrDefault) Then
         Debug.ExitMethod("Same Item")
         Return _SmartInfo
      End If

      ' The old source is cancelled before the prior task is awaited, so that task can end
      ' quickly.
      _DisplayCancellationSource?.Cancel()
      _DisplayCancellationSource?.Dispose()
      _DisplayCancellationSource = Nothing

      ' The display is left as it is only while a Rotation item is showing.
      If _SmartInfo Is Nothing OrElse _SmartInfo.ItemType <> MyriadItemTypes.Rotation Then ClearDisplay()

      If _UpdateDisplayTask IsNot Nothing Then
         Try
            ' Errors from the previous update are ignored; only its completion matters here.
            Await _UpdateDisplayTask
         Catch oce As OperationCanceledException

         Catch ex As Exception

         End Try
      End If

      Dim tokenSource = New Threading.CancellationTokenSource
      _DisplayCancellationSource = tokenSource

      Dim smartInfo As SmartInfoItem = Nothing

      Await Application.Current.Dispatcher.InvokeAsync(Sub() smartInfo = SmartInfoItem.FromLogItemWithImages(item))

      Try
         Dim updateTask = DisplayLogItemInternalAsync(smartInfo, stationId, item, displayImmediately, tokenSource.Token, silentMode)
         If updateTask Is Nothing Then
            Debug.Append("DisplayLogItemInternalAsync returned nothing")
            Return Nothing
         End If

         _UpdateDisplayTask = updateTask
         ' When not displaying immediately, the caller gets the new item at once while the
         ' internal task continues in the background.
         If displayImmediately Then
            Return Await updateTask
         Else
            Return smartInfo
         End If
      Catch ocEx As OperationCanceledException
         ' Fine, ignore this exception.
         Return Nothing
      Catch ex As Exception
         Return Nothing
      Finally
         ' Closes the Debug scope unless an early exit has already closed it.
         If Debug.IsExitMethodRequired Then Debug.ExitMethod()
      End Try


   End Function

#End Region


End Class
End Namespace
