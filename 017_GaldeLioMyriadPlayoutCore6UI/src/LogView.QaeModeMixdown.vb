' Switches the log view's QAE between automated and manual modes and mixes a selected range of log
' items down to an audio file or a media item. The mode methods each log a metrics event, choose a
' target item sequence from the highlit item, the first visible item or the start of the current
' UTC day, and then run ChangeModeAsync on a background task. Both mixdown methods order the
' selection start and end, read that range from _Log and pass the items to a mixdown helper.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.Common6.Extensions
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.ToolTip
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Telerik.Windows.Controls.RibbonView

Partial Public Class LogView
    Inherits UserControl

    Private Async Sub ToggleQaeModeAsync()

        ' The field is copied to a local, so the whole method keeps working on the same QAE object
        ' even if _Qae is reassigned while the method awaits.
        Dim qae = _Qae
        If qae?.QaeState Is Nothing Then Return

        ' The caller type is worked out from the current stack trace and sent with the display
        ' mode and current mode as metrics properties.
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim d As New Dictionary(Of String, String) From {{"callerType", callerType.ToString()}}
        d.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString())
        d("currentMode") = qae.QaeState.Mode.ToString()
        MetricsWatcher.TrackEvent("ToggleQaeMode", d)

        If qae.QaeState.Mode = DbCoreShared.QaeModeEnum.Automated Then
            Dim targetSequence As LogItemSequence
            ' If nothing is highlit, the property chain throws and the empty Catch leaves
            ' targetSequence as it was, so the SequenceBase = 0 checks below pick a fallback.
            Try
                targetSequence = _VisibleLogViewItems.HighlitItem.LogItem.ItemSequence
            Catch ex As Exception
            End Try
            If targetSequence.SequenceBase = 0 And _VisibleLogViewItems.Count > 0 Then
                Try
                    targetSequence = _VisibleLogViewItems.FirstOrDefault().LogItem.ItemSequence
                Catch ex As Exception
                End Try
            End If
            If targetSequence.SequenceBase = 0 Then
                'Nothing highlit or selected:use midnight this morning - earliest item in right now QAE
                targetSequence = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(DateTime.UtcNow), 0)
            End If
            ' Leaving automated mode can pick an hour far from now; if the user declines the
            ' prompt, the mode stays unchanged.
            If Not qae.PromptIfUserHasSelectedDistantHour(targetSequence) Then Return

            ' Task.Run unwraps the returned task, so the Await ends only when the mode change
            ' itself has finished.
            Await Task.Run(Function() qae.ChangeModeAsync(targetSequence, DbCoreShared.QaeModeEnum.Manual, IQae.ChangeModeReasonEnum.Toggle, True, False, False))
        Else
            ' Returning to automated mode keeps the QAE's current main item sequence rather than
            ' the highlit item.
            Await Task.Run(Function() qae.ChangeModeAsync(qae.QaeState.MainItemSequence, DbCoreShared.QaeModeEnum.Automated, IQae.ChangeModeReasonEnum.Toggle, True, False, False))
        End If
    End Sub
    Private Async Sub ChangeQaeModeAsync(newMode As DbCoreShared.QaeModeEnum?)

        If _Qae?.QaeState Is Nothing Then Return

        If Not newMode.HasValue Then
            ' A missing mode is replaced by the fixed value 255 before it is logged and passed to
            ' ChangeModeAsync.
            newMode = 255
        End If

        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim d As New Dictionary(Of String, String) From {{"callerType", callerType.ToString()}}
        d.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString())
        d.Add("newMode", newMode.ToString())
        MetricsWatcher.TrackEvent("ChangeQaeMode", d)

        'target item sequence for sticklog and Auto
        Dim targetSequence As LogItemSequence
        Try
            ' Outside automated mode the current main item is the target; in automated mode the
            ' highlit item is.
            If _Qae.QaeState.Mode <> DbCoreShared.QaeModeEnum.Automated Then
                targetSequence = _Qae.QaeState.MainItemSequence
            Else
                targetSequence = _VisibleLogViewItems.HighlitItem.LogItem.ItemSequence
            End If
            ' When the chosen sequence has no reference, the first active QAE item whose log item
            ' has a positive reference is used instead.
            If targetSequence.Reference = 0 AndAlso _Qae.ActiveItems.QaeItems.Count > 0 Then
                targetSequence = (From q In _Qae.ActiveItems.QaeItems Where q.LogItem IsNot Nothing AndAlso q.LogItem.Reference > 0 Select q.LogItem.ItemSequence).FirstOrDefault
            End If
        Catch ex As Exception
        End Try

        ' Fallbacks run in order: first visible item, then the start of the current UTC day with
        ' index 0.
        If targetSequence.SequenceBase = 0 And _VisibleLogViewItems IsNot Nothing AndAlso _VisibleLogViewItems.Count > 0 Then
            'Nothing highlit or selected and no current active item reference: get earliest sequence in right now QAE
            Try
                targetSequence = _VisibleLogViewItems.FirstOrDefault().LogItem.ItemSequence
            Catch ex As Exception
            End Try
        End If
        If targetSequence.SequenceBase = 0 Then
            'Nothing highlit or selected:use midnight this morning - earliest item in right now QAE
            targetSequence = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(DateTime.UtcNow), 0)
        End If

        'stick log or manual: need to make sure not selected an hour already on air
        If newMode.Value <> DbCoreShared.QaeModeEnum.Automated AndAlso
            _Qae.QaeState.Mode = DbCoreShared.QaeModeEnum.Automated Then
            ' When the user declines, the three mode buttons are set back to match the unchanged
            ' mode, undoing the checked state the click left on them.
            If Not _Qae.PromptIfUserHasSelectedDistantHour(targetSequence) Then
                QaeToggleButton.IsChecked = (_Qae.QaeState.Mode = DbCoreShared.QaeModeEnum.Automated)
                QaeLiveButton.IsChecked = (_Qae.QaeState.Mode = DbCoreShared.QaeModeEnum.Manual)
                QaeAutoFadeButton.IsChecked = (_Qae.QaeState.Mode = DbCoreShared.QaeModeEnum.ManualAutoFade)
                Return
            End If
        End If

        ' The button-chosen mode is applied with the reason Buttons, in contrast to Toggle in
        ' ToggleQaeModeAsync.
        Await Task.Run(Function() _Qae.ChangeModeAsync(targetSequence, newMode.Value, IQae.ChangeModeReasonEnum.Buttons, True, False, False))

    End Sub

    Private Async Sub ExecuteMixdownSelection()

        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim d As New Dictionary(Of String, String) From {{"callerType", callerType.ToString()}}
        d.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString())
        MetricsWatcher.TrackEvent("MixdownSelection", d)

        Dim audioFormat As New AudioFormat
        ' Lossless, PCM and lossy sections are offered with WAV preselected; cancelling the
        ' chooser ends the export.
        If Not MultimediaUIMethods.ShowFormatChooser(audioFormat, AudioFormat.FormatTypeEnum.Wav, AudioFormat.FormatChooserSectionEnum.LoseLessSection Or AudioFormat.FormatChooserSectionEnum.PcmSection Or AudioFormat.FormatChooserSectionEnum.LossySection) Then Return

        Dim s As LogItemSequence = SelectionStartItemSequence
        Dim e As LogItemSequence = SelectionEndItemSequence

        'user's selection may be in reverse order: check and fix this
        If s.IsAfter(e) Then
            s = SelectionEndItemSequence
            e = SelectionStartItemSequence
        End If

        Dim targetFileName As String = ""
        Dim readItemsForMixer As LogItems = _Log.ReadItems(s, e, 65535, "", False)

        ' The helper gets an empty file name and returns the name it wrote to.
        targetFileName = Await MixdownLogItemsToFileAsync(readItemsForMixer, targetFileName, audioFormat)
        ' VB compares Nothing as an empty string, so this is true only for a non-empty returned
        ' name.
        If targetFileName > "" Then
            ' The prompt appears only when the user's preference is explicitly True; a missing
            ' user or preference skips it.
            If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True Then
                If MessageBox.Show(String.Format(PlayoutStringResources.SelectedLogItemsHaveBeenMixedTo0112Text, targetFileName, vbCrLf, PlayoutStringResources.DoYouWantToSeeInExplorerQuestionText),
                      GetApplicationTitle(),
                      MessageBoxButton.YesNo,
                      MessageBoxImage.Question,
                      MessageBoxResult.No) = MessageBoxResult.Yes Then
                    Try
                        ' Explorer opens with the exported file selected; the path is quoted so
                        ' spaces survive, and a launch failure is ignored.
                        Process.Start("explorer.exe", "/select,""" & targetFileName & """")
                    Catch ex As Exception
                    End Try
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike the file export, this path logs no metrics and shows no format chooser before mixing
    ''' the ordered selection into a media item.
    ''' </summary>
    Private Async Sub ExecuteMixdownSelectionToMediaItem()

        Dim s As LogItemSequence = SelectionStartItemSequence
        Dim e As LogItemSequence = SelectionEndItemSequence

        'user's selection may be in reverse order: check and fix this
        If s.IsAfter(e) Then
            s = SelectionEndItemSequence
            e = SelectionStartItemSequence
        End If

        Dim readItemsForMixer As LogItems = _Log.ReadItems(s, e, 65535, "", False)
        Await MixdownToMediaItemAsync(readItemsForMixer)

    End Sub

End Class
