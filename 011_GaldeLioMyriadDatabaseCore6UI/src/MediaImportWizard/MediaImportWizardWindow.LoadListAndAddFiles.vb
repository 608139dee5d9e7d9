' These handlers fill the import wizard's list in three ways: from a saved list file, from every
' matching file at the top level of a chosen folder, or from files picked by hand. Each way hands
' its paths to Importer.AddFilesAsync with False as the second argument. Before showing a picker,
' each handler restores the last filter index and directory from the current user's MediaItems
' custom preferences, and writes them back after a successful pick. While loading, each handler
' sets IsBusy and IsLoadingList and keeps a fresh token source in _LoadingListCts, which its
' Finally block disposes and sets to Nothing. A result of zero added items shows a warning, and
' exceptions are reported through ___BRDebug.ReportError rather than rethrown.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard

Namespace MediaImportWizard

Partial Public Class MediaImportWizardWindow
    Inherits Window
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Loads one saved list file. Async Sub means the caller cannot await it or catch its errors,
    ''' so every failure after the picker must be handled in here.
    ''' </summary>
    Private Async Sub LoadListAsync()

        ' The question is asked only when the list already holds items. Cancel aborts the whole
        ' load, No keeps the existing items and appends the loaded ones, and Yes clears them
        ' first.
        If _ViewModel.ImportItems.Any Then
            Dim clearAnswer As MessageBoxResult = MessageBox.Show(Me, My.Resources.DatabaseResources.DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            If clearAnswer = MessageBoxResult.Cancel Then
                Exit Sub
            End If
            If clearAnswer = MessageBoxResult.Yes Then
                ' The clear runs synchronously on the UI thread, so the wait cursor and IsBusy
                ' cover only the duration of Clear.
                Using clearWaitCursor As New WaitCursor(Me)
                    IsBusy = True
                    _ViewModel.ImportItems.Clear()
                    IsBusy = False
                End Using
            End If
        End If

        Dim fileDialog As New Microsoft.Win32.OpenFileDialog

        With fileDialog
            ' OpenFileDialog.FilterIndex is 1-based, so the default preference value of 1 selects
            ' the Excel entry.
            .Filter = "Excel Files|*.xls;*.xlsx|Text Files|*.txt|CSV (comma delimited)|*.csv|Tab Separated Values files|*.tsv|All Files|*.*"
            .DefaultExt = "*.txt"
            .FileName = ""
        End With

        If ViewModel.Importer.CurrentUser IsNot Nothing Then
            fileDialog.FilterIndex = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LoadListFilterIndex", 1)
            Dim initialDirectory As String = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastLoadListDirectory", "")
            ' A remembered folder that no longer exists is ignored, so the dialog opens in its own
            ' default location.
            If Directory.Exists(initialDirectory) Then
                fileDialog.InitialDirectory = initialDirectory
            End If
        End If

        ' ShowDialog returns a nullable Boolean, and only True (the user pressed OK) continues.
        If fileDialog.ShowDialog(Me) Then

            If ViewModel.Importer.CurrentUser IsNot Nothing Then
                ' These values are written to the in-memory preferences, so the next load opens
                ' with the same filter and in the folder of the chosen file.
                ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LoadListFilterIndex", 1) = fileDialog.FilterIndex
                ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastLoadListDirectory", "") = Path.GetDirectoryName(fileDialog.FileName)
            End If

            Using waitCursor As New WaitCursor(Me)
                Try
                    IsBusy = True
                    IsLoadingList = True
                    ' The token source stays in the field only while the load runs, and the
                    ' Finally block below clears it.
                    Me._LoadingListCts = New CancellationTokenSource()
                    ' The single chosen file is wrapped in a one-element array to match the
                    ' importer's list parameter.
                    Dim result = Await ViewModel.Importer.AddFilesAsync(New String() {fileDialog.FileName}, False, Me._LoadingListCts.Token)
                    ' The warning appears only for an explicit count of zero. A Nothing result
                    ' shows nothing.
                    If result IsNot Nothing AndAlso result.Result = 0 Then
                        MessageBox.Show(My.Resources.DatabaseResources.NoItemsWereAddedToListToImportText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If
                Catch ex As Exception
                    ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.LoadingListFromValueErrorText, fileDialog.FileName), ex, False)
                Finally
                    IsBusy = False
                    IsLoadingList = False
                    Me._LoadingListCts?.Dispose()
                    Me._LoadingListCts = Nothing
                End Try
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Scans only the top level of a chosen folder (Directory.GetFiles without a search option) for
    ''' audio files and importable list files, then imports them under a progress window.
    ''' </summary>
    Private Async Sub AddFolder()

        Dim initialDirectory As String = ""
        If ViewModel.Importer.CurrentUser IsNot Nothing Then
            initialDirectory = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastAddFolderDirectory", "")
            If Not Directory.Exists(initialDirectory) Then
                ' A stale or missing folder becomes Nothing rather than an invalid path before it
                ' reaches the folder browser.
                initialDirectory = Nothing
            End If
        End If

        Dim selectedFolder As String = BrowseForFolder.ShowDialog(Me, My.Resources.DatabaseResources.SelectFolderToImportFromText, initialDirectory)
        ' A cancelled browse or a path that is not an existing folder fails this test, so nothing
        ' happens.
        If Directory.Exists(selectedFolder) Then

            Using waitCursor As New WaitCursor(Me)

                IsBusy = True

                If ViewModel.Importer.CurrentUser IsNot Nothing Then
                    ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastAddFolderDirectory", "") = selectedFolder
                    ' Unlike LoadListAsync, this method saves the preferences to storage
                    ' immediately.
                    ViewModel.Importer.CurrentUser.Preferences.SavePreferences(True)
                End If

                IsLoadingList = True
                Me._LoadingListCts = New CancellationTokenSource()

                ' The progress object shares the same token source as the import and shows its
                ' cancel option, so a cancel stops both the scan and the later import.
                Dim progress As New ProgressClass(My.Resources.DatabaseResources.SearchingForFilesText) With
                    {
                        .CancellationTokenSource = Me._LoadingListCts
                    }
                progress.ShowCancel = True
                Dim progressWindow As New ProgressBarWindow(progress) With
                    {
                        .Owner = Me
                    }
                progressWindow.Show()

                Try

                    ' get a list of importable files...
                    Dim allowedExt() As String = ViewModel.Importer.AllowedAudioExtensions.Concat(MediaImporter.IMPORTABLE_LIST_EXT).ToArray
                    ' The method normalises each extension to a lowercase suffix. For example,
                    ' "*.MP3" becomes ".mp3", and a value without "*." is only lowercased. The
                    ' loop below can then match names with a case-insensitive EndsWith.
                    allowedExt = allowedExt.Select(Function(ext) If(ext.StartsWith("*."), ext.Substring(1).ToLowerInvariant, ext.ToLowerInvariant)).ToArray
                    Dim importFileList As New List(Of String)
                    Await Task.Run(Sub()
                                       ' The folder is enumerated on a worker thread so the
                                       ' progress window stays responsive. The caption shows how
                                       ' many matching files have been found so far.
                                       For Each file As String In Directory.GetFiles(selectedFolder)

                                           progress.CurrentActionCaption = My.Resources.DatabaseResources.SearchingForFilesText & " (" & importFileList.Count & ")"
                                           ' Cancellation is checked before each file is tested,
                                           ' so a cancel leaves a partial list that the check
                                           ' after the loop discards.
                                           If Me._LoadingListCts?.Token.IsCancellationRequested = True Then
                                               Exit For
                                           End If
                                           ' look for something like ImportList.tsv...
                                           If allowedExt.Any(Function(ext) file.ToLowerInvariant.EndsWith(ext)) Then

                                               importFileList.Add(file)

                                           End If

                                       Next
                                   End Sub)

                    ' For the import phase, the progress window is switched to the importer's own
                    ' progress object.
                    progressWindow.Progress = ViewModel.Importer.ReadSourceFilesProgress

                    progress = Nothing

                    ' If the scan was cancelled, no import is attempted. Exit Sub still runs the
                    ' Finally block, which resets the flags and disposes the token source.
                    If Me._LoadingListCts IsNot Nothing AndAlso Me._LoadingListCts.Token.IsCancellationRequested Then
                        progressWindow.Close()
                        Exit Sub
                    End If

                    Dim result = Await ViewModel.Importer.AddFilesAsync(importFileList, False, Me._LoadingListCts.Token)
                    If result IsNot Nothing AndAlso result.Result = 0 Then
                        MessageBox.Show(My.Resources.DatabaseResources.NoItemsWereAddedToListToImportText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If

                Catch ex As Exception
                    ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFilesFromValueErrorText, selectedFolder), ex, False)
                Finally
                    ' The window is closed on every path, including errors. The cancel branch
                    ' above has already closed it once.
                    progressWindow.Close()
                    IsBusy = False
                    IsLoadingList = False
                    Me._LoadingListCts?.Dispose()
                    Me._LoadingListCts = Nothing
                End Try

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Lets the user multi-select audio, transport and list files in one picker and adds them all
    ''' in a single importer call.
    ''' </summary>
    Private Async Sub AddFilesAsync()

        Dim fileDialog As New Microsoft.Win32.OpenFileDialog

        With fileDialog
            ' Each filter pair ends with "|" so the next segment appends as a new
            ' description/pattern pair. The last entry, "All Files", has no trailing bar. Index 1
            ' is "All importable files".
            Dim filter As String = "All importable files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.snd;*.zip|"
            filter = filter & "All audio files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.snd;|"
            filter = filter & Multimedia6.MultimediaApi.GetImportFormatFilter(Multimedia6.AudioFormat.FormatTypeEnum.IMPORT_READABLE_CONTAINER, "|")
            filter = filter & "Transport files|*.zip|"
            filter = filter & "CSV files|*.csv|"
            filter = filter & "TSV files|*.tsv|"
            filter = filter & "Excel files|*.xls;*.xlsx|"
            filter = filter & "All Files|*.*"
            .Filter = filter
            .FilterIndex = 1
            .CheckFileExists = True
            .CheckPathExists = True
            .Multiselect = True
            .Title = My.Resources.DatabaseResources.SelectFileToImportText
        End With

        Try

            If ViewModel.Importer.CurrentUser IsNot Nothing Then
                fileDialog.FilterIndex = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.AddFileFilterIndex", 1)
                Dim initialDirectory As String = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastAddFileDirectory", "")
                If Directory.Exists(initialDirectory) Then
                    fileDialog.InitialDirectory = initialDirectory
                End If
            End If

            If fileDialog.ShowDialog() Then

                If ViewModel.Importer.CurrentUser IsNot Nothing Then
                    With ViewModel.Importer.CurrentUser.Preferences
                        .MediaItems.CustomPreference("ImportWizard.AddFileFilterIndex", 1) = fileDialog.FilterIndex
                        ' With Multiselect on, FileName is the first selected file, so the folder
                        ' of that first file is the one remembered.
                        .MediaItems.CustomPreference("ImportWizard.LastAddFileDirectory", "") = Path.GetDirectoryName(fileDialog.FileName)
                        .SavePreferences(True)
                    End With
                End If

                Dim failedFiles As New List(Of String)
                Dim result As IntegerResult = Nothing

                Using waitCursor As New WaitCursor(Me)

                    Try

                        IsBusy = True
                        IsLoadingList = True
                        ' The token comes from the local variable, so the call does not depend on
                        ' the field keeping its value while the await is pending.
                        Dim cancellationSource As New CancellationTokenSource()
                        Me._LoadingListCts = cancellationSource

                        result = Await ViewModel.Importer.AddFilesAsync(fileDialog.FileNames, False, cancellationSource.Token)

                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFilesFromValueErrorText, Path.GetDirectoryName(fileDialog.FileName)), ex, False)
                    Finally
                        IsBusy = False
                        IsLoadingList = False
                        Me._LoadingListCts?.Dispose()
                        Me._LoadingListCts = Nothing
                    End Try

                End Using

                ' The warning is shown after the Using block ends, so the wait cursor is already
                ' restored when the message box appears.
                If result IsNot Nothing AndAlso result.Result = 0 Then
                    MessageBox.Show(My.Resources.DatabaseResources.NoItemsWereAddedToListToImportText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If

                If failedFiles.Any Then
                    Dim misfiredFiles As String = My.Resources.DatabaseResources.FollowingFilesCouldNotBeAddedColonText & vbLf & vbLf
                    For Each failedFile As String In failedFiles
                        misfiredFiles = misfiredFiles & failedFile & vbLf
                    Next
                    MessageBox.Show(Me, misfiredFiles, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If

            End If

        Catch
            ' Any exception escaping the picker setup or the preference writes resets both stored
            ' values, so the next call starts from the defaults.
            ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastAddFileDirectory", "") = Nothing
            ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.AddFileFilterIndex", 1) = 1
        End Try

    End Sub

End Class

End Namespace
