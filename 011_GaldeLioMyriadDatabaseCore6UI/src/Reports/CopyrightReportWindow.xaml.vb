Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.PlayHistory
Imports GaldeLio.MyriadDatabaseCore6.PlayHistory
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Ribbon

Namespace Reports
Public Class CopyrightReportWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given property name so bindings on this window refresh; every
    ''' setter below calls it with its own property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Records usage events for this window; the CSV export sends one "ExportToCSV" event through
    ''' it.
    ''' </summary>
    Private _Metrics As New WindowWatcher(Me)

    Public ReadOnly Property ExportToCsvCommand As DelegateCommand = New DelegateCommand(AddressOf ExportToCsvAsync, AddressOf CanExportToCsv)
    Private Function CanExportToCsv() As Boolean
        ' Export is allowed only when there are result rows: a Nothing list and an empty list both
        ' give False.
        Return Me?.CopyrightReportItems?.Any = True
    End Function

    Private _AvailableCopyrightReports As List(Of CopyrightReportFormat)
    Public Property AvailableCopyrightReports As List(Of CopyrightReportFormat)
        Get
            Return _AvailableCopyrightReports
        End Get
        Set(ByVal value As List(Of CopyrightReportFormat))
            ' When the stored value is Nothing, any assignment raises notification, including
            ' another Nothing. After that, only an unequal value is stored and announced. The
            ' other reference-type properties follow the same pattern.
            If _AvailableCopyrightReports Is Nothing OrElse Not _AvailableCopyrightReports.Equals(value) Then
                _AvailableCopyrightReports = value
                NotifyPropertyChanged("AvailableCopyrightReports")
            End If
        End Set
    End Property

    Private WithEvents _CopyrightReport As CopyrightReportFormat
    Public Property CopyrightReport As CopyrightReportFormat
        Get
            Return _CopyrightReport
        End Get
        Set(ByVal value As CopyrightReportFormat)
            If _CopyrightReport Is Nothing OrElse Not _CopyrightReport.Equals(value) Then
                _CopyrightReport = value
                NotifyPropertyChanged("CopyrightReport")
                ' Re-queries the run command, because whether a report can run depends only on a
                ' format being selected.
                RunReportCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    Private _CopyrightReportItems As List(Of CopyrightReportResultItem)
    Public Property CopyrightReportItems As List(Of CopyrightReportResultItem)
        Get
            Return _CopyrightReportItems
        End Get
        Set(ByVal value As List(Of CopyrightReportResultItem))
            If _CopyrightReportItems Is Nothing OrElse Not _CopyrightReportItems.Equals(value) Then
                _CopyrightReportItems = value
                NotifyPropertyChanged("CopyrightReportItems")
                ' Re-queries the export command, so setting rows enables it and clearing them to
                ' Nothing or an empty list disables it.
                ExportToCsvCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    Private _PlayLogs As List(Of PlayLogItemViewModel)
    Public Property PlayLogs As List(Of PlayLogItemViewModel)
        Get
            Return _PlayLogs
        End Get
        Set(ByVal value As List(Of PlayLogItemViewModel))
            If _PlayLogs Is Nothing OrElse Not _PlayLogs.Equals(value) Then
                _PlayLogs = value
                NotifyPropertyChanged("PlayLogs")
            End If
        End Set
    End Property

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            ' The report formats and the report run both read from this database, so it must be
            ' set before the window loads.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Private _StationId As Integer
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(ByVal value As Boolean)
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged("IsBusy")
            End If
        End Set
    End Property

    Private Async Sub ExportToCsvAsync()
        Const seed = 1
        Const forFile = ""
        Dim fileName As String

        With New Microsoft.Win32.SaveFileDialog()
            .Filter = "CSV File (*.csv)|*.csv"
            ' Resolves to 1 because seed is 1, not -1, which selects the single CSV filter.
            .FilterIndex = IIf(seed = -1, 1, seed)
            If forFile > "" Then If ___BRGeneral.CheckDirectoryIsValid(forFile, True) = CheckDirectoryResultsEnum.Success Then .InitialDirectory = forFile
            .Title = My.Resources.GeneralResources.ExportToWhichFileQuestionText
            .OverwritePrompt = True
            .FileName = "*.csv"
            .DefaultExt = "csv"
            Try
                ' The dialog returns False on cancel, which ends the export before any file is
                ' written. A failure to show the dialog is reported and also stops the export.
                If .ShowDialog(Me) = False Then Exit Sub
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DatabaseResources.DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText, ex, False)
                Exit Sub
            End Try
            fileName = .FileName
        End With
        IsBusy = True
        Try
            Dim booleanResult As BooleanResult
            Using New WaitCursor
                ' Writes the current rows in the selected format to the chosen file. Failures come
                ' back in the result rather than being thrown.
                booleanResult = Await PlayHistoryShared.ExportCopyrightReportToCsvFileAsync(CopyrightReportItems, CopyrightReport, fileName)
                Dim properties As New Dictionary(Of String, String)
                Dim measurements As New Dictionary(Of String, Double)
                Try
                    If CopyrightReportItems.Any Then
                        ' Takes the span between the first and last rows in list order, e.g. a
                        ' first play at 08:00 and a last at 14:30 gives 6.5 hours.
                        measurements.Add("hourCount", (CopyrightReportItems.Last.PlayLog.StartDateLocal - CopyrightReportItems.First.PlayLog.StartDateLocal).TotalHours)
                        measurements.Add("resultsCount", CopyrightReportItems.Count)
                    End If
                    properties.Add("format", CopyrightReport?.Name)
                Catch ex As Exception
                End Try
                _Metrics.TrackEvent("ExportToCSV", properties, measurements)
            End Using
            ' A non-empty failure message is shown as a warning. Otherwise the user is offered a
            ' view of the saved file.
            If booleanResult?.FailOrExceptionMessage > "" Then
                MessageBox.Show($"{booleanResult.FailOrExceptionMessage}", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Select Case MessageBox.Show($"{String.Format(My.Resources.AnalysisResources.CopyrightReportSavedOpenInExplorerPromptText, fileName, Environment.NewLine)}", ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question)
                    Case MessageBoxResult.Yes
                        Try
                            ' Opens Explorer with the new file highlighted. A failure to launch is
                            ' ignored, since the file is already saved.
                            System.Diagnostics.Process.Start("explorer.exe", $"/select,""{fileName}""")
                        Catch ex As Exception
                        End Try
                End Select
            End If
        Catch ex As Exception
            ' An exception during export is reported. The output file is then deleted so a partly
            ' written CSV does not remain, and any error from the delete is ignored.
            ___BRDebug.ReportError(String.Format(My.Resources.AnalysisResources.WritingCopyrightReportToFile0Text, fileName), ex, False)
            Try
                System.IO.File.Delete(fileName)
            Catch inner As Exception
            End Try
        Finally
            IsBusy = False
        End Try
    End Sub

    Public ReadOnly Property RunReportCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteRunReportAsync, AddressOf CanExecuteRunReport)
    Private Function CanExecuteRunReport() As Boolean
        ' A report can run whenever a format is selected. Whether there are play logs or a
        ' database is not checked here.
        Return CopyrightReport IsNot Nothing
    End Function

    Public Sub ClearReport()
        ' Removes the columns built for the previous format and clears the rows, which also
        ' disables export through the setter.
        ReportsGridView.Columns.Clear()
        CopyrightReportItems = Nothing
    End Sub

    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        ' Hooks the background only in the dark theme, at the point where the window's native
        ' handle exists.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub CopyrightReportWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' Applies the culture first so dates and numbers in the grid format correctly before any
        ' data is bound.
        HelperWpf.SetFrameworkElementCulture(Me)
        '   Show list of reports available
        AvailableCopyrightReports = ReadReports()
        If Me?.AvailableCopyrightReports?.Any = False Then
            MessageBox.Show(My.Resources.AnalysisResources.ThereAreNoAvailableCopyrightReportsToBeRunText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            ' Selecting the first format through the property enables RunReportCommand without any
            ' user action.
            CopyrightReport = Me.AvailableCopyrightReports.FirstOrDefault
        End If
    End Sub

    Private Function ReadReports() As List(Of CopyrightReportFormat)
        IsBusy = True
        ' Runs synchronously on the calling thread, so the window stays unresponsive until the
        ' formats are read.
        Dim result = PlayHistoryShared.ReadAvailableCopyrightReportFormats(MyriadDatabase)
        IsBusy = False
        Return result
    End Function

    Private Sub _CopyrightReport_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _CopyrightReport.PropertyChanged
    End Sub

    Private Async Sub ExecuteRunReportAsync()
        IsBusy = True
        ' The progress window is owned by this window so it stays on top of it. It is closed in
        ' the Finally block whatever the outcome.
        Dim windowProgress As New ProgressBarWindow With {.Owner = Me}
        windowProgress.Progress.CurrentActionCaption = My.Resources.AnalysisResources.ReadingCopyrightReportResultsText
        windowProgress.Show()
        Try
            ' Clears old columns and rows before new columns are added, so columns from different
            ' formats are never mixed.
            ClearReport()
            Dim executeResult As ObjectResult(Of List(Of CopyrightReportResultItem))
            ' Builds one grid column per format column, in order, so grid column n binds to index
            ' n of each row's Values.
            For position = 0 To CopyrightReport.Columns.Count - 1
                Dim entry = CopyrightReport.Columns(position)
                Dim gridColumn = New GridViewDataColumn
                ' A field format of "0" marks a numeric column, shown right-aligned and typed as
                ' Integer so it sorts numerically. Any other format is shown as text.
                If entry.FieldFormat = "0" Then
                    gridColumn.DataMemberBinding = New System.Windows.Data.Binding($"Values[{position}]")
                    gridColumn.TextAlignment = TextAlignment.Right
                    gridColumn.DataType = GetType(Integer)
                Else
                    gridColumn.DataMemberBinding = New System.Windows.Data.Binding($"Values[{position}]")
                    gridColumn.DataType = GetType(String)
                End If
                gridColumn.Header = entry.Title
                gridColumn.Width = CDbl(entry.Width)
                ' A width of 0 keeps the column in the grid but hidden, so later columns keep
                ' their Values index. For example, a hidden third column still occupies Values[2].
                If entry.Width = 0 Then
                    gridColumn.IsVisible = False
                End If
                ReportsGridView.Columns.Add(gridColumn)
            Next
            ' Only the first progress action is passed on, so all report progress appears on that
            ' one action.
            executeResult = Await PlayHistoryShared.RunCopyrightReportAsync(New PlayHistoryShared.RunCopyrightParams With {.MyriadDatabase = Me.MyriadDatabase, .StationId = Me.StationId, .Format = Me.CopyrightReport, .PlayLogs = Me.PlayLogs, .Progress = windowProgress.Progress.Actions.FirstOrDefault})
            If executeResult IsNot Nothing Then
                If executeResult.Result IsNot Nothing Then
                    ' Assigning the rows through the property fills the grid and enables export.
                    CopyrightReportItems = executeResult.Result
                ElseIf executeResult?.FailOrExceptionMessage > "" Then
                    ' Busy is cleared before the modal message so the busy indicator does not stay
                    ' up behind it. If there is neither a result nor a message, the grid is left
                    ' empty without any notice.
                    IsBusy = False
                    MessageBox.Show($"{executeResult.ToString()}", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' Clears any partial state so export stays disabled after a failed run.
            CopyrightReportItems = Nothing
            ___BRDebug.ReportError(String.Format(My.Resources.AnalysisResources.DisplayingTheCopyrightReportValueText, CopyrightReport.Name), ex, False)
        Finally
            CType(windowProgress, Window).Close()
            windowProgress = Nothing
            ' Always reset here, even when already cleared before an error message, so the window
            ' never stays busy.
            IsBusy = False
        End Try
    End Sub
End Class
End Namespace
