Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Colour
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.PlayHistory
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports Prism.Commands
Imports System.IO
Imports System.Windows
Imports System.Windows.Markup
Imports Microsoft.Win32

Namespace Reports
    Partial Public Class PlayLogsReportWindow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


        ''' <summary>
        ''' WithEvents connects _ViewModel_PropertyChanged to whichever instance is assigned here,
        ''' so replacing ViewModel moves the handler to the new instance.
        ''' </summary>
        Private WithEvents _ViewModel As PlayLogReportViewModel
        Public Property ViewModel() As PlayLogReportViewModel
            Get
                Return _ViewModel
            End Get

            Set(value As PlayLogReportViewModel)
                ' The Nothing test comes first so Equals is never called on a null reference;
                ' assigning the same instance again raises no notification.
                If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                    _ViewModel = value
                    NotifyPropertyChanged("ViewModel")
                End If
            End Set
        End Property


        Private _MyriadDatabase As MyriadDatabase

        ''' <summary>
        ''' All means no item type restriction, which is the state UseItemType = False expresses
        ''' further down.
        ''' </summary>
        Private _ItemTypeFilter As MediaItemTypeFilterEnum = MediaItemTypeFilterEnum.All
        Public Property ItemTypeFilter() As MediaItemTypeFilterEnum
            Get
                Return _ItemTypeFilter
            End Get

            Set(value As MediaItemTypeFilterEnum)
                If Not _ItemTypeFilter.Equals(value) Then

                    _ItemTypeFilter = value


                    ' If there is no view model or no search parameters yet, the new filter is
                    ' only stored here.
                    If _ViewModel?.SearchParams IsNot Nothing Then

                        ' All only clears UseItemType and leaves the previous ItemType in place;
                        ' any other value sets the flag and copies the enum across.
                        If _ItemTypeFilter = MediaItemTypeFilterEnum.All Then
                            ViewModel.SearchParams.UseItemType = False
                        Else
                            ViewModel.SearchParams.UseItemType = True
                            ViewModel.SearchParams.ItemType = _ItemTypeFilter
                        End If
                    End If


                    NotifyPropertyChanged("ItemTypeFilter")
                End If

            End Set

        End Property

        Private Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' InitializeComponent runs before ViewModel is assigned, so the XAML bindings already
        ''' exist when the ViewModel change notification is raised.
        ''' </summary>
        Public Sub New(database As MyriadDatabase)
            MyBase.New()

            InitializeComponent()

            _MyriadDatabase = database

            ViewModel = New PlayLogReportViewModel(_MyriadDatabase)
        End Sub

        Private Sub PlayLogsReportWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
            ' WPF formats bound dates and numbers with the element's Language rather than the
            ' thread culture, so this makes them follow the current culture.
            MyBase.Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        End Sub


        Protected Overrides Sub OnSourceInitialized(e As EventArgs)

            ' OnSourceInitialized runs once the window has its native handle, which hooking the
            ' window's background needs.
            If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
        End Sub


#Region "Copyright Report"

        ''' <summary>
        ''' Prism's DelegateCommand does not re-check CanRunCopyrightReport by itself;
        ''' _ViewModel_PropertyChanged raises RaiseCanExecuteChanged when Results changes.
        ''' </summary>
        Private ReadOnly _RunCopyrightReportCommand As New DelegateCommand(AddressOf RunCopyrightReport, AddressOf CanRunCopyrightReport)

        Public ReadOnly Property RunCopyrightReportCommand As DelegateCommand
            Get
                Return _RunCopyrightReportCommand
            End Get
        End Property
        Private Sub RunCopyrightReport()
            Dim CCWind As New CopyrightReportWindow
            CCWind.Owner = Me
            ' ToList copies the current results, so a later search in this window does not change
            ' the list the report window already holds.
            CCWind.PlayLogs = ViewModel.Results.ToList
            CCWind.MyriadDatabase = ViewModel.MyriadDatabase
            ' A station is passed only when the search is limited to one positive station id;
            ' otherwise the report window keeps its own StationId.
            If ViewModel.SearchParams.StationId > 0 Then

                CCWind.StationId = ViewModel.SearchParams.StationId
            End If

            CCWind.Show()

        End Sub
        Private Function CanRunCopyrightReport() As Boolean
            ' If ViewModel or Results is Nothing, the null-conditional chain yields Nothing, which
            ' becomes False as a Boolean return.
            Return ViewModel?.Results?.Any
        End Function
