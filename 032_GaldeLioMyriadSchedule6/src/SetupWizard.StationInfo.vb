' Fetches station details from a remote service with an API key, falls back to a browser login
' when the key is unknown or the fetch fails, and loads licence and station enabler state into the
' wizard's fields. DownloadStationInfo drives the first part: a valid Guid key goes straight to
' GetStationInfoAsync, and otherwise a modal browser window sets a flag that triggers the same
' fetch once it closes. InstallStationEnablerCodeAsync installs an enabler code, then
' ReadStationEnablerAsync derives the schedule and database mode flags. Those flags read
' HasLicense and IsEvaluationLicense, which ReadLicenseAsync sets, so the licence must be read
' first. DriveInformation formats a drive as a data path with its size.
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadSchedule6.My.Resources

Partial Friend Class SetupWizard
    Inherits Window

    ''' <summary>
    ''' Returns False on a null result or a failure message, reporting the message first; the four
    ''' station fields are overwritten only on success, so a failed fetch keeps the earlier values.
    ''' </summary>
    Private Async Function GetStationInfoAsync() As Task(Of Boolean)

        Dim _Result = Await BroadcastDotRadio.ReadStationInformationAsync(BRAPIKey)
        If _Result Is Nothing Then Return False
        ' VB treats a Nothing string as "" here, so a null message counts as no failure and any
        ' non-empty message counts as one.
        If _Result.FailOrExceptionMessage > "" Then
            ReportError(Me, SetupWizardResources.ReadingStationInfoFromGaldeLioErrorText, _Result.FailOrExceptionMessage, False)
            Return False
        End If

        StationDatabaseName = _Result.Result.StationName
        StationCallSign = _Result.Result.Callsign
        StationTagLine = _Result.Result.Tagline
        StationLogoUri = _Result.Result.LogoURL

        Return True

    End Function

    Private Async Sub DownloadStationInfo()
        ' Answering No goes straight to the browser login; with Yes, only a successful fetch
        ' returns early, and a failed fetch also falls through to the browser.
        If MessageBox.Show(SetupWizardResources.DoYouKnowTheGarnoBexAPIKeyForThisStationQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Dim _APIKeyText As String = BRAPIKey
            ' The prompt is pre-filled with the current key; cancelling abandons the whole
            ' operation without the browser fallback.
            If GoodInputbox.Show(SetupWizardResources.BRAPIKeyQuestionText, _APIKeyText, Nothing, "Information Request", Nothing) = False Then Return
            Dim _APIKey As Guid
            ' Invalid text shows a warning and returns before BRAPIKey is changed.
            If Guid.TryParse(_APIKeyText, _APIKey) = False Then
                MessageBox.Show(InternetResources.InvalidApiKeyText, GetApplicationTitle(),
                                MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            ' The text is stored as entered, not as the parsed Guid, and it is stored before the
            ' fetch because GetStationInfoAsync reads BRAPIKey.
            BRAPIKey = _APIKeyText
            If Await GetStationInfoAsync() = True Then Return
        End If

        Dim _WebParams = New MyriadDatabaseCore6.UI.WebBrowserWindowParams With {
            .IsInPrivateModeEnabled = False, .BrowserTempFolder = IO.Path.GetTempPath, .WindowSize = New Size(670, 470), .CanResize = False, .CentreOverElement = Me, .AllowScripts = False, .AllowPopups = False,
            .ShowOkCancelButtons = False, .ShowHeader = True, .HeaderText = SetupWizardResources.ConnectingToGarnoBexEllipsisText, .WindowText = SetupWizardResources.LoginToGarnoBexText
        }
        ' The handlers below set this flag, and it is read only after the modal dialog returns.
        Dim _ReadLicensing As Boolean = False
        Dim _Window As New MyriadDatabaseCore6.UI.WebBrowserWindow(_WebParams) With {.Owner = Me}
        AddHandler _Window.OnCoreWebView2InitializationCompleted, Sub(args As Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs, settings As Microsoft.Web.WebView2.Core.CoreWebView2Settings)
                                                                      If args.IsSuccess = True Then
                                                                          ' This runs only when initialization succeeds, and
                                                                          ' passes NumberOfDaysToStayLoggedOn, converted to a
                                                                          ' TimeSpan, to the cookie manager.
                                                                          _Window.core_webView.CoreWebView2.CookieManager.SetStayLoggedOnCookie(TimeSpan.FromDays(NumberOfDaysToStayLoggedOn))
                                                                      End If
                                                                  End Sub
        ' If the browser cannot start, a fetch is still attempted with whatever key is stored.
        AddHandler _Window.OnCoreWebView2InitializationFailed, Sub(exception As Exception)
                                                                   _ReadLicensing = True
                                                               End Sub
        AddHandler _Window.OnNavigating, Sub(args As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs)
                                             'If the URL contains the logo URL string, then approve the license and import the data
                                             If args.Uri.Contains(GaldeLioCoreSettings.SimpleLogoUrl) Then
                                                 MessageBox.Show(Me, My.Resources.SuccessAccountLinkedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                                                 'Approve the License and Import Data
                                                 _ReadLicensing = True
                                                 ' Setting DialogResult and closing ends the
                                                 ' ShowDialog call below, so the flag is already True
                                                 ' when it is checked.
                                                 _Window.DialogResult = True
                                                 _Window.Close()
                                             End If
                                         End Sub
        AddHandler _Window.OnNavigated,
                    Sub(uri As Uri, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs)
                    End Sub
        ' ShowDialog blocks until the window closes; if the user closes it before reaching the
        ' logo URL, the flag stays False and nothing is fetched.
        _Window.ShowDialog()
        If _ReadLicensing = True Then
            ' The Boolean result is ignored because any failure was already reported inside.
            Await GetStationInfoAsync()
        End If
    End Sub

    Private Async Sub ManageStationEnablerButton_Click(sender As Object, e As RoutedEventArgs) Handles ManageStationEnablerButton.Click
        Await InstallStationEnablerCodeAsync()
    End Sub

    Private Async Function ReadLicenseAsync() As Task
        Dim _LicenseManager As New Licensing6.LicenseManager(_LicenseParams, "MyriadPlayout5", True, True)
        Await _LicenseManager.GetValidLicenseAsync(_LicenseAppId, My.Application.Info.AssemblyName, False, True)
        ' A site licence counts as licensed even without an authenticated licence.
        HasLicense = _LicenseManager.HasAuthenticatedLicense OrElse _LicenseManager.IsSiteLicense
        IsEvaluationLicense = _LicenseManager.IsEvaluationLicense
        Me.LicenseManager = _LicenseManager
    End Function

    Private Async Function ReadStationEnablerAsync() As Task
        ' The database is opened lazily; if that fails, StationEnablerCodeInfo and the mode flags
        ' keep their previous values.
        If _MyriadDatabase Is Nothing Then
            If Await OpenMyriadDatabaseAsync() = False Then
                MessageBox.Show("The Myriad database could not be opened to read the Station Enabler")
                Return
            End If
        End If
        ' This may return Nothing, which both branches below handle.
        StationEnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(0, True, False, False)
        ' When licensed, pro mode requires an enabler with SchedulePlus; without a licence, a
        ' missing enabler falls back to the evaluation flag. For example, an evaluation user with
        ' no enabler gets True, while a licensed user with no enabler gets False.
        If HasLicense = True Then
            IsScheduleProMode = StationEnablerCodeInfo IsNot Nothing AndAlso StationEnablerCodeInfo.SchedulePlus
        Else
            IsScheduleProMode = If(StationEnablerCodeInfo Is Nothing, IsEvaluationLicense, StationEnablerCodeInfo.SchedulePlus)
        End If
        If StationEnablerCodeInfo Is Nothing = False Then
            ' A mode is forced only when at most one database mode is available: third-party only
            ' sets ScheduleWithThirdParty, and Myriad-only or neither sets
            ' ScheduleWithMyriadPlayout. When both are available, neither flag is touched, and
            ' neither flag is ever cleared here.
            If StationEnablerCodeInfo.MyriadDatabaseModeMyriadAvailable = False OrElse StationEnablerCodeInfo.MyriadDatabaseModeThirdPartyAvailable = False Then
                If StationEnablerCodeInfo.MyriadDatabaseModeThirdPartyAvailable = True Then
                    ScheduleWithThirdParty = True
                Else
                    ScheduleWithMyriadPlayout = True
                End If
            End If
            ' The enabler's station name overrides the name stored in the database, and it is
            ' written only when the two differ.
            If StationEnablerCodeInfo?.StationName > "" AndAlso _MyriadDatabase IsNot Nothing Then
                Dim _StationInfo = Await _MyriadDatabase.ReadStationInfoAsync(0, False)
                If _StationInfo IsNot Nothing Then
                    If _StationInfo.StationName <> StationEnablerCodeInfo.StationName Then
                        _StationInfo.StationName = StationEnablerCodeInfo.StationName
                        _MyriadDatabase.WriteStationInfo(_StationInfo)
                    End If
                End If
            End If
        End If
    End Function

    Private Async Function InstallStationEnablerCodeAsync() As Task
        Dim CommandLineStationEnablerCode As String = GetArgStringSection(Environment.GetCommandLineArgs, "/SetupWizardStationEnablerCode")
        ' AndAlso attempts the install only for a non-empty code; an empty code or a Nothing
        ' install result shows the licensing dialog instead, and the enabler state is re-read on
        ' both paths.
        If CommandLineStationEnablerCode > "" AndAlso Await MyriadDatabaseCore6.UI.DbCoreUIShared.InstallStationEnablerLicensingAsync(_MyriadDatabase, 0, CommandLineStationEnablerCode, False) IsNot Nothing Then
            Await ReadStationEnablerAsync()
        Else
            Await MyriadDatabaseCore6.UI.DbCoreUIShared.ShowStationEnablerLicensingAsync(Me, _MyriadDatabase, 0)
            Await ReadStationEnablerAsync()
        End If
    End Function


    Partial Public Class DriveInformation

        Public Overrides Function ToString() As String
            If DriveInfo Is Nothing Then Return ""
            Dim _TotalSize As Long = 0
            ' TotalSize throws for a drive that isn't ready; the size then shows as 0.
            Try
                _TotalSize = DriveInfo.TotalSize
            Catch ex As Exception
            End Try
            ' The size is divided by 1024³, so 536870912000 bytes formats as "500.00", appended to
            ' a path such as C:\Myriad\Data.
            Dim _Result = System.IO.Path.Combine(DriveInfo.Name, "Myriad", "Data") & " " & String.Format(SetupWizardResources.ValueGbTotalSizeText, Format(_TotalSize / (1024 * 1024 * 1024), "0.00"))
            If IsLargest = True Then _Result &= " " & SetupWizardResources.LargestDriveWithBracketsText
            Return _Result
        End Function

    End Class

End Class
