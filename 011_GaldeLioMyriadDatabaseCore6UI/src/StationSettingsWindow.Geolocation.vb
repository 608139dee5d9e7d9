' Finds the station's location either from the device's location sensor or by looking up a UK
' postcode through a public web service, and also loads the station enabler and export settings
' from the database. The auto-detect path starts a GeoCoordinateWatcher kept in the shared
' _Locationwatcher field, while a background poll watches that same field until the watcher is
' ready, is disabled, or has been cleared. LocationStatus and LocationSearchRunning are set while
' a search runs and are reset on each exit path of both location branches. A postcode that
' resolves writes its longitude and latitude into the station's internet service settings.
Imports System.Collections.ObjectModel
Imports System.Device.Location
Imports System.Windows
Imports Newtonsoft.Json.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.StationExports

Partial Class StationSettingsWindow
    Inherits Window

#Region "Geolocation"
    ''' <summary>
    ''' Runs fire-and-forget from the UI. The branch taken depends on _LocationHelper, and any other
    ''' helper value does nothing.
    ''' </summary>
    Private Async Sub GetCurrentLocationAsync()

        Select Case _LocationHelper
            Case LocationHelpersEnum.WindowsAutoDetect

                ' A watcher still held from a search in progress is reused; a new one is created
                ' and started only when the field is empty.
                If _Locationwatcher Is Nothing Then
                    LocationStatus = My.Resources.DatabaseSettingsResources.StartingWithBracketsText
                    _Locationwatcher = New GeoCoordinateWatcher()
                    _Locationwatcher.Start()
                End If

                LocationSearchRunning = True

                ' Only Disabled is handled at once. Any other status falls through to the timed
                ' wait below.
                Select Case _Locationwatcher.Status
                    Case GeoPositionStatus.Disabled
                        LocationStatus = Nothing
                        Try
                            _Locationwatcher.Stop()
                        Catch ex As Exception
                        End Try
                        MessageBox.Show(My.Resources.DatabaseSettingsResources.LocationServicesAreDisabledOnThisDeviceSoLocationCannotBeFoundText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                        ' Clearing the field lets the next call start a fresh watcher.
                        _Locationwatcher = Nothing
                        LocationStatus = Nothing
                        LocationSearchRunning = False
                        Return
                End Select

                'block the UI at this point for a while, to see if the gps will fix
                Dim waitingForLocation As Task(Of Boolean) = Task.Run(Of Boolean)(AddressOf WaitForGeoCoordinateWatcherAsync)

                ' Whichever task finishes first ends the wait. If the watcher reaches Ready after
                ' 3 seconds, the poll completes then; otherwise the 10000 ms delay wins and the
                ' warning below is shown.
                Await Task.WhenAny(waitingForLocation, Task.Delay(10000))

                If Not waitingForLocation.IsCompleted Then
                    MessageBox.Show(My.Resources.DatabaseSettingsResources.YourLocationCouldNotBeFoundAutomaticallyText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If

                ' Clearing the shared field before awaiting the poll makes its loop see Nothing
                ' and return False, so the await cannot hang after a timeout. The local copy keeps
                ' the watcher so it can still be stopped and disposed.
                Dim finishedWatcher As GeoCoordinateWatcher = _Locationwatcher
                _Locationwatcher = Nothing
                Await waitingForLocation
                finishedWatcher?.Stop()
                finishedWatcher?.Dispose()
                LocationStatus = Nothing
                LocationSearchRunning = False

            Case LocationHelpersEnum.UKPostcodeLookup
                If String.IsNullOrWhiteSpace(_LocationSearchString) Then
                    MessageBox.Show(Localisation.My.Resources.LocationResources.MustEnterPostcodeExclamationText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                End If

                LocationStatus = My.Resources.DatabaseSettingsResources.SearchingWithBracketsText
                LocationSearchRunning = True
                ' Spaces are removed before the postcode goes into the request path, so "AB1 2CD"
                ' is sent as "AB12CD".
                Dim postcodeLookupJsonString As String = Await WebUtilitiesShared.GetURLContentsAsStringAsync($"http://api.postcodes.io/postcodes/{_LocationSearchString.Replace(" ", "")}", Nothing)
                Dim stringValue As String = postcodeLookupJsonString
                ' An empty or whitespace response is treated as an unknown postcode rather than as
                ' an error.
                If String.IsNullOrWhiteSpace(stringValue) Then
                    MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.PostcodeValueCouldNotBeFoundText, _LocationSearchString), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    LocationStatus = Nothing
                    LocationSearchRunning = False
                    Return
                End If

                Try
                    Dim jObject As JObject = JObject.Parse(stringValue)
                    ' The inner Try reports JSON that parses but lacks result coordinates as
                    ' "postcode not found". The outer Try sends unparseable text to ReportError
                    ' instead.
                    Try
                        Dim longitude As Decimal = CDec(jObject("result")("longitude"))
                        Dim latitude As Decimal = CDec(jObject("result")("latitude"))
                        ' A 0,0 pair is ignored, so the existing coordinates are kept. Either
                        ' value being non-zero is enough to save both.
                        If longitude <> 0 Or latitude <> 0 Then
                            _StationSettings.InternetServices.LocationLongitude = longitude
                            _StationSettings.InternetServices.LocationLatitude = latitude
                        End If
                        LocationStatus = Nothing
                        LocationSearchRunning = False

                    Catch ex As Exception
                        LocationStatus = Nothing
                        MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.PostcodeValueCouldNotBeFoundText, _LocationSearchString), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        LocationSearchRunning = False
                    End Try

                Catch ex As Exception
                    LocationStatus = Nothing
                    ReportError(Localisation.My.Resources.LocationResources.ErrPostcodeLookupText, ex, False)
                    LocationSearchRunning = False
                End Try

        End Select
    End Sub

#End Region

#Region "External talkradios raw"

    Private Async Function LoadStationEnablerSettingsAsync() As Task
        ' StationEnabler is replaced by whatever the read returns, with no failure check here.
        StationEnabler = Await _MyriadDatabase.ReadStationEnablerCodeAsync(StationId, False, False, False)
    End Function

#End Region

#Region "Export raw"

    Private Async Function LoadStationExportSettingsAsync() As Task
        Dim exportsA As ObjectResult(Of List(Of IStationExportSettings)) = Await _MyriadDatabase.ReadStationExportsAsync(StationId, Nothing)
        ' A non-empty failure message is shown and the list is left untouched. If the read returns
        ' Nothing, neither branch changes StationExports.
        If exportsA?.FailOrExceptionMessage() > "" Then
            MessageBox.Show(exportsA.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            If exportsA?.Result IsNot Nothing Then
                StationExports = New ObservableCollection(Of IStationExportSettings)(exportsA.Result)
            End If
        End If
        ' The flag is reset in every case, so even a failed load marks the exports as unchanged.
        _StationExportsChanged = False
    End Function

#End Region

#Region "AIVoiceLink Raw"

    ''' <summary>
    ''' This wrapper lets the async loader be started from code that cannot await it.
    ''' </summary>
    Private Async Sub LoadAiVoiceLinkSettings()
        Await LoadAiVoiceLinkSettingsAsync()
    End Sub


#End Region

#Region "Internet services - Office365"

    ''' <summary>
    ''' Polls the shared watcher every 50 ms. It returns True once the watcher is Ready or Disabled,
    ''' and False once the field has been cleared, which is how the caller ends the loop after its
    ''' timeout.
    ''' </summary>
    Private Async Function WaitForGeoCoordinateWatcherAsync() As Task(Of Boolean)
        Do
            Dim watcher As GeoCoordinateWatcher = _Locationwatcher
            If watcher Is Nothing Then Exit Do
            Dim status As GeoPositionStatus = watcher.Status
            If status = GeoPositionStatus.Ready OrElse status = GeoPositionStatus.Disabled Then
                Return True
            Else
                Await Task.Delay(50)
            End If
        Loop
        Return False
    End Function


#End Region

End Class