#End Region

#Region "Export CSV"

        Private ReadOnly _ExportToCSVCommand As New DelegateCommand(AddressOf ExportToCSVAsync, AddressOf CanExportToFile)
        Public ReadOnly Property ExportToCSVCommand As DelegateCommand
            Get
                Return _ExportToCSVCommand
            End Get
        End Property
        ''' <summary>
        ''' Shared by the CSV and REC commands, so both enable and disable together.
        ''' </summary>
        Private Function CanExportToFile() As Boolean
            If _ViewModel?.Results Is Nothing Then Return False

            Return _ViewModel?.Results.Count > 0
        End Function

        Public Async Sub ExportToCSVAsync()

            Dim sFilename As String

            Dim dg As New Microsoft.Win32.SaveFileDialog
            Dim SelectedIndex As Integer = 1
            Dim UserFolderLocation As String = ""
            dg.Filter = "CSV File (*.csv)|*.csv"
            ' SelectedIndex is fixed at 1, so FilterIndex is 1, the first entry; FilterIndex
            ' counts from 1.
            dg.FilterIndex = IIf(SelectedIndex = -1, 1, SelectedIndex)

            If UserFolderLocation > "" Then
                If CheckDirectoryIsValid(UserFolderLocation, True) = CheckDirectoryResultsEnum.Success Then
                    dg.InitialDirectory = UserFolderLocation
                End If
            End If
            dg.Title = Localisation.My.Resources.GeneralResources.ExportToWhichFileQuestionText
            dg.OverwritePrompt = True
            ' A wildcard file name makes the dialog start with the *.csv pattern in its name box.
            dg.FileName = "*.csv"
            dg.DefaultExt = "csv"

            ' A False result means the user cancelled; an exception from the dialog is reported
            ' and the export is abandoned.
            Try
                ' Show save file dialog box
                If dg.ShowDialog(Me) = False Then
                    ' CLicked cancel
                    Return
                End If
            Catch ex As Exception
                ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText, ex, False)
                Return
            End Try
            sFilename = dg.FileName
            dg = Nothing

            With _ViewModel
                Dim result As BooleanResult

                ' IsBusy is set before the awaited export and cleared after it. Because this is an
                ' Async Sub, the command returns to its caller at the Await.
                .IsBusy = True
                result = Await PlayHistoryShared.ExportPlayLogsToCsvFileAsync(.Results.ToList, _MyriadDatabase, sFilename, ",")
                .IsBusy = False

                ' Any non-empty failure text shows a warning; otherwise the success message names
                ' the chosen file.
                If result?.FailOrExceptionMessage > "" Then

                    MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage), GetApplicationTitle,
                        MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.YourCSVFileHasBeenWrittenToValueText, sFilename), GetApplicationTitle,
                        MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End With
        End Sub
#End Region

#Region "Export REC"

        Private ReadOnly _ExportToRecCommand As New DelegateCommand(AddressOf ExportToRec, AddressOf CanExportToFile)
        Public ReadOnly Property ExportToRecCommand As DelegateCommand
            Get
                Return _ExportToRecCommand
            End Get
        End Property

        Private Sub ExportToRec()


            Dim sFilename As String

            Dim dg As New Microsoft.Win32.SaveFileDialog
            Dim SelectedIndex As Integer = 1
            Dim UserFolderLocation As String = ""
            ' Filter 1 is REC and filter 2 is the Marketron .201 format; FilterIndex picks between
            ' them.
            dg.Filter = "REC File (*.rec)|*.rec|Marketron format (*.201)|*.201"
            dg.FilterIndex = IIf(SelectedIndex = -1, 1, SelectedIndex)

            dg.FileName = "*.rec"
            dg.DefaultExt = "rec"

            ' Need to check if we use a .201 file instead
            If _ViewModel.Results.Count > 0 Then

                ' The station comes from the first result only, and Max clamps a negative id to 0,
                ' so -1 looks up station 0.
                Dim myStationId = Max(_ViewModel.Results.First.PlayLog.StationId, 0)
                Dim intStationSettings = _ViewModel.MyriadDatabase.GetStationSettings(myStationId, True)

                ' The dialog switches to filter 2 only when the station's related suffix is
                ' exactly ".201". The suggested name is then the first related file name derived
                ' from the first play's local start time; if that fails, the "*.rec" default
                ' stays.
                If intStationSettings?.AdvertLogs?.RelatedSuffix > "" Then
                    If intStationSettings?.AdvertLogs?.RelatedSuffix = ".201" Then
                        dg.FilterIndex = 2 '( marketron )
                        Try
                            dg.FileName = Path.GetFileName(intStationSettings?.AdvertLogs.GetRelatedFilenames(_ViewModel.Results.First.PlayLog.StartDateTimeUtc.ToLocalTime).FirstOrDefault)
                        Catch ex As Exception
                            ' Just leave it at default..
                        End Try
                        ' Because DefaultExt is "201", a name typed without an extension gets .201
                        ' instead of .rec.
                        dg.DefaultExt = "201"
                    End If
                End If
            End If

            If UserFolderLocation > "" Then
                If CheckDirectoryIsValid(UserFolderLocation, True) = CheckDirectoryResultsEnum.Success Then
                    dg.InitialDirectory = UserFolderLocation
                End If
            End If
            dg.Title = Localisation.My.Resources.GeneralResources.ExportToWhichFileQuestionText
            dg.OverwritePrompt = True

            Try
                ' Show save file dialog box
                If dg.ShowDialog(Me) = False Then
                    ' CLicked cancel
                    Return
                End If
            Catch ex As Exception
                ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingSaveAsDialogWindowToDetermineLocationToExportFileToErrorText, ex, False)
                Return
            End Try
            sFilename = dg.FileName
            dg = Nothing

            With _ViewModel
                ' These defaults are passed to the export when there are no results or no station
                ' settings are found.
                Dim MediaFieldIsExternalReference As Boolean = False
                Dim UseUTCForFilenames As Boolean = False
                Dim result As BooleanResult

                ' The station settings are looked up again from the first result to read the two
                ' AdvertLogs options that control how the REC file is written.
                If .Results.Count > 0 Then
                    Dim resultsStationId = Max(.Results.First.PlayLog.StationId, 0)
                    Dim resultsStationSettings = _ViewModel.MyriadDatabase.GetStationSettings(resultsStationId, True)
                    If resultsStationSettings IsNot Nothing Then
                        MediaFieldIsExternalReference = resultsStationSettings.AdvertLogs.MediaFieldIsExternalReference
                        UseUTCForFilenames = resultsStationSettings.AdvertLogs.UseUTCForFilenames
                    End If
                End If

                ' The export call is not awaited, so IsBusy is set and cleared around a call that
                ' finishes before the next line runs.
                .IsBusy = True
                result = PlayHistoryShared.ExportPlayLogsToRecAsync(.Results.ToList, _MyriadDatabase, sFilename, MediaFieldIsExternalReference, UseUTCForFilenames)
                .IsBusy = False

                ' The same outcome rule as the CSV export: non-empty failure text shows a warning,
                ' otherwise the written path is shown.
                If result?.FailOrExceptionMessage > "" Then

                    MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage), GetApplicationTitle,
                        MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.YourRecFileHasBeenWrittenToValueText, sFilename), GetApplicationTitle,
                        MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End With
        End Sub
#End Region

        ''' <summary>
        ''' Only a Results change matters here, because all three commands base their can-execute
        ''' checks on Results alone.
        ''' </summary>
        Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
            If e.PropertyName = "Results" Then
                ExportToCSVCommand.RaiseCanExecuteChanged()
                ExportToRecCommand.RaiseCanExecuteChanged()
                RunCopyrightReportCommand.RaiseCanExecuteChanged()
            End If
        End Sub
    End Class

End Namespace
