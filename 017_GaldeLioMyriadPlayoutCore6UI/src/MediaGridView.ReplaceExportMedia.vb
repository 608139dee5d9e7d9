' Three handlers act on the item selected in the grid: one mixes the pad media list down into it,
' one replaces its audio with a file the user picks, and one exports it as a zip transport file.
' Each records a metrics event first. Each quietly returns when the database, list or selection it
' needs is missing, then asks for confirmation or a target. When AppCallback is set, a docked
' progress bar is shown while the database media layer does the work and is released afterwards.
' Replace and export run their database call through Task.Run, and their dialogs stay on the
' calling thread.
Imports System.IO
Imports System.Security
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports ___BRDebug = GaldeLio.Common6.___BRDebug
Imports ___BRGeneral = GaldeLio.Common6.___BRGeneral

Partial Public Class MediaGridView
    Inherits System.Windows.Controls.UserControl

#Region "Overrides"

    ''' <summary>
    ''' Mixes the current pad media list down into the selected item's media id, replacing what it
    ''' holds once the user agrees.
    ''' </summary>
    Private Async Sub ExecuteImportPadMixdown()
        Const method As String = NameOf(ExecuteImportPadMixdown)
        ' The callerType tag is worked out from the current call stack, so the event records which
        ' path invoked the command.
        MetricsWatcher.TrackEvent("ImportPadMixDown", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}}, Nothing)

        If _MyriadDatabase Is Nothing OrElse _PadMediaList Is Nothing Then
            Exit Sub
        End If

        Dim selectedMediaItem As MediaItemViewModel = _AllViewModelItems.SelectedItem
        If selectedMediaItem Is Nothing Then
            Exit Sub
        End If
        ' The overwrite question is asked only when the item already has playable content. It
        ' defaults to No, and any answer other than No continues.
        If selectedMediaItem.HasPlayableContent Then
            Select Case MessageBox.Show(String.Format(
                                            PlayoutStringResources.ThereAlreadySomethingInItem01AreYouSureWantToOverwriteItQuestionText,
                                            selectedMediaItem.MediaId, selectedMediaItem.ItemTitle), ___BRGeneral.GetApplicationTitle(),
                                            MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
                Case MessageBoxResult.No
                    Exit Sub
            End Select
        End If
        ' The media list built from _PadMediaList is disposed by the Using block once the import
        ' has been awaited.
        Using padMediaListCopy As New MediaList(_PadMediaList, False)
            Dim toAudioFormat As AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat
            If toAudioFormat.FormatType = AudioFormat.FormatTypeEnum.RawAudio Then
                'Check raw audio length to avoid overflowing 2 gig bytes (32 bit signed integer).
                Dim length As TimeSpan = TimeSpan.FromSeconds(Int32.MaxValue / toAudioFormat.BytesPerSecond)
                ' The limit divides Int32.MaxValue by the format's bytes per second as a floating
                ' value. For example, at 176,400 bytes per second it is about 12,174 seconds,
                ' roughly 3 h 23 min, so a longer pad list is refused.
                If padMediaListCopy.TotalLength > length Then
                    ' The message is shown through the dispatcher and awaited. OK is its only
                    ' button, so there is nothing to branch on, and the import is then skipped.
                    Await Dispatcher.InvokeAsync(Sub()
                                                     'Do updates to GUI in here (it isn't updated until the invoke has completed).
                                                     Select Case MessageBox.Show(String.Format(EditStringResources.ReducingTheLengthOfYourMediaItemText,
                                                                                               length.ToString(), vbCrLf), ___BRGeneral.GetApplicationTitle,
                                                                                               MessageBoxButton.OK, MessageBoxImage.Question, MessageBoxResult.OK)
                                                         Case MessageBoxResult.OK
                                                     End Select
                                                 End Sub)
                    Exit Sub
                End If
            End If
            toAudioFormat = Nothing

            Dim prog As ProgressClass = Nothing
            ' Without AppCallback, prog stays Nothing and the import receives no progress object.
            If AppCallback IsNot Nothing Then
                prog = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.ProgressBar)
                prog.MultiLineCaption = PlayoutStringResources.ImportingPadMixdownEllipsisText
                AppCallback.DisplayDockedProgressBar(Me, prog)
            End If
            ' The item count goes into the title override, so a five-item pad list gets the
            ' resource text formatted with 5. The hook mode comes from the same list.
            Dim importParams As New MyriadMedia.ImportMediaListParams With {
                .Progress = prog,
                .Items = padMediaListCopy,
                .HookMode = padMediaListCopy.HookMode,
                .ItemTitleOverride = String.Format(PlayoutStringResources.PadMixdown0ItemsText, .Items.Items.Count)
            }
            Await _MyriadDatabase.Media.ImportMediaListMixDownAsync(selectedMediaItem.MediaId, importParams)
            ' The bar is released only after the awaited import returns normally.
            If AppCallback IsNot Nothing Then
                AppCallback.ReleaseDockedProgressBar(Me, prog)
                prog = Nothing
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Replaces the audio of the selected item with a single file chosen by the user and reports
    ''' the outcome in a message box.
    ''' </summary>
    Private Async Sub ReplaceMediaAsync()
        Const method As String = NameOf(ReplaceMediaAsync)
        MetricsWatcher.TrackEvent("ImportFile", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}}, Nothing)
        ' This loop runs once because of the unconditional Exit Do at its end, so each Exit Do
        ' works as an early return. An Exit Do inside the Try still runs the Finally block.
        Do
            If _AllViewModelItems Is Nothing OrElse _AllViewModelItems.Count = 0 Then
                Exit Do
            End If
            Dim selectedMediaItemView As MediaItemViewModel = _AllViewModelItems.SelectedItem
            If selectedMediaItemView Is Nothing Then
                Exit Do
            End If
            ' A Nothing result from the prompt, or a blank first name, is treated as cancelling.
            Dim newFilename As String = DbCoreUIShared.PromptForMediaToImport(CurrentUser, False, False, Nothing)?.FirstOrDefault()
            If String.IsNullOrWhiteSpace(newFilename) Then
                Exit Do
            End If

            Dim prog As ProgressClass = Nothing
            Try
                ' The item is read again from the database by id instead of being taken from the
                ' view model. If nothing comes back, the handler stops without asking anything.
                Dim selectedMediaItem As MediaItem = _MyriadDatabase.Media.ReadItem(selectedMediaItemView.MediaId, False)
                If selectedMediaItem Is Nothing Then
                    Exit Do
                End If

                ' The default button is No, and only No cancels.
                Select Case MessageBox.Show(
                        String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToReplaceAudioFor0WithAudioFrom1QuestionText, selectedMediaItem.ToString(), newFilename),
                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)

                    Case MessageBoxResult.No
                        Exit Do
                End Select

                If AppCallback IsNot Nothing Then
                    prog = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.ProgressBar)
                    prog.MultiLineCaption = PlayoutStringResources.ReplacingEllipsisText
                    AppCallback.DisplayDockedProgressBar(Me, prog)
                End If
                Dim importFileParams As New MyriadMedia.ImportMediaFileParams()
                ' Information reading is always requested. AutoTop is added with Or only when the
                ' database's ImportAudioAutoTop setting is on.
                importFileParams.Flags = MyriadMedia.ImportMediaFileParams.ImportFlags.ReadInformation
                If _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
                    importFileParams.Flags = importFileParams.Flags Or GaldeLio.MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams.ImportFlags.AutoTop
                End If
                importFileParams.Progress = prog
                ' Task.Run unwraps the task returned by the async lambda, so the await yields the
                ' BooleanResult after the replacement has finished.
                Dim replaceResult As BooleanResult = Await Task.Run(Function() _MyriadDatabase.Media.ReplaceMediaItemAudioAsync(selectedMediaItem, newFilename, importFileParams, True, False, False))
                Await Task.Delay(50)
                ' The bar is released before the result dialog appears, and prog is cleared so the
                ' Finally block does not release it a second time.
                If prog IsNot Nothing AndAlso AppCallback IsNot Nothing Then
                    AppCallback.ReleaseDockedProgressBar(Me, prog)
                    prog = Nothing
                End If
                If replaceResult IsNot Nothing AndAlso replaceResult.Result Then
                    MessageBox.Show(PlayoutStringResources.AudioForMediaItemWasSuccessfullyReplacedText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                ElseIf replaceResult?.FailOrExceptionMessage > String.Empty Then
                    MessageBox.Show($"{replaceResult.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If
            Catch ex As Exception
                ' Errors are reported under the replacing caption, and the Finally block still
                ' removes any bar that is still shown.
                ___BRDebug.ReportError(PlayoutStringResources.ReplacingMediaItemText, ex, False, True)
            Finally
                If prog IsNot Nothing AndAlso AppCallback IsNot Nothing Then
                    AppCallback.ReleaseDockedProgressBar(Me, prog)
                    prog = Nothing
                End If
            End Try
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Exports the selected item as a zip transport file to a path chosen in a save dialog, then
    ''' offers to show the file in Explorer.
    ''' </summary>
    Private Async Sub ExportTransportFileAsync()
        Const method As String = NameOf(ExportTransportFileAsync)
        MetricsWatcher.TrackEvent("ExportTransportFile", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}}, Nothing)
        Do
            If _MyriadDatabase Is Nothing OrElse _AllViewModelItems Is Nothing OrElse _AllViewModelItems.Count = 0 Then
                Exit Do
            End If
            Dim selectedMediaItemView As MediaItemViewModel = _AllViewModelItems.SelectedItem
            ' Items whose content status is NoContent are skipped before any dialog is shown.
            If selectedMediaItemView Is Nothing OrElse selectedMediaItemView.ContentStatus = MediaItemViewModel.ContentStatusEnum.NoContent Then
                Exit Do
            End If

            Dim saveFileDialog As New Microsoft.Win32.SaveFileDialog
            With saveFileDialog
                .Filter = "Transport zip Files|*.zip"
                ' The suggested name comes from the database's export title rule for this item,
                ' with ".zip" appended.
                Dim filename As String = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(selectedMediaItemView.MediaItem, "")
                .FileName = $"{filename}.zip"
                .DefaultExt = "zip"
                .FilterIndex = 0
                .Title = PlayoutStringResources.ExportATransportFileText
                .OverwritePrompt = True
                .CheckPathExists = True
                Try
                    ' The dialog is owned by the window that hosts this control, and a False
                    ' result means the user cancelled.
                    If Not .ShowDialog(Window.GetWindow(Me)) Then
                        'User cancelled.
                        Exit Do
                    End If
                Catch ex As Exception
                    ___BRDebug.ReportError(PlayoutStringResources.DisplayingSaveAsDialogToExportTransportFileToErrorText, ex, False)
                    Exit Do
                End Try
                Try
                    ' The user has already agreed to overwrite through OverwritePrompt, so any
                    ' existing file is removed first. A failed delete is ignored and the export
                    ' still goes ahead.
                    If File.Exists(.FileName) Then
                        File.Delete(.FileName)
                    End If
                Catch ex As Exception
                End Try
            End With

            Dim prog As ProgressClass = Nothing
            If AppCallback IsNot Nothing Then
                prog = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.ProgressBar)
                prog.MultiLineCaption = PlayoutStringResources.ExportingEllipsisText
                AppCallback.DisplayDockedProgressBar(Me, prog)
            End If
            ' A specific audio format is passed only when UseExportTransportFileFormat is on;
            ' otherwise AudioFormat is left as Nothing.
            Dim exportParams As New MyriadMedia.ExportTransportFileParams With {
                .AudioFormat = If(_MyriadDatabase.DatabaseSettings.Media.UseExportTransportFileFormat, _MyriadDatabase.DatabaseSettings.Media.ExportTransportFileAudioFormat, Nothing),
                .Progress = prog}
            ' The export runs on the thread pool and reads the path chosen in the dialog.
            Dim wasSuccessful As Boolean = Await Task.Run(Function()
                                                              Return _MyriadDatabase.Media.ExportTransportFile(selectedMediaItemView.MediaId, saveFileDialog.FileName, exportParams)
                                                          End Function)
            ' A half-second pause comes before the bar is released.
            Await Task.Delay(500)
            If AppCallback IsNot Nothing Then
                AppCallback.ReleaseDockedProgressBar(Me, prog)
                prog = Nothing
            End If

            If wasSuccessful Then
                ' Any Nothing along the user preference chain gives Nothing, which If treats as
                ' False, so no prompt is shown.
                If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport Then
                    Select Case MessageBox.Show(String.Format(PlayoutStringResources.YourItemHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText, saveFileDialog.FileName, vbCrLf),
                            ___BRGeneral.GetApplicationTitle,
                            MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
                        Case MessageBoxResult.Yes
                            Try
                                ' The path is wrapped in quotes after "/select," so a path with
                                ' spaces stays one argument. A failure to start Explorer is
                                ' ignored.
                                Process.Start("explorer.exe", "/select,""" & saveFileDialog.FileName & """")
                            Catch ex As Exception
                            End Try
                        Case MessageBoxResult.No
                    End Select
                End If
            End If
            Exit Do
        Loop
    End Sub

#End Region 'Overrides

End Class
