Imports GaldeLio.MyriadCore6
Imports System.Data.SqlClient
Imports GaldeLio.MyriadSchedule6.Common6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Windows.Threading
Imports GaldeLio.AudioMonitorCore6
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Charting
Imports Telerik.Windows.Data
Imports System.Net
Imports Microsoft.Win32

Partial Friend Class SetupWizard
    Inherits Window
    Implements INotifyPropertyChanged


    Private Async Function InstallLocalDbAsync() As Task(Of Boolean)
        Dim DownloadUrl As String
        Dim swLocalDbDownloadSw As Stopwatch
        Dim swLocalDbInstallSw As Stopwatch
        Dim InstallerPath As String
        Dim Props As Dictionary(Of String, String)

        EnterMethod()

        'Work out where the installer is kept
        InstallerPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GaldeLio\Installers"
        CreateDirectory(InstallerPath)
        InstallerPath = IO.Path.Combine(InstallerPath, "SQLLocalDB.msi")

        Props = New Dictionary(Of String, String)
        Props("EnvironmentType") = If(Environment.Is64BitOperatingSystem, "64bit", "32bit")

        If Not CheckFileExists(InstallerPath) Then

            _Progress.AddAction(My.Resources.SetupWizardResources.DownloadingLocalDBInstallerText)
            swLocalDbDownloadSw = Stopwatch.StartNew

            _WebClient = New WebClient
            DownloadUrl = ""
            If Environment.Is64BitOperatingSystem = True Then
                DownloadUrl = "https://downloads.example/SQLLocDB16"
            Else
                DownloadUrl = "https://downloads.example/SQLLocDB12"
            End If
            Try
                Dim u As New Uri(DownloadUrl)
                Await _WebClient.DownloadFileTaskAsync(u, InstallerPath)
            Catch ex As Exception
                ReportError(My.Resources.SetupWizardResources.DownloadingTheInstallerErrorText, ex)
                ExitMethod("Failed to download LocalDB Installer")
                Return False
            End Try

            swLocalDbDownloadSw.Stop()
            _WindowMetrics.TrackMetric("LocalDBDownloadDuration", swLocalDbDownloadSw.ElapsedMilliseconds, Props)

            _Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Succeeded
        End If


        'Install
        _Progress.AddAction(My.Resources.SetupWizardResources.InstallingLocaldbEngineText)
        swLocalDbInstallSw = Stopwatch.StartNew
        Try
            Using myProcess As New Process
            myProcess.StartInfo.FileName = "msiexec.exe"
            myProcess.StartInfo.Arguments = "/passive /i """ & InstallerPath & """ IACCEPTSQLLOCALDBLICENSETERMS=YES"
            If myProcess.Start Then
                myProcess.WaitForExit()
                Select Case myProcess.ExitCode
                    Case 0
                        _Progress.CurrentActionProgress = 100
                        _Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Succeeded
                    Case Else
                        _Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failed
                        TopMostMessageBox.Show(My.Resources.SetupWizardResources.MicrosoftLocaldbCouldNotBeInstalledInstallerReturnedErrorCodeText & myProcess.ExitCode, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        ExitMethod("LocalDB Installation failed")
                        Return False
                End Select
            End If
            End Using
        Catch ex As Exception
            _Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failed
            ReportError(My.Resources.SetupWizardResources.InstallingLocaldbEngineText, ex)
        End Try
        swLocalDbInstallSw.Stop()
        _WindowMetrics.TrackMetric("LocalDBInstallDuration", swLocalDbInstallSw.ElapsedMilliseconds, Props)


        'Final check of whether the Service is available or not
        Dim LocalDbRunning As Boolean = False
        _Progress.AddAction(My.Resources.SetupWizardResources.CheckingLocalDBEngineInstalledOKText)
        LocalDbRunning = Await TestDBConnectionWithProgressAsync(_Progress.Actions.LastOrDefault, 10, False)
        _Progress.CurrentActionProgress = 100
        _Progress.CurrentActionSuccess = IIf(LocalDbRunning, ProgressItem.SuccessEnum.Succeeded, ProgressItem.SuccessEnum.Failed)

        If Not LocalDbRunning Then
            ExitMethod("LocalDB still not found")
            Return False
        End If

        QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.ExistingLocalDBInstance
        ExitMethod("Success")
        Return True

    End Function


End Class
