' Code behind a setup window that walks the user through a sequence of pages, each shown by a
' panel the view names after its page, and keeps the choices made on them as properties that raise
' PropertyChanged so the view's bindings refresh. The constructor builds the page list and the
' list of fixed drives, then shows the Welcome page through UpdatePageStatuses, which swaps panel
' visibility whenever the page changes. Helper steps import settings from a saved profile, create
' and select a new station database, download a logo, save the program settings and test the SQL
' connection. TrackMetrics reports a finish event with the setup's outcome and duration, and
' Finish closes the dialog with a True result.
Imports System.Collections.ObjectModel
Imports System.Dynamic
Imports System.Runtime.CompilerServices
Imports System.Management.Instrumentation
Imports System.Security.Cryptography
Imports System.Security.Policy
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports GaldeLio.Common6
Imports GaldeLio.Common6.WPF
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.Stations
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
    ''' Describes one move between pages: the target page, whether the move goes forward, and a
    ''' Cancel flag that can be set alongside them.
    ''' </summary>
    Private Class WizardNavigationArgs

#Region " Public Properties "

        Public Property DestinationPage As SetupWizardPageEnum

        Public Property Cancel As Boolean

        Public Property IsForward As Boolean

#End Region

    End Class

#End Region

#Region " Public Classes "

    Partial Public Class DriveInformation

#Region " Public Properties "

        Public Property DriveInfo As System.IO.DriveInfo

        ''' <summary>
        ''' Set by the constructor on at most one entry, the ready fixed drive with the greatest
        ''' TotalSize.
        ''' </summary>
        Public Property IsLargest As Boolean

#End Region

    End Class

#End Region

#Region " Controls "

    ' The named elements are declared by SetupWizard.xaml.

#End Region

    ''' <summary>
    ''' DoImportSettings replaces this when file locations are imported, and CreateNewDatabase and
    ''' TestSQLConnection read it directly, so it must be set before either of them runs.
    ''' </summary>
    Public Property SQLConnectionSettings As SqlConnectionSettings

#Region " State "

    ' The wizard's state: its pages (one panel of the view each), the choices the user makes on
    ' them, what the steps found or opened, and the steps its pages call that no piece holds.


    ''' <summary>One page of the wizard: its type and the panel of the view that shows it.</summary>
    Friend Class SetupWizardPage
        Public Property PageType As SetupWizardPageEnum
        Public Property Panel As FrameworkElement
    End Class

    ''' <summary>Days the GarnoBex sign-in stays logged on.</summary>
    Private Const NumberOfDaysToStayLoggedOn As Integer = 30

    ''' <summary>
    ''' TrackMetrics sends the finish event through this watcher.
    ''' </summary>
    Private ReadOnly _WindowMetrics As New Metrics.WindowWatcher(Me)
    ''' <summary>
    ''' Both licence values are read once, when the window is constructed, from shared constants.
    ''' </summary>
    Private ReadOnly _LicenseParams As String = StationEnablerCodeManager.LIDETAILS
    Private ReadOnly _LicenseAppId As Integer = Application.LICENSE_PRODUCTID
    Private _Progress As ProgressClass
    Private _WebClient As Net.WebClient
    Private _MyriadDatabase As MyriadDatabase
    Private _DirectoryDatabase As DirectoryDatabase
    ''' <summary>
    ''' TrackMetrics reports these two fields; until they are assigned they are False and a zero
    ''' duration.
    ''' </summary>
    Private _SetupComplete As Boolean
    Private _SetupDuration As TimeSpan
    Private _DidCreateUserAccount As Boolean
    Private _IxdeLinConnectionStr As String = ""
    Private _Music1DatabaseFilename As String = ""
    Private _StationEnablerCodeInfo As StationEnablerCodeInfo
    Private _ScheduleWithThirdParty As Boolean

    ''' <summary>
    ''' Pages follow the order that Enum.GetNames gives the page names, and a page whose panel is
    ''' absent from the view is left out.
    ''' </summary>
    Public ReadOnly Property Pages As New List(Of SetupWizardPage)
    Public Property CurrentPage As SetupWizardPage

    ' This program is the Schedule program.
    Public ReadOnly Property IsCurrentAppMyriadSchedule As Boolean = True
    ''' <summary>
    ''' Read from My.Application on every get, so it is never cached here.
    ''' </summary>
    Public ReadOnly Property AllowedFeatures As Application.AllowedFeaturesClass
        Get
            Return My.Application.AllowedFeatures
        End Get
    End Property

    Public Property LicenseManager As Licensing6.LicenseManager
    Public Property HasLicense As Boolean
    Public Property IsEvaluationLicense As Boolean
    Public Property IsScheduleProMode As Boolean
    Public Property StationEnablerCodeInfo As StationEnablerCodeInfo
        Get
            Return _StationEnablerCodeInfo
        End Get
        Set(value As StationEnablerCodeInfo)
            _StationEnablerCodeInfo = value
        End Set
    End Property

    Public Property IsMetricsEnabled As Boolean
    Public Property SetupType As SetupWizardSetupTypeEnum
    Public Property ImportFileLocations As Boolean
    Public Property QuickSetupDatabaseType As QuickSetupDatabaseTypeEnum
    Public Property QuickSetupUseManualLocation As Boolean
    Private _DataLocation As String = ""
    ''' <summary>
    ''' Set by choosing a drive and by DoImportSettings when file locations are imported.
    ''' </summary>
    Public Property DataLocation As String
        Get
            Return _DataLocation
        End Get
        Set(value As String)
            SetValue(_DataLocation, value)
        End Set
    End Property
    Public ReadOnly Property LocalDrives As New List(Of DriveInformation)

    Private _SelectedLocalDrive As DriveInformation
    ''' <summary>Choosing a drive puts the data folder on it (the folder its entry shows).</summary>
    Public Property SelectedLocalDrive As DriveInformation
        Get
            Return _SelectedLocalDrive
        End Get
        Set(value As DriveInformation)
            _SelectedLocalDrive = value
            ' The field is assigned directly, so SelectedLocalDrive itself raises no change, but
            ' DataLocation does. A drive named D:\ gives a path under D:\ made of two fixed folder
            ' names, and a Nothing drive or DriveInfo leaves DataLocation unchanged.
            If value?.DriveInfo IsNot Nothing Then DataLocation = IO.Path.Combine(value.DriveInfo.Name, "Myriad", "Data")
        End Set
    End Property

    Private _AvailableDatabases As ObservableCollection(Of DatabaseDescription) = New ObservableCollection(Of DatabaseDescription)
    Public Property AvailableDatabases As ObservableCollection(Of DatabaseDescription)
        Get
            Return _AvailableDatabases
        End Get
        Set(value As ObservableCollection(Of DatabaseDescription))
            ' Replacing the whole collection raises a change, so bindings pick up the new
            ' instance.
            SetValue(_AvailableDatabases, value)
        End Set
    End Property
    Private _SelectedDatabase As DatabaseDescription
    Public Property SelectedDatabase As DatabaseDescription
        Get
            Return _SelectedDatabase
        End Get
        Set(value As DatabaseDescription)
            SetValue(_SelectedDatabase, value)
        End Set
    End Property
    ''' <summary>
    ''' Reported as NewDatabase by TrackMetrics.
    ''' </summary>
    Public Property IsNewDatabase As Boolean

    Public Property BRAPIKey As String = ""
    Public Property StationDatabaseName As String = ""
    Public Property StationCallSign As String = ""
    Public Property StationTagLine As String = ""
    Public Property StationLogoUri As String = ""

    Public Property ScheduleWithThirdParty As Boolean
        Get
            Return _ScheduleWithThirdParty
        End Get
        Set(value As Boolean)
            SetValue(_ScheduleWithThirdParty, value)
            ' ScheduleWithMyriadPlayout is derived from the same field, so its change has to be
            ' raised here too; otherwise a view bound to the inverse choice would keep the old
            ' value.
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(NameOf(ScheduleWithMyriadPlayout)))
        End Set
    End Property
    ''' <summary>The other of the two scheduling choices.</summary>
    Public Property ScheduleWithMyriadPlayout As Boolean
        Get
            Return Not _ScheduleWithThirdParty
        End Get
        Set(value As Boolean)
            ' Routing through ScheduleWithThirdParty makes both notifications fire: setting True
            ' stores False in the field.
            ScheduleWithThirdParty = Not value
        End Set
    End Property

    ''' <summary>
    ''' Filled once, when the window is constructed.
    ''' </summary>
    Public ReadOnly Property AvailableStationExportSettings As List(Of IStationExportSettings) = DbCoreShared.GetAllAvailableStationExports()
    Public Property SelectedStationExportSettings As IStationExportSettings
    Public Property StationExportFolder As String = ""

    Public Property CategorisationSource As SetupWizardCategorisationSourceEnum
    Public Property EnhanceAlbumTitleVisibility As Boolean
    Public Property PerStationAttributes As Boolean
    Public Property ImportMainLogs As Boolean
    Public Property ScheduleAdverts As Boolean
    Public Property ImportAdverts As Boolean
    ''' <summary>
    ''' Defaults to True unless a page changes it.
    ''' </summary>
    Public Property AutoCreateUserAccount As Boolean = True
    Public Property SetupProgressActions As ProgressClass

    Private _IsBusy As Boolean
    Private _BackIsVisible As Boolean
    Private _BackIsEnabled As Boolean
    ''' <summary>
    ''' Next and Cancel start visible, while Back and Finish start hidden.
    ''' </summary>
    Private _NextIsVisible As Boolean = True
    Private _CancelIsVisible As Boolean = True
    Private _FinishIsVisible As Boolean

    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            SetValue(_IsBusy, value)
        End Set
    End Property
    Public Property BackIsVisible As Boolean
        Get
            Return _BackIsVisible
        End Get
        Set(value As Boolean)
            SetValue(_BackIsVisible, value)
        End Set
    End Property
    Public Property BackIsEnabled As Boolean
        Get
            Return _BackIsEnabled
        End Get
        Set(value As Boolean)
            SetValue(_BackIsEnabled, value)
        End Set
    End Property
    Public Property NextIsVisible As Boolean
        Get
            Return _NextIsVisible
        End Get
        Set(value As Boolean)
            SetValue(_NextIsVisible, value)
        End Set
    End Property
    Public Property CancelIsVisible As Boolean
        Get
            Return _CancelIsVisible
        End Get
        Set(value As Boolean)
            SetValue(_CancelIsVisible, value)
        End Set
    End Property
    Public Property FinishIsVisible As Boolean
        Get
            Return _FinishIsVisible
        End Get
        Set(value As Boolean)
            SetValue(_FinishIsVisible, value)
        End Set
    End Property

    ''' <summary>
    ''' Assigns the field and raises PropertyChanged every time, even when the value is unchanged.
    ''' CallerMemberName supplies the calling property's name, so this must be called from that
    ''' property's setter for the name to match.
    ''' </summary>
    Private Sub SetValue(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing)
        field = value
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Sub New()
        InitializeComponent()
        ' One page for each panel of the view, named after its page.
        For Each name As String In [Enum].GetNames(GetType(SetupWizardPageEnum))
            ' Each page name gets a "Border" suffix, so Welcome looks for WelcomeBorder. A name
            ' with no FrameworkElement of that name produces no page.
            Dim panel = TryCast(FindName(name & "Border"), FrameworkElement)
            If panel IsNot Nothing Then Pages.Add(New SetupWizardPage With {.PageType = CType([Enum].Parse(GetType(SetupWizardPageEnum), name), SetupWizardPageEnum), .Panel = panel})
        Next
        ' The fixed drives, the largest marked, for the quick setup's data folder.
        For Each drive In IO.DriveInfo.GetDrives().Where(Function(d) d.DriveType = IO.DriveType.Fixed AndAlso d.IsReady)
            LocalDrives.Add(New DriveInformation With {.DriveInfo = drive})
        Next
        ' With no drives nothing is marked. Because OrderByDescending is stable, on a size tie the
        ' first such drive in GetDrives order is marked.
        Dim largest = LocalDrives.OrderByDescending(Function(d) d.DriveInfo.TotalSize).FirstOrDefault
        If largest IsNot Nothing Then largest.IsLargest = True
        ' Metrics counts as enabled only when settings exist and their flag is Yes.
        IsMetricsEnabled = Metrics.Settings IsNot Nothing AndAlso Metrics.Settings.IsEnabled = MetricsSettings.IsEnabledEnum.Yes
        ' CurrentPage stays Nothing if the view has no Welcome panel, and UpdatePageStatuses
        ' accepts that.
        CurrentPage = Pages.FirstOrDefault(Function(p) p.PageType = SetupWizardPageEnum.Welcome)
        ' With no previous page, this only makes the Welcome panel visible; other panels keep the
        ' visibility the view gave them.
        UpdatePageStatuses(Nothing, CurrentPage, True)
    End Sub

    ''' <summary>Hides the page left and shows the page entered.</summary>
    Private Sub UpdatePageStatuses(previousPage As SetupWizardPage, newPage As SetupWizardPage, isForward As Boolean)
        ' The null-conditional checks let either page, or its panel, be Nothing.
        If previousPage?.Panel IsNot Nothing Then previousPage.Panel.Visibility = Visibility.Collapsed
        If newPage?.Panel IsNot Nothing Then newPage.Panel.Visibility = Visibility.Visible
    End Sub

    Private Sub FinishButton_Click(sender As Object, e As RoutedEventArgs)
        ' Setting DialogResult on a window opened with ShowDialog closes it and returns True to
        ' the caller.
        DialogResult = True
    End Sub

    ''' <summary>
    ''' Imports Myriad v4's settings into the profile: its data and database locations (taken as the
    ''' wizard's own when the user chose to import file locations) and its program settings.
    ''' </summary>
    Private Function DoImportSettings() As Boolean
        Dim profileName As String = Application.ProfileName
        Dim sharedSettings As New SharedSettings
        ' Success and LegacyImported both count as loaded. Any other result shows a warning and
        ' returns False before anything in the wizard changes.
        Select Case sharedSettings.LoadProfile(profileName, True, SharedSettings.LoadProfileReportingLevelFlags.BasicErrors)
            Case SharedSettings.LoadSettingsResultEnum.Success, SharedSettings.LoadSettingsResultEnum.LegacyImported
            Case Else
                MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.MyriadPlayoutV4DataLocationSettingsCouldNotBeLoadedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Return False
        End Select
        ' Only when the user chose to import file locations are the profile's data folder and
        ' connection string copied into the wizard and the profile saved. A failed save returns
        ' False without a message.
        If ImportFileLocations Then
            DataLocation = sharedSettings.FileLocations.Data
            SQLConnectionSettings = New SqlConnectionSettings(sharedSettings.FileLocations.SqlConnectionSettings.ConnectionString)
            If Not sharedSettings.SaveProfile() Then Return False
        End If
        Dim settings As New ScheduleSettings
        ' AndAlso means SaveProfile runs only after a successful load, and either failure gives
        ' the same warning.
        If Not (settings.LoadProfile(profileName, True) AndAlso settings.SaveProfile()) Then
            MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.MyriadPlayoutV4ProgramSettingsCouldNotBeLoadedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return False
        End If
        Return True
    End Function

    Private Sub PromptToContact()
        ' Passing Me as owner keeps the message above this window.
        MessageBox.Show(Me, "A licence and a Station Enabler are needed to carry on: please contact us or your reseller to obtain them.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Sub TestSqlServerInstallation()
        ' Delegates to TestSQLConnection.
        TestSQLConnection()
    End Sub

    ''' <summary>Creates the station's database on the chosen server and selects it.</summary>
    Private Async Function CreateNewDatabase(databaseName As String, progress As ProgressItem) As Task(Of Boolean)
        ' The database is created on the thread pool so the window stays responsive. The await
        ' resumes on the UI thread, so SelectedDatabase is set and raises its change there.
        Dim created = Await Task.Run(Function() Databases.CreateDatabase(SQLConnectionSettings.ConnectionString, databaseName, DatabaseDescription.DatabaseTypeEnum.Myriad, StationDatabaseName, True))
        If Not created Then Return False
        ' The new selection uses the same name, station description and connection string that
        ' were used to create the database.
        SelectedDatabase = New DatabaseDescription With {.DBName = databaseName, .DatabaseType = DatabaseDescription.DatabaseTypeEnum.Myriad, .Description = StationDatabaseName, .DBConnect = SQLConnectionSettings.ConnectionString}
        Return True
    End Function

    Private Sub DownloadBDotRLogo(filename As String)
        Using client As New Net.WebClient
            ' DownloadFile is synchronous and blocks the caller until the file is written. Any
            ' exception it raises reaches the caller.
            client.DownloadFile(StationLogoUri, filename)
        End Using
    End Sub

    ''' <summary>Saves the program's settings for the profile with the data folder chosen.</summary>
    Private Function SavePlayoutSettings() As Boolean
        Dim settings As New ScheduleSettings
        settings.LoadProfile(Application.ProfileName, False)
        ' The value returned is SaveProfile's result.
        Return settings.SaveProfile()
    End Function

    Private Sub TrackMetrics()
        ' Sends three text properties and the duration as a number of milliseconds, so a 90-second
        ' setup reports 90000.
        _WindowMetrics.TrackEvent("SetupWizardFinished", New Dictionary(Of String, String) From {
                                      {"Completed", _SetupComplete.ToString},
                                      {"SetupType", SetupType.EnumName},
                                      {"NewDatabase", IsNewDatabase.ToString}},
                                  New Dictionary(Of String, Double) From {{"SetupDuration", _SetupDuration.TotalMilliseconds}})
    End Sub

#End Region

#Region " Test Connection Event Handler "

    Private Sub TestSQLConnection()
        Dim succeeded As Boolean

        succeeded = SQLConnectionSettings.TestServerConnection(10, False)

        ' A message is shown only when the test passes.
        If succeeded Then
            MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.ConnectionToSQLServerTestedSuccessfullyText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

#End Region

End Class
