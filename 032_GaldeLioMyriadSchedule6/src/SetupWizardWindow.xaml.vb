' Handles the wizard's licensing and database-opening steps: the license buttons create or reuse a
' shared LicenseManager and re-read the license, the evaluation path then jumps straight to the
' database connection page, and OpenMyriadDatabaseAsync opens the chosen database into
' _MyriadDatabase.
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Media.Animation
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports Telerik.Windows.Controls

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Common
Imports GaldeLio.Common6.UI.Common
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.SharedCore6
Imports System.Windows.Interop
Imports System.Text.Json

Partial Friend Class SetupWizard
    Inherits Window
    Implements INotifyPropertyChanged

#Region " Private Methods - Install, Find , Uninstall "

    ''' <summary>
    ''' Loads the current profile's shared settings with no reporting and builds a new
    ''' MyriadDatabase from their file locations, replacing any earlier one. Returns whether
    ''' SelectedDatabase opened over the current SQL connection string.
    ''' </summary>
    Private Async Function OpenMyriadDatabaseAsync() As Task(Of Boolean)
        Dim profStr = Application.ProfileName
        Dim settings = New SharedSettings
        settings.LoadProfile(profStr, False, SharedSettings.LoadProfileReportingLevelFlags.None)
        _MyriadDatabase = New MyriadDatabase(Nothing, settings.FileLocations, Nothing)

        Dim openDBParams = New OpenDatabaseParams(True, False) With {.BypassScheduleDefaultCreation = True}
        Return Await _MyriadDatabase.OpenDatabaseAsync(SelectedDatabase.DBName, SQLConnectionSettings.ConnectionString, openDBParams)
    End Function

    Private Async Sub InstallLicenseButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles InstallLicenseButton.Click
        ' The licensing identifier depends on which application is running.
        Dim AppXXXX = If(IsCurrentAppMyriadSchedule, "MyriadSchedule6", "MyriadPlayout5")

        ' Created on first use, so later clicks reuse the same manager.
        If LicenseManager Is Nothing Then
            LicenseManager = New GaldeLio.Licensing6.LicenseManager(_LicenseParams, AppXXXX, True, True)
        End If
        LicenseManager.ShowLicensingWindow(Me)
        ' Re-read after the licensing window closes so the wizard sees any license installed
        ' there.
        Await ReadLicenseAsync()
    End Sub

    Private Async Sub UseEvalLicenseButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles UseEvalLicenseButton.Click
        Await ReadLicenseAsync()
        MessageBox.Show($"{LicenseManager.EvaluationDaysDescription}{vbLf}{vbLf}{LicenseManager.EvaluationNotes}", My.Application.Info.Title, MessageBoxButton.OK, MessageBoxImage.Information)

        Dim navArgs = New WizardNavigationArgs() With {
            .IsForward = True,
            .DestinationPage = SetupWizardPageEnum.DatabaseConnection
        }
        ' The prior page is kept before switching so UpdatePageStatuses gets both pages. Entry
        ' logic for the new page runs only after the statuses are updated.
        Dim priorPage = CurrentPage
        CurrentPage = Pages.Where(Function(p As SetupWizardPage) p.PageType = SetupWizardPageEnum.DatabaseConnection).FirstOrDefault()
        UpdatePageStatuses(priorPage, CurrentPage, True)

        Await OnEnteredPageAsync(navArgs)
    End Sub

#End Region

End Class
