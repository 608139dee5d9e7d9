Imports System.Dynamic
Imports System.Management.Instrumentation
Imports System.Security.Cryptography
Imports System.Security.Policy
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports GaldeLio.Common6
Imports GaldeLio.Common6.WPF
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.FileDialogs

Partial Class SetupWizard
    Inherits Window
    Implements ComponentModel.INotifyPropertyChanged

#Region " Private Classes "

    ''' <summary>
    ''' Private, so only code in SetupWizard can build or read these arguments.
    ''' </summary>
    Private Class WizardNavigationArgs

#Region " Public Properties "

        Public Property DestinationPage As SetupWizardPageEnum

        ''' <summary>
        ''' Boolean defaults to False, so a new instance allows the move unless Cancel is set to
        ''' True.
        ''' </summary>
        Public Property Cancel As Boolean

        ''' <summary>
        ''' This also defaults to False. A forward move must set it explicitly, or it reads as going
        ''' back.
        ''' </summary>
        Public Property IsForward As Boolean

#End Region

    End Class

#End Region

#Region " Public Classes "

    Partial Public Class DriveInformation

#Region " Public Properties "

        Public Property DriveInfo As System.IO.DriveInfo

        ''' <summary>
        ''' IsLargest defaults to False. It only holds whatever flag is assigned here and does not
        ''' compare drives itself.
        ''' </summary>
        Public Property IsLargest As Boolean

#End Region

    End Class

#End Region

#Region " Controls "

    Friend WithEvents ThisSetupWizardWindow As SetupWizard
    Friend WithEvents SidePanel As System.Windows.Controls.Border
    Friend WithEvents HeaderPanel As System.Windows.Controls.Border
    Friend WithEvents ButtonsPanel As System.Windows.Controls.Border
    Friend WithEvents HelpButton As System.Windows.Controls.Button
    Friend WithEvents CancelButton As System.Windows.Controls.Button
    Friend WithEvents FinishButton As System.Windows.Controls.Button
    Friend WithEvents NextButton As System.Windows.Controls.Button
    Friend WithEvents BackButton As System.Windows.Controls.Button
    Friend WithEvents SetupTypePageBorder As System.Windows.Controls.Border
    Friend WithEvents ImportSettingsRadioButton As System.Windows.Controls.RadioButton
    Friend WithEvents QuickSetupRadioButton As System.Windows.Controls.RadioButton
    Friend WithEvents NormalSetupRadioButton As System.Windows.Controls.RadioButton
    Friend WithEvents MetricsPolicyHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents EntryPageBorder As System.Windows.Controls.Border
    Friend WithEvents ImportSettingsPageBorder As System.Windows.Controls.Border
    Friend WithEvents QuickSetupPageBorder As System.Windows.Controls.Border
    Friend WithEvents QuickSetupManualLocationCheckbox As System.Windows.Controls.CheckBox
    Friend WithEvents NormalSetupPageBorder As System.Windows.Controls.Border
    Friend WithEvents NewsStationInfoPageBorder As System.Windows.Controls.Border
    Friend WithEvents StationNameTextField As Telerik.Windows.Controls.RadWatermarkTextBox
    Friend WithEvents ChooseDatabasePageBorder As System.Windows.Controls.Border
    Friend WithEvents SetupInProgressPageBorder As System.Windows.Controls.Border
    Friend WithEvents LicensePageBorder As System.Windows.Controls.Border
    Friend WithEvents InstallLicenseButton As System.Windows.Controls.Button
    Friend WithEvents UseEvalLicenseButton As System.Windows.Controls.Button
    Friend WithEvents StationEnablerPageBorder As System.Windows.Controls.Border
    Friend WithEvents ManageStationEnablerButton As System.Windows.Controls.Button
    Friend WithEvents ScheduleProPageBorder As System.Windows.Controls.Border
    Friend WithEvents ScheduleWithPlayoutButton As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents ScheduleWithThirdPartyButton As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents ScheduleProStationExportsPageBorder As System.Windows.Controls.Border
    Friend WithEvents FilePathPicker As Telerik.Windows.Controls.RadFilePathPicker
    Friend WithEvents OptionsPageBorder As System.Windows.Controls.Border
    Friend WithEvents CategorisationPageBorder As System.Windows.Controls.Border
    Friend WithEvents CategoriseByRotationButton As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents CategoriseByGenreButton As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents ImportCategoriesFromMusic1Button As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents ImportCategoriesFromIxdeLinButton As Telerik.Windows.Controls.RadRadioButton
    Friend WithEvents FinalOptionsPageBorder As System.Windows.Controls.Border
    Friend WithEvents LastPagePlayoutBorder As System.Windows.Controls.Border
    Friend WithEvents MediaWallHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents MediaLibraryHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents SmartInfoHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents ScheduleHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents AIVoiceLinksHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents LastPageScheduleBorder As System.Windows.Controls.Border
    Friend WithEvents ScheduleMediaWallHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents ScheduleMediaLibraryHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents ScheduleSmartInfoHyperlink As System.Windows.Documents.Hyperlink
    Friend WithEvents ScheduleAnalysisHyperlink As System.Windows.Documents.Hyperlink

#End Region

    ''' <summary>
    ''' This stays Nothing until it is set, because the window never creates it.
    ''' </summary>
    Public Property SQLConnectionSettings As SqlConnectionSettings

#Region " Test Connection Event Handler "

    ''' <summary>
    ''' Tests the SQL server connection and confirms only success. SQLConnectionSettings must be
    ''' assigned before this runs, or the call below throws a NullReferenceException.
    ''' </summary>
    Private Sub TestSQLConnection()
        Dim succeeded As Boolean

        ' The result only decides whether the confirmation is shown. Nothing is read from it
        ' afterwards.
        succeeded = SQLConnectionSettings.TestServerConnection(10, False)

        ' A failed test shows nothing from this method, so the user sees no message box here when
        ' the connection fails.
        If succeeded Then
            ' The text comes from the database core's resources, not this project's. The title
            ' comes from GetApplicationTitle() so it matches the application's other dialogs.
            MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.ConnectionToSQLServerTestedSuccessfullyText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

#End Region

End Class
