Imports System.Windows
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' The program's setup wizard, updater, the change of user passed on to the open tiles and main
''' windows, the licence's features description, and the steps of closing down.
''' </summary>
Partial Public Class Application

    Private Const SCHEDULE6_UPDATE_APPID As String = "MyriadSchedule6"

    ''' <summary>
    ''' The /culture= switch: the culture the program formats and reads its strings in, for every
    ''' thread and for the WPF views.
    ''' </summary>
    Private Shared Sub SetApplicationDefaultCulture(cultureName As String)
        Try
            Dim culture = Globalization.CultureInfo.GetCultureInfo(cultureName)
            Global.System.Threading.Thread.CurrentThread.CurrentCulture = culture
            Global.System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
            Globalization.CultureInfo.DefaultThreadCurrentUICulture = culture
            FrameworkElement.LanguageProperty.OverrideMetadata(GetType(FrameworkElement), New FrameworkPropertyMetadata(Markup.XmlLanguage.GetLanguage(culture.IetfLanguageTag)))
        Catch ex As Globalization.CultureNotFoundException
            ___BRDebug.AppendException(ex)
        End Try
    End Sub

    ''' <summary>Runs the setup wizard; returns False when the user cancelled it.</summary>
    Private Function DoSetupWizard() As Boolean
        If MainSplash IsNot Nothing Then MainSplash.TopMost = False
        Dim wizard As New SetupWizard
        Dim result = wizard.ShowDialog() = True
        If MainSplash IsNot Nothing Then MainSplash.TopMost = SplashIsTopMost
        Return result
    End Function

    ''' <summary>
    ''' Makes the updater from the profile's update settings (none when updates are off); any
    ''' updater made before is let go first.
    ''' </summary>
    Friend Async Function SetupUpdateHandlerAsync() As Task
        If SparkleHandler IsNot Nothing Then
            SparkleHandler.Dispose()
            SparkleHandler = Nothing
        End If
        Dim updates = ScheduleSettings?.Updates?.Settings
        If updates Is Nothing OrElse Not updates.IsEnabled Then Return

        Try
            SparkleHandler = New NetSparkleUpdater.SparkleUpdater(updates.GetAppCastUrl(SCHEDULE6_UPDATE_APPID),
                                                                  New NetSparkleUpdater.SignatureVerifiers.DSAChecker(NetSparkleUpdater.Enums.SecurityMode.OnlyVerifySoftwareDownloads, Nothing, "NetSparkle_DSA.pub")) With {
                .ShowsUIOnMainThread = False,
                .SecurityProtocolType = Net.SecurityProtocolType.Tls12
            }
        Catch ex As Exception
            ___BRDebug.ReportError($"checking the Updates server for any updates for {Info.ProductName}", ex, False)
        End Try
        Await Task.CompletedTask
    End Function

    ' The user the open tiles and main windows were last given.
    Private _ProcessedUser As MyriadUser

    ''' <summary>
    ''' Passes the change of CurrentUser on: the user who left is logged out of the tiles and main
    ''' windows (while they still hold him), and the tiles get the new user.
    ''' </summary>
    Friend Async Function ProcessCurrentUserChangeAsync(reason As LoginReasonEnum) As Task
        AppMetrics.TrackEvent("CurrentUserChange", Common6.Metrics.GetPropertiesFromPairsArray("reason", reason.ToString), Nothing)
        Dim tiles = ActiveTiles.ToList
        Dim windows = AllMainWindows.ToList
        If _ProcessedUser IsNot Nothing AndAlso _ProcessedUser IsNot CurrentUser Then
            tiles.ForEach(Sub(t) t.ProcessUserLoggingOut())
            windows.ForEach(Sub(w) w.ProcessUserLoggingOut(_ProcessedUser))
            If CurrentUser Is Nothing Then windows.ForEach(Sub(w) w.ProcessUserLoggedOut())
        End If
        tiles.ForEach(Sub(t) t.CurrentUser = CurrentUser)
        _ProcessedUser = CurrentUser
        Await DesktopAppShared.UpdateWindowTitleAsync(MainWindow)
    End Function

    ''' <summary>
    ''' Describes a licence's features code as startup reads it: the first letter is the licence
    ''' type (F Full, A or S Admin, L Lite), then "qcount=" and "scount=" give the numbers of queues
    ''' and splits of a Full licence.
    ''' </summary>
    Private Sub RequestFeaturesCodeFeaturesHandler(e As RequestFeaturesEventArgs)
        If String.IsNullOrEmpty(e?.FeaturesCode) Then Return
        Dim licenseType As AllowedFeaturesClass.LicenseTypeEnum
        Select Case Left(e.FeaturesCode, 1)
            Case "F" : licenseType = AllowedFeaturesClass.LicenseTypeEnum.Full
            Case "A", "S" : licenseType = AllowedFeaturesClass.LicenseTypeEnum.Admin
            Case "L" : licenseType = AllowedFeaturesClass.LicenseTypeEnum.Lite
            Case Else : licenseType = AllowedFeaturesClass.LicenseTypeEnum.Unlicensed
        End Select
        e.LicenseTypeInfo = licenseType.ToString
        Dim features As New List(Of String)
        If licenseType = AllowedFeaturesClass.LicenseTypeEnum.Full Then
            For Each item In e.FeaturesCode.Split(","c)
                If item.StartsWith("qcount=", StringComparison.InvariantCultureIgnoreCase) Then features.Add($"Queues: {item.Substring(7)}")
                If item.StartsWith("scount=", StringComparison.InvariantCultureIgnoreCase) Then features.Add($"Splits: {item.Substring(7)}")
            Next
        End If
        e.Features = String.Join(", ", features)
    End Sub

    ''' <summary>
    ''' Closes down once the main window's tiles are gone: the open stations (queues put in
    ''' standby), the media engine, the updater and the licence manager; then the settings are
    ''' saved.
    ''' </summary>
    Friend Async Function ShutdownApplicationAsync() As Task
        ExitInProgress = True
        _AppTimer?.Stop()
        For Each station In ActiveStations.Values.ToList
            Await CloseStationAsync(station, CloseStationReasonEnum.Shutdown, True)
        Next
        If MediaEngine IsNot Nothing Then
            Await TerminateMediaEngineAsync(MediaEngine)
            MediaEngine = Nothing
        End If
        If SparkleHandler IsNot Nothing Then
            SparkleHandler.Dispose()
            SparkleHandler = Nothing
        End If
        _LicenseManager?.Dispose()
        ScheduleSettings?.SaveProfile()
    End Function

    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit
        Try
            My.Settings.Save()
        Catch ex As Exception
            'Ignore an error - it only affects what the next start remembers.
        End Try
        AppMetrics.Shutdown(e, True)
    End Sub

End Class
