' Refreshes the Custom Tab 1 report from its configured provider and switches the selected artist,
' pushing the results into UI state. The report reader checks the station settings and the WPF
' dispatcher first. It blocks overlapping reads with a flag that its Finally clears, and sends
' every UI change through the dispatcher. It applies a report only if its timestamp is newer than
' the one already held. Artist selection cancels earlier display work through a shared
' cancellation source, then loads database info followed by internet info using the new token.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom
Imports GaldeLio.MyriadMediaEngineCore6

Namespace SmartInfo
Partial Public Class SmartInfoEngine
    Implements INotifyPropertyChanged, IDisposable

    Private Async Function ReadLatestCustomTab1Async(silentMode As Boolean) As Task(Of Boolean)
        'Reads the latest Custom Tab 1 report.
        'Returns True if successful

        Dim newReport As CustomTabReport

        If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then
            Return False
        End If

        ' Max(StationId, 0) turns a negative station id into 0 before the settings lookup.
        Dim stationSettings As StationSettings = MyriadDatabaseBasic.GetStationSettings(Max(StationId, 0), True)
        ' Unlike the earlier checks, this one also clears the held report and marks the tab
        ' Disabled, so the UI stops showing stale content.
        If stationSettings?.InternetServices Is Nothing OrElse stationSettings.SmartInfo Is Nothing OrElse Not stationSettings.SmartInfo.HasCustomTab1Provider Then
            LatestCustomTab1Report = Nothing
            CustomTab1InfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
            Return False
        End If

        Dim currentDispatcher As System.Windows.Threading.Dispatcher = System.Windows.Application.Current?.Dispatcher
        If currentDispatcher Is Nothing Then
            Return False
        End If

        ' A second call made while a read is running returns False at once; the flag is set just
        ' before the Try, so the Finally always clears it.
        If _ReadingCustomTab1InProgress = True Then
            Return False
        Else
            _ReadingCustomTab1InProgress = True
        End If
        Try


        ' The wait state is shown only when nothing has loaded yet, so a refresh keeps the
        ' previous report on screen.
        If LatestCustomTab1Report Is Nothing Then
            Await System.Windows.Application.Current.Dispatcher.InvokeAsync(AddressOf Custom1StartWait) 'Set the appropriate junk in our UI
        End If


        newReport = Nothing
        Try
            ' Only the Custom1 and Custom2 providers are read; any other value, or an exception
            ' from the provider, leaves newReport Nothing and leads to the cannot-read path.
            Select Case stationSettings.SmartInfo.CustomTab1.Provider
                Case StationSettings.CustomTabProviderEnum.Custom1, StationSettings.CustomTabProviderEnum.Custom2
                    newReport = Await _CustomTab1Provider.ReadFromSourceAsync(silentMode)
            End Select
        Catch ex As Exception

        End Try

        If newReport Is Nothing Then
            Await System.Windows.Application.Current.Dispatcher.InvokeAsync(AddressOf Custom1CannotRead) 'Set the appropriate junk in our UI
            Return False
        Else

            ' Date.MinValue marks an unknown timestamp. Items stamped 10:00 and 10:05 give 10:05;
            ' with no items the value stays MinValue.
            If newReport.LastUpdatedUtc = Date.MinValue Then
                'The report cannot tell us when it was last updated.
                'So the LastUpdated will just be the timestamp of the most recent entry.
                Dim newestNews As CustomItem = newReport.Items.OrderByDescending(Function(c) c.LastUpdatedUtc).Select(Function(c) c).FirstOrDefault
                If newestNews IsNot Nothing Then
                    newReport.LastUpdatedUtc = newestNews.LastUpdatedUtc
                End If
            End If


            ' A report stamped the same as or older than the held one is ignored, yet the method
            ' still returns True.
            If _LatestCustomTab1Report IsNot Nothing AndAlso newReport.LastUpdatedUtc <= _LatestCustomTab1Report.LastUpdatedUtc Then
                'We've already read and processed this revision, nothing to do
            Else

                Try
                    Await System.Windows.Application.Current.Dispatcher.InvokeAsync(Sub() Custom1NewCustomTab1Report(newReport))
                Catch ex As Exception
                End Try
            End If
        End If

        Return True
        Finally
            _ReadingCustomTab1InProgress = False
        End Try

    End Function


    Private Async Sub SelectArtistAsync(artist As ArtistInfo)
        Dim artistIndex As Integer

        ' A missing list, or an artist not in it (IndexOf gives -1), does nothing.
        If artist IsNot Nothing AndAlso _SmartInfo IsNot Nothing AndAlso _SmartInfo.Artists IsNot Nothing Then
            artistIndex = _SmartInfo.Artists.IndexOf(artist)
            If artistIndex >= 0 Then
                _SmartInfo.SelectedArtistIndex = artistIndex
                _SmartInfo.SongfactsInfoLevel = SmartInfoItem.InformationLevelEnum.Loading
                _SmartInfo.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Loading
                _SmartInfo.WikipediaPage = "" 'The binding to WebView2 will not refresh unless we clear it first

                ' Cancelling the previous source signals any display work still running for the
                ' earlier artist to stop.
                _DisplayCancellationSource?.Cancel()
                _DisplayCancellationSource = New Threading.CancellationTokenSource
                Dim displayToken As Threading.CancellationToken = _DisplayCancellationSource.Token

                Try
                    Await FillBasicDatabaseInfoAsync(SmartInfo, displayToken)
                Catch ex As Exception
                    ' A failed or cancelled database fill skips the internet read, leaving both
                    ' info levels at Loading.
                    Exit Sub
                End Try

                Try
                    Dim rp As New ReadSmartInfoParams
                    rp.SongfactsType = GaldeLio.MyriadDatabaseCore6.Songfacts.FactsTypeEnum.Artistfacts
                    rp.ArtistIndex = artistIndex

                    ' Errors from the internet read are swallowed here.
                    Await ReadInfoFromInternetAsync(SmartInfo, rp, displayToken, True)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
End Class
End Namespace
