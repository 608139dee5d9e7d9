' Handles the import wizard window's file list, view-model change notifications, help launching
' and completion metrics. Changes reported by the view model flow into one handler. That handler
' refreshes the CanExecute state of every delegate command and re-raises the window properties
' that depend on the changed value. It also clears stale duplicate results when the items or the
' titling settings change. Selection changes and the Delete key on the file list both go through
' RemoveFilesCommand. When an import finishes, the counts of valid items are gathered by media
' extension and by distinct list file, then sent with the importer settings as one tracked event.
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports Prism.Commands
Imports Telerik.Windows.Controls

Namespace MediaImportWizard
    Partial Public Class MediaImportWizardWindow
        Inherits System.Windows.Window






        ''' <summary>
        ''' Builds one "ImportWizardCompleted" event. The counts and settings go into the
        ''' string-keyed properties dictionary, and the only numeric measurement is the elapsed
        ''' import time.
        ''' </summary>
        Private Sub TrackMetrics(importTimeElapsed As TimeSpan)
            Dim eventProperties = New Dictionary(Of String, String)()
            Dim eventMeasurements = New Dictionary(Of String, Double)()
            Const okItemCount = "okItemCount"
            Const mp3FileCount = "mp3FileCount"
            Const wavFileCount = "wavFileCount"
            Const mp2FileCount = "mp2FileCount"
            Const sndFileCount = "sndFileCount"
            Const aacFileCount = "aacFileCount"
            Const adtsFileCount = "adtsFileCount"
            Const m4aFileCount = "m4aFileCount"
            Const mp4FileCount = "mp4FileCount"
            Const csvFileCount = "csvFileCount"
            Const tsvFileCount = "tsvFileCount"
            Const xlsFileCount = "xlsFileCount"
            Const xlsxFileCount = "xlsxFileCount"
            Const txtFileCount = "txtFileCount"
            Const mediaAllocType = "mediaAllocType"
            Const useNormalisation = "useNormalisation"
            Const postImportAction = "postImportAction"
            Const importDuration = "importDuration"

            'import items
            Dim validImportItemsQuery = _ViewModel.ImportItems _
                .Where(Function(i) i.MediaFilePathIsOk)
            ' validImportItemsQuery is a deferred LINQ query, so every Count below re-enumerates
            ' ImportItems and rechecks MediaFilePathIsOk; only items with a valid media path are
            ' counted anywhere in this method.
            eventProperties(okItemCount) = validImportItemsQuery.Count

            'media file types
            Dim extensionCount = Function(y As IEnumerable(Of MediaImportItemViewModel), ext As String) y _
                .Where(Function(i) String.Equals(Path.GetExtension(i.MediaFilePath), ext, System.StringComparison.OrdinalIgnoreCase)) _
                .Count

            Dim xcount As Integer

            ' Zero counts are not written, so a missing key in the event means no file of that
            ' type was imported.
            xcount = extensionCount(validImportItemsQuery, ".mp3")
            If xcount > 0 Then eventProperties(mp3FileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".wav")
            If xcount > 0 Then eventProperties(wavFileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".mp2")
            If xcount > 0 Then eventProperties(mp2FileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".snd")
            If xcount > 0 Then eventProperties(sndFileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".aac")
            If xcount > 0 Then eventProperties(aacFileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".adts")
            If xcount > 0 Then eventProperties(adtsFileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".m4a")
            If xcount > 0 Then eventProperties(m4aFileCount) = xcount

            xcount = extensionCount(validImportItemsQuery, ".mp4")
            If xcount > 0 Then eventProperties(mp4FileCount) = xcount

            ' List-based sources count distinct ListFile values rather than items, e.g. 40 valid
            ' items read from 2 CSV files give csvFileCount = 2.
            xcount = validImportItemsQuery _
                .Where(Function(i) i.SourceType = ImportSourceTypeEnum.Csv) _
                .Select(Function(i) i.ListFile) _
                .Distinct _
                .Count
            If xcount > 0 Then eventProperties(csvFileCount) = xcount

            xcount = validImportItemsQuery _
                .Where(Function(i) i.SourceType = ImportSourceTypeEnum.Tsv) _
                .Select(Function(i) i.ListFile) _
                .Distinct _
                .Count
            If xcount > 0 Then eventProperties(tsvFileCount) = xcount

            xcount = validImportItemsQuery _
                .Where(Function(i) i.SourceType = ImportSourceTypeEnum.Xls) _
                .Select(Function(i) i.ListFile) _
                .Distinct _
                .Count
            If xcount > 0 Then eventProperties(xlsFileCount) = xcount

            xcount = validImportItemsQuery _
                .Where(Function(i) i.SourceType = ImportSourceTypeEnum.Xlsx) _
                .Select(Function(i) i.ListFile) _
                .Distinct _
                .Count
            If xcount > 0 Then eventProperties(xlsxFileCount) = xcount

            xcount = validImportItemsQuery _
                .Where(Function(i) i.SourceType = ImportSourceTypeEnum.Txt) _
                .Select(Function(i) i.ListFile) _
                .Distinct _
                .Count
            If xcount > 0 Then eventProperties(txtFileCount) = xcount

            'importer properties
            eventProperties(mediaAllocType) = _ViewModel.Importer.MediaAllocationType.EnumName
            ' A Boolean converted to Integer in VB gives -1 for True and 0 for False, so this
            ' property is sent as "-1" or "0".
            eventProperties(useNormalisation) = CType(_ViewModel.Importer.UseNormalisation, Integer).ToString
            eventProperties(postImportAction) = _ViewModel.Importer.PostImportAction.ToString

            ' Recorded in milliseconds, e.g. an import lasting 2.5 seconds is sent as 2500.
            eventMeasurements(importDuration) = importTimeElapsed.TotalMilliseconds

            _WindowMetrics.TrackEvent("ImportWizardCompleted", eventProperties, eventMeasurements)
        End Sub

        ''' <summary>
        ''' Sets the window language to the current thread culture so WPF bindings format numbers
        ''' and dates with the user's regional settings rather than the default en-US.
        ''' </summary>
        Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs)
            Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            HelperWpf.RemoveWindowControlBoxes(Me)
        End Sub

        ''' <summary>
        ''' Which rows are selected decides whether removal is allowed, so the command's enabled
        ''' state is re-queried on each selection change.
        ''' </summary>
        Private Sub FilesListView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles FilesListView.SelectionChanged
            RemoveFilesCommand.RaiseCanExecuteChanged()
        End Sub

        Private Sub FilesListView_PreviewKeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles FilesListView.PreviewKeyUp
            Select Case e.Key
                Case System.Windows.Input.Key.Delete
                    ' Delete only acts when the command currently allows it, and marks the key as
                    ' handled so the list does not process it further.
                    If RemoveFilesCommand.CanExecute Then
                        RemoveFilesCommand.Execute()
                        e.Handled = True
                    End If
            End Select
        End Sub

        Private Sub Separator1Combo_Changed(sender As Object, e As EventArgs)
            ' Nothing is pushed to the importer while _ViewModel is not yet assigned.
            If _ViewModel IsNot Nothing Then ViewModel.Importer.Separator1 = Separator1Combo.Text
        End Sub

        Private Sub Separator2Combo_Changed(sender As Object, e As EventArgs)
            If _ViewModel IsNot Nothing Then ViewModel.Importer.Separator2 = Separator2Combo.Text
        End Sub

        ''' <summary>
        ''' updates command canexecutes and the properties that depend on the view model
        ''' </summary>
        Private Sub _ViewModel_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
            ' Runs for every property name before the specific cases below, so any view-model
            ' change re-evaluates all delegate commands on this window.
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            Select Case e.PropertyName
                Case NameOf(MediaImporterViewModel.GoodItemCount)
                    NotifyPropertyChanged("SummaryText")

                Case NameOf(MediaImporterViewModel.BadItemCount)
                    NotifyPropertyChanged("SummaryText")

                Case NameOf(MediaImporterViewModel.MediaAllocationType)
                    NotifyPropertyChanged("CanAddSubtractMediaId")
                    NotifyPropertyChanged("CanOverwriteMediaItems")

                Case NameOf(MediaImporterViewModel.ImportItems)
                    ' When CurrentPage is Nothing, the null-conditional comparison yields Nothing
                    ' and the If is treated as false, so duplicates are kept; they are also kept
                    ' while the duplicates page itself is showing.
                    If CurrentPage?.PageType <> MediaImportWizardPageEnum.FindDuplicatesPage Then
                        'reset duplicates page
                        Duplicates.Clear()
                        DuplicatesVisible = False
                    End If

                    'import items
                    NextIsEnabled = _ViewModel.ImportItems.HasItems

                ' Titling and separator settings affect the found duplicates, so changing any of
                ' them clears the results on every page.
                Case NameOf(MediaImporterViewModel.ItemTitling),
                    NameOf(MediaImporterViewModel.Separator1),
                    NameOf(MediaImporterViewModel.Separator2)
                    'reset duplicates page
                    Duplicates.Clear()
                    DuplicatesVisible = False

                ' Status changes need nothing beyond the command refresh above.
                Case NameOf(MediaImporterViewModel.Status)

            End Select
        End Sub

        Private Sub LoadListHelpHyperlink_RequestNavigate(sender As Object, e As System.Windows.Navigation.RequestNavigateEventArgs) Handles LoadListHelpHyperlink.RequestNavigate
            Try
                ' Opens the link's target with the shell; any exception from the launch is caught
                ' and discarded, so the wizard keeps running.
                Process.Start(e.Uri.ToString)
            Catch ex As Exception

            End Try
        End Sub

        Public ReadOnly Property HelpCommand() As DelegateCommand
            Get
                Return _HelpCommand
            End Get
        End Property
        ''' <summary>
        ''' Looks for the help page in a Docs folder beside the entry assembly and opens it with the
        ''' shell's default handler for .html files; a launch failure is discarded.
        ''' </summary>
        Private Sub ShowHelp()
            Const HelpTopicFilename = "Myriad Playout v6 Import Wizard.html"

            Dim docFilePath = Path.Combine(IO.Path.GetDirectoryName(Assembly.GetEntryAssembly.Location),
                                           "Docs",
                                           HelpTopicFilename)

            Try
                Process.Start(docFilePath)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub FilesListView_DragOver(sender As Object, e As DragEventArgs) Handles FilesListView.DragOver
            Dim dObject As DataObject = CType(e.Data, DataObject)
            ' The copy effect is shown only for a drop carrying at least one file path; every
            ' other case falls through to None.
            If dObject IsNot Nothing AndAlso dObject.ContainsFileDropList() Then
                Dim strings As System.Collections.Specialized.StringCollection = dObject.GetFileDropList()
                If strings IsNot Nothing AndAlso strings.Count > 0 Then
                    e.Effects = DragDropEffects.Copy
                    Exit Sub
                End If
            End If

            e.Effects = DragDropEffects.None
        End Sub

        Private Sub _ViewModel_ItemsChanged(sender As Object, e As EventArgs) Handles _ViewModel.ItemsChanged
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)

            ' Unlike the ImportItems property case, which sets NextIsEnabled on any page, this
            ' only updates it while the media files page is current.
            If CurrentPage.PageType = MediaImportWizardPageEnum.ImportMediaFilesPage Then
                NextIsEnabled = ViewModel.ImportItems.HasItems
            End If
        End Sub

    End Class
End Namespace
