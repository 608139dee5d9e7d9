' Routes each audio-editor command from the smooth-edit window to the embedded editor control.
' Most inline cases follow the same sequence: mark the audio edited, flag the editor as busy, show
' a progress message, run one or more editor transforms on the current selection, then clear the
' busy flag. Parameterised effects first read the user's last-used values from SmoothEdit custom
' preferences and clamp them. A SmoothEditTransformWindow dialog then confirms or changes the
' values, and they are written back only when the dialog returns True. RMS normalisation works
' differently: it copies the whole file on disk through a normalising copier, replaces the
' original, rescans and reopens the item. After the Select ends normally, a button refresh is
' queued on the dispatcher.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.FileHandling
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MimeTypeMediaHelper
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.Smx6
Imports GongSolutions.Wpf.DragDrop
Imports Microsoft.Web.WebView2.Wpf
Imports System.IO
Imports System.Text.Json
Imports System.Windows
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls
Imports LanviVia
Imports System.Windows.Interop

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Declared Async Sub so the RMS path can await saving, closing players and reopening media;
    ''' callers cannot await it, and control returns to them at the first Await that has not yet
    ''' completed. Every Exit Sub below leaves before the final UpdateButtons dispatch, while Exit
    ''' Select still reaches it.
    ''' </summary>
    Private Async Sub ProcessAudioEditorAction(action As SmoothEditAudioEditorActionEnum?)

        ' A Nothing action is ignored completely, with no metrics event and no stop of the editor.
        If action Is Nothing Then Exit Sub

        ' The event is logged before any dialog or check, so actions later cancelled or rejected
        ' are still counted under their enum name.
        MetricsWatcher.TrackEvent("AudioEditorAction",
                                  New Dictionary(Of String, String) From {
                                    {"Action", action.Value.ToString}
                                    },
                                  Nothing
                                  )
        ' Captured before the editor is stopped or any edit runs, so the silence and noise cases
        ' decide on zooming from the position as it stood when the command arrived; True when
        ' TotalSamples is 0 or 1.
        Dim isCursor As Boolean = (_AxEditor.Editor.Position.TotalSamples <= 1)

        ' Only an editor holding audio is stopped; an Empty editor is left as it is.
        If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Empty Then
            _AxEditor.Stop()
        End If
        ' One-line cases hand off to other methods of this class; the inline cases below do their
        ' own SetAudioEdited, SetEditorDoingAction and ClearEditorDoingAction calls around the
        ' editor work.
        Select Case action
            Case SmoothEditAudioEditorActionEnum.SelectAll
                AudioSelectAll()

            Case SmoothEditAudioEditorActionEnum.AudioUndo
                AudioUndo()

            Case SmoothEditAudioEditorActionEnum.AudioRedo
                AudioRedo()

            Case SmoothEditAudioEditorActionEnum.AudioCut
                AudioCut()

            Case SmoothEditAudioEditorActionEnum.AudioCopy
                AudioCopy()

            Case SmoothEditAudioEditorActionEnum.AudioCopyToClip
                ' Unlike the paste-from-clipboard case, this path sets neither the edited flag nor
                ' the busy flag around the clipboard copy.
                DisplayProgressBar(PlayoutStringResources.CopyToClipText)
                _AxEditor.Editor.CopyToClipboard()

            Case SmoothEditAudioEditorActionEnum.AudioExportSectionToFile
                ExportSectionToAudioFile("")

            Case SmoothEditAudioEditorActionEnum.AudioExportSectionToNewLibraryItem
                ExportSectionToMediaItem()

            Case SmoothEditAudioEditorActionEnum.AudioPaste
                AudioPaste()

            Case SmoothEditAudioEditorActionEnum.AudioPasteFromClip
                SetAudioEdited()
                With _AxEditor.Editor
                    SetEditorDoingAction()
                    SetAudioEdited()
                    DisplayProgressBar(PlayoutStringResources.PastingEllipsisText)
                    ' The paste sits inside one BeginOperations/EndOperations pair, and
                    ' UpdateMarkers runs only after EndOperations so the markers are refreshed
                    ' against the pasted audio.
                    .BeginOperations()
                    .PasteFromClipboard()
                    .EndOperations()
                    UpdateMarkers()
                    ' This case hides the progress bar itself before the busy flag is cleared;
                    ' most other inline cases only call DisplayProgressBar.
                    HideProgressBar()
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioMixPaste
                AudioMixPaste()

            Case SmoothEditAudioEditorActionEnum.AudioInsertFile
                ' False inserts at the current position and True (next case) inserts before it;
                ' the empty string takes the place that the library case fills with a media
                ' location.
                AudioInsertFile(False, "")

            Case SmoothEditAudioEditorActionEnum.AudioInsertFileBefore
                AudioInsertFile(True, "")

            Case SmoothEditAudioEditorActionEnum.AudioExportSectionToPad
                ExportSectionToPad()

            Case SmoothEditAudioEditorActionEnum.AudioInsertPad
                AudioInsertPadAsync(False)

            Case SmoothEditAudioEditorActionEnum.AudioInsertPadBefore
                AudioInsertPadAsync(True)

            ' Both library-insert actions share this branch, and the Before variant is told apart
            ' later by comparing action.
            Case SmoothEditAudioEditorActionEnum.AudioInsertLibraryItem, SmoothEditAudioEditorActionEnum.AudioInsertLibraryItemBefore

                ' The browser is limited to audio content and opens at the user's last browsed
                ' media id.
                Dim MediaItem As MediaItem = DbCoreUIShared.BrowseForMediaItem(_MyriadDatabase, _StationId, CurrentUser, Me, _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId, MediaContentTypesEnum.Audio)
                ' Cancelling the browser ends the whole Sub, so no button refresh is queued.
                If MediaItem Is Nothing Then Exit Sub

                ' The browsed id is remembered even when the item is rejected by the checks just
                ' below.
                _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = MediaItem.MediaId

                ' Items with no length or with non-audio content are dropped without any message.
                If MediaItem.HasLength = False Then Exit Sub
                If MediaItem.ContentType <> MediaContentTypesEnum.Audio Then Exit Sub
                ' The comparison is True only for AudioInsertLibraryItemBefore;
                ' AudioInsertLibraryItem passes False and inserts at the position.
                AudioInsertFile((action = SmoothEditAudioEditorActionEnum.AudioInsertLibraryItemBefore), MediaItem.MediaLocation)

            Case SmoothEditAudioEditorActionEnum.AudioTrimToSelection
                AudioTrimToSelection()

            Case SmoothEditAudioEditorActionEnum.AudioDeleteSelection
                AudioDeleteSelection()

            Case SmoothEditAudioEditorActionEnum.AudioErase
                ' Erase runs Transform.Silence directly, without the CheckFullEditorLimits gate
                ' that the effect cases use.
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.ErasingColonText)
                _AxEditor.Editor.Transform.Silence()
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioInsertSilence
                ' 1.5 seconds is the default used when there is no current user or no stored
                ' preference.
                Dim InsertSilenceDurationSetting As Single = 1.5F
                If _CurrentUser IsNot Nothing Then
                    InsertSilenceDurationSetting = _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertSilenceDuration", InsertSilenceDurationSetting)
                End If
                ' The stored value is clamped to the same 0.001 to 1500 bounds that the typed
                ' entry is checked against, so the prompt never opens with an out-of-range
                ' default.
                InsertSilenceDurationSetting = InsertSilenceDurationSetting.ToRange(0.001F, 1500.0F)
                Dim InsertSecondsText As String = ""
                If Not GoodInputbox.Show(PlayoutStringResources.HowManySecondsOfSilenceToInsertPromptText,
                                         InsertSecondsText,
                                         InsertSilenceDurationSetting.ToString, PlayoutStringResources.InsertSilenceText,
                                         New GoodInputBoxParams With {.ValidChars = GoodInputBoxParams.ValidCharsEnum.NumbersOnly}) Then
                    Exit Sub
                End If
                ' Val reads only the leading numeric part of the text, so "2.5s" gives 2.5, while
                ' an empty or non-numeric entry gives 0 and fails the range check below.
                InsertSilenceDurationSetting = Val(InsertSecondsText)
                If Not InsertSilenceDurationSetting.IsInRange(0.001F, 1500.0F) Then
                    MessageBox.Show(PlayoutStringResources.MustEnterDurationFrom0001To1500SecondsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
                If _CurrentUser IsNot Nothing Then
                    ' The duration is saved only after it passes validation, so a rejected entry
                    ' never becomes the next default.
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertSilenceDuration", 1.5F) = InsertSilenceDurationSetting
                End If
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.InsertingSilenceEllipsisText)
                ' Seconds become whole milliseconds: 1.5 gives 1500, and the minimum 0.001 gives
                ' 1.
                _AxEditor.Editor.Transform.InsertSilence(CInt(InsertSilenceDurationSetting * 1000))
                ' The view zooms to the new selection only when the command started from a cursor
                ' rather than a selection.
                If isCursor Then ZoomExecute(SmoothEditZoomModeEnum.ZoomSelection)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioInsertNoise
                ' Noise uses the same prompt, Val parsing and 0.001 to 1500 second validation as
                ' silence, under its own InsertNoiseDuration key.
                Dim InsertNoiseDurationSetting As Single = 1.5F
                If _CurrentUser IsNot Nothing Then
                    InsertNoiseDurationSetting = _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertNoiseDuration", InsertNoiseDurationSetting)
                End If
                InsertNoiseDurationSetting = InsertNoiseDurationSetting.ToRange(0.001F, 1500.0F)
                Dim InsertNoiseDuration As String = ""
                If Not GoodInputbox.Show(PlayoutStringResources.HowManySecondsOfNoiseDoYouWantToInsertPromptText,
                                         InsertNoiseDuration,
                                         InsertNoiseDurationSetting.ToString, PlayoutStringResources.InsertNoiseText,
                                         New GoodInputBoxParams With {.ValidChars = GoodInputBoxParams.ValidCharsEnum.NumbersOnly}) Then
                    Exit Sub
                End If
                InsertNoiseDurationSetting = Val(InsertNoiseDuration)
                If Not InsertNoiseDurationSetting.IsInRange(0.001F, 1500.0F) Then
                    MessageBox.Show(PlayoutStringResources.MustEnterDurationFrom0001To1500SecondsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertNoiseDuration", 1.5F) = InsertNoiseDurationSetting
                End If
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.InsertingNoiseEllipsisText)
                With _AxEditor.Editor
                    ' Noise is built in two steps inside one BeginOperations/EndOperations pair:
                    ' silence of the requested length is inserted first, then AddNoise runs over
                    ' it, with the progress text switched between the steps.
                    .BeginOperations()
                    .Transform.InsertSilence(CInt(InsertNoiseDurationSetting * 1000))
                    DisplayProgressBar(PlayoutStringResources.WhiteNoiseEllipsisText)
                    .Transform.AddNoise(0, 1)
                    .EndOperations()
                    If isCursor Then ZoomExecute(SmoothEditZoomModeEnum.ZoomSelection)
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.Reverse
                ' Reverse and every effect case after it call CheckFullEditorLimits first, except
                ' FadeIn, FadeOut and RMSNormalise; a False result ends the Sub before any dialog
                ' opens.
                If CheckFullEditorLimits() = False Then Exit Sub
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.ReversingEllipsisText)
                With _AxEditor.Editor
                    .Transform.Reverse()
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.Amplify
                If CheckFullEditorLimits() = False Then Exit Sub
                ' Amplify starts from 1 dB, replaced by the stored preference clamped to -99 to
                ' 99; whatever value the variable holds after the dialog returns is both stored
                ' and applied.
                Dim AmplifyByDecibels As Double = 1
                If _CurrentUser IsNot Nothing Then
                    AmplifyByDecibels = _CurrentUser.Preferences.SmoothEdit.CustomPreference("AmplifydB", 1).ToRange(-99, 99)
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Amplify(AmplifyByDecibels) Then
                    If _CurrentUser IsNot Nothing Then
                        ' The preference keeps whole decibels only: CInt rounds 2.5 to 2 and 3.5
                        ' to 4, while the Amplify call below uses the unrounded value.
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("AmplifydB", 1) = CInt(AmplifyByDecibels)
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(String.Format(PlayoutStringResources.AmplifyingByValueDecibelsEllipsisText, AmplifyByDecibels.ToString))
                    With _AxEditor.Editor.Transform
                        ' SmoothEnabled is turned off only for this one Amplify call and turned
                        ' back on right after, as the fade and duck cases also do.
                        .SmoothEnabled = False
                        .Amplify(CSng(ConvertDecibelsToPercentage(AmplifyByDecibels)))
                        .SmoothEnabled = True
                    End With
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Normalise
                If CheckFullEditorLimits() = False Then Exit Sub
                ' The level is chosen in three steps: -4 dB by default, then the media range's
                ' level if the range uses peak normalisation, then the user's preference clamped
                ' to -99 to 0 whenever a current user exists; the last one present is what the
                ' dialog receives.
                Dim NormaliseDecibels As Double = -4
                Dim _mediaRange As MediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(MediaItem.MediaId)
                If _mediaRange IsNot Nothing Then
                    If _mediaRange.Settings.Normalisation.Mode = NormaliseModeEnum.PeakLevelNormalisation Then
                        NormaliseDecibels = _mediaRange.Settings.Normalisation.LeveldB
                    End If
                End If
                If _CurrentUser IsNot Nothing Then
                    NormaliseDecibels = _CurrentUser.Preferences.SmoothEdit.CustomPreference("NormalisedB", -4).ToRange(-99, 0)
                End If
                ' Starts False; whatever value it holds after the dialog is passed as Normalize's
                ' second argument.
                Dim TopAndTail As Boolean = False
                If (New SmoothEditTransformWindow With {.Owner = Me}).Normalise(NormaliseDecibels, TopAndTail) Then
                    If _CurrentUser IsNot Nothing Then
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("NormalisedB", -4) = CInt(NormaliseDecibels)
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(String.Format(PlayoutStringResources.NormalisingToValueDecibelsEllipsisText, NormaliseDecibels.ToString))
                    _AxEditor.Editor.Transform.Normalize(CSng(ConvertDecibelsToPercentage(NormaliseDecibels)), TopAndTail)
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Vibrato
                If CheckFullEditorLimits() = False Then Exit Sub
                ' Level is clamped to 1 to 100 and frequency to 1 to 99999, and the frequency is
                ' shown in the progress text.
                Dim VibratoLevel As Integer = 100
                Dim VibratoFrequency As Integer = 10
                If _CurrentUser IsNot Nothing Then
                    VibratoLevel = _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoLevel", 100).ToRange(1, 100)
                    VibratoFrequency = _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoFrequency", 10).ToRange(1, 99999)
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Vibrato(VibratoLevel, VibratoFrequency) Then
                    If _CurrentUser IsNot Nothing Then
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoLevel", 100) = VibratoLevel
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoFrequency", 10) = VibratoFrequency
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(String.Format(PlayoutStringResources.ValueHertzVibratoEllipsisText, VibratoFrequency))
                    _AxEditor.Editor.Transform.Vibrato(CSng(VibratoLevel), CSng(VibratoFrequency), 0)
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Compress
                If CheckFullEditorLimits() = False Then Exit Sub
                ' The threshold is clamped to -92 to 0 dB, the percentage to 1 to 100 and the
                ' attack to 1 to 99999 ms; the trailing True passed to Compand is the only
                ' difference from the Expand call below.
                Dim CompressorThresholddB As Double = -6
                Dim CompressorPercent As Integer = 50
                Dim CompressorAttackMs As Integer = 100
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        CompressorThresholddB = .CustomPreference("CompressThresholddB", -6).ToRange(-92, 0)
                        CompressorPercent = .CustomPreference("CompressPercent", 80).ToRange(1, 100)
                        CompressorAttackMs = .CustomPreference("CompressAttackMs", 100).ToRange(1, 99999)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Compand(CompressorThresholddB, CompressorPercent, CompressorAttackMs, True) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            ' The threshold is stored as whole decibels after rounding to one
                            ' place: -6.44 becomes -6.4, then CInt gives -6.
                            .CustomPreference("CompressThresholddB", -6) = CInt(Math.Round(CompressorThresholddB, 1))
                            .CustomPreference("CompressPercent", 80) = CompressorPercent
                            .CustomPreference("CompressAttackMs", 100) = CompressorAttackMs
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.CompressingEllipsisText)
                    ' Arguments are passed to the editor in threshold, percentage, attack order,
                    ' matching the dialog's order.
                    _AxEditor.Editor.Transform.Compressor(CSng(CompressorThresholddB), CSng(CompressorPercent), CSng(CompressorAttackMs))
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Expand
                If CheckFullEditorLimits() = False Then Exit Sub
                ' Expand mirrors Compress with its own preference keys and passes False to
                ' Compand.
                Dim ExpanderThresholddB As Double = -6
                Dim ExpanderPercent As Integer = 50
                Dim ExpanderAttackMs As Integer = 100
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        ExpanderThresholddB = .CustomPreference("ExpandThresholddB", -6).ToRange(-92, 0)
                        ExpanderPercent = .CustomPreference("ExpandPercent", 50).ToRange(1, 100)
                        ExpanderAttackMs = .CustomPreference("ExpandAttackMs", 100).ToRange(1, 99999)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Compand(ExpanderThresholddB, ExpanderPercent, ExpanderAttackMs, False) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            ' Stored with CInt directly, without the one-place rounding used for
                            ' Compress; -6.5 is stored as -6.
                            .CustomPreference("ExpandThresholddB", -6) = CInt(ExpanderThresholddB)
                            .CustomPreference("ExpandPercent", 50) = ExpanderPercent
                            .CustomPreference("ExpandAttackMs", 100) = ExpanderAttackMs
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.ExpandingEllipsisText)
                    _AxEditor.Editor.Transform.Expander(CSng(ExpanderThresholddB), CSng(ExpanderPercent), CSng(ExpanderAttackMs))
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Delay
                If CheckFullEditorLimits() = False Then Exit Sub
                ' Level is clamped to 1 to 100, repeat level to 0 to 100 and delay time to 1 to
                ' 99999 ms.
                Dim DelayLevel As Integer = 60
                Dim DelayRepeatLevel As Integer = 75
                Dim DelayTimeMs As Integer = 50
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        DelayLevel = .CustomPreference("DelayLevel", 60).ToRange(1, 100)
                        DelayRepeatLevel = .CustomPreference("DelayRepeatLevel", 75).ToRange(0, 100)
                        DelayTimeMs = .CustomPreference("DelayTimeMs", 50).ToRange(1, 99999)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Delay(DelayLevel, DelayRepeatLevel, DelayTimeMs) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            .CustomPreference("DelayLevel", 60) = DelayLevel
                            .CustomPreference("DelayRepeatLevel", 75) = DelayRepeatLevel
                            .CustomPreference("DelayTimeMs", 50) = DelayTimeMs
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.DelayingEllipsisText)
                    ' The editor takes the delay time first and then level and repeat level, an
                    ' order different from the dialog's level, repeat, time.
                    _AxEditor.Editor.Transform.Delay(CSng(DelayTimeMs), CSng(DelayLevel), CSng(DelayRepeatLevel))
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Flanger
                If CheckFullEditorLimits() = False Then Exit Sub
                ' All five flanger settings are clamped to 0 to 100.
                Dim FlangerLevel As Integer = 75
                Dim FlangerRepeatLevel As Integer = 50
                Dim FlangerDelayRate As Integer = 5
                Dim FlangerSweepDepth As Integer = 50
                Dim FlangerSweepLevel As Integer = 50
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        FlangerLevel = .CustomPreference("FlangerLevel", 75).ToRange(0, 100)
                        FlangerRepeatLevel = .CustomPreference("FlangerRepeatLevel", 50).ToRange(0, 100)
                        FlangerDelayRate = .CustomPreference("FlangerDelayRate", 5).ToRange(0, 100)
                        FlangerSweepDepth = .CustomPreference("FlangerSweepDepth", 50).ToRange(0, 100)
                        FlangerSweepLevel = .CustomPreference("FlangerSweepLevel", 50).ToRange(0, 100)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Flanger(FlangerLevel, FlangerRepeatLevel, FlangerDelayRate, FlangerSweepDepth, FlangerSweepLevel) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            .CustomPreference("FlangerLevel", 75) = FlangerLevel
                            .CustomPreference("FlangerRepeatLevel", 50) = FlangerRepeatLevel
                            .CustomPreference("FlangerDelayRate", 5) = FlangerDelayRate
                            .CustomPreference("FlangerSweepDepth", 50) = FlangerSweepDepth
                            .CustomPreference("FlangerSweepLevel", 50) = FlangerSweepLevel
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.FlangingEllipsisText)
                    ' The editor takes the delay rate first, then level, repeat level, sweep depth
                    ' and sweep level, with a trailing 0; the dialog takes level first.
                    _AxEditor.Editor.Transform.Flanger(CSng(FlangerDelayRate), CSng(FlangerLevel), CSng(FlangerRepeatLevel), CSng(FlangerSweepDepth), CSng(FlangerSweepLevel), 0)
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Chorus
                If CheckFullEditorLimits() = False Then Exit Sub
                ' Chorus edits its settings through the Flanger dialog, using chorus defaults and
                ' its own Chorus preference keys.
                Dim ChorusLevel As Integer = 60
                Dim ChorusRepeatLevel As Integer = 0
                Dim ChorusDelayRate As Integer = 20
                Dim ChorusSweepDepth As Integer = 50
                Dim ChorusSweepLevel As Integer = 50
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        ChorusLevel = .CustomPreference("ChorusLevel", 60).ToRange(0, 100)
                        ChorusRepeatLevel = .CustomPreference("ChorusRepeatLevel", 0).ToRange(0, 100)
                        ChorusDelayRate = .CustomPreference("ChorusDelayRate", 20).ToRange(0, 100)
                        ChorusSweepDepth = .CustomPreference("ChorusSweepDepth", 50).ToRange(0, 100)
                        ChorusSweepLevel = .CustomPreference("ChorusSweepLevel", 50).ToRange(0, 100)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).Flanger(ChorusLevel, ChorusRepeatLevel, ChorusDelayRate, ChorusSweepDepth, ChorusSweepLevel) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            .CustomPreference("ChorusLevel", 60) = ChorusLevel
                            .CustomPreference("ChorusRepeatLevel", 0) = ChorusRepeatLevel
                            .CustomPreference("ChorusDelayRate", 20) = ChorusDelayRate
                            .CustomPreference("ChorusSweepDepth", 50) = ChorusSweepDepth
                            .CustomPreference("ChorusSweepLevel", 50) = ChorusSweepLevel
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.FlangingEllipsisText)
                    ' Applied by Transform.Chorus with the same argument order as the flanger
                    ' call: delay rate, level, repeat level, sweep depth, sweep level, 0.
                    _AxEditor.Editor.Transform.Chorus(CSng(ChorusDelayRate), CSng(ChorusLevel), CSng(ChorusRepeatLevel), CSng(ChorusSweepDepth), CSng(ChorusSweepLevel), 0)
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.Telephone
                If CheckFullEditorLimits() = False Then Exit Sub
                ' No dialog or preference is involved: the band-pass value is 2700 / 2 + 300 =
                ' 1650 Hz, passed with a second argument of 100.
                Dim TelephoneCornerFrequencyHertz As Single = 2700
                TelephoneCornerFrequencyHertz /= 2
                TelephoneCornerFrequencyHertz += 300
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.TelephoneEllipsisText)
                _AxEditor.Editor.Transform.BandPassFilter(TelephoneCornerFrequencyHertz, 100)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.DeleteSilence
                If CheckFullEditorLimits() = False Then Exit Sub
                ' The default threshold is derived from 20 percent through
                ' ConvertPercentageToDecibels and truncated by CInt to serve as the preference
                ' default; attack and release are clamped to 0 to 1048576 ms.
                Dim DeleteSilenceThresholddB As Double = ConvertPercentageToDecibels(20)
                Dim DeleteSilenceAttackms As Integer = 100
                Dim DeleteSilenceReleasems As Integer = 25
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        DeleteSilenceThresholddB = .CustomPreference("DeleteSilenceThresholddB", CInt(DeleteSilenceThresholddB)).ToRange(-92, 0)
                        DeleteSilenceAttackms = .CustomPreference("DeleteSilenceAttackms", 100).ToRange(0, 1048576)
                        DeleteSilenceReleasems = .CustomPreference("DeleteSilenceReleasems", 25).ToRange(0, 1048576)
                    End With
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).DeleteSilence(DeleteSilenceThresholddB, DeleteSilenceAttackms, DeleteSilenceReleasems) Then
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            .CustomPreference("DeleteSilenceThresholddB", 20) = CInt(DeleteSilenceThresholddB)
                            .CustomPreference("DeleteSilenceAttackms", 100) = DeleteSilenceAttackms
                            .CustomPreference("DeleteSilenceReleasems", 25) = DeleteSilenceReleasems
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.DeletingSilenceEllipsisText)
                    _AxEditor.Editor.Transform.DeleteSilence(CSng(DeleteSilenceThresholddB), CSng(DeleteSilenceAttackms), CSng(DeleteSilenceReleasems))
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.TimeStretch
                If CheckFullEditorLimits() = False Then Exit Sub
                ' The stored ratio is new length divided by old length, clamped to 0.1 to 4, and
                ' the pitch flag defaults to False.
                Dim TimeStretchRatio As Single = 1
                Dim TimeStretchPreservePitch As Boolean = False
                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        TimeStretchRatio = .CustomPreference("TimeStretchRatio", TimeStretchRatio).ToRange(0.1F, 4.0F)
                        TimeStretchPreservePitch = .CustomPreference("TimeStretchPreservePitch", False)
                    End With
                End If
                ' With a 10 s selection and a stored ratio of 1.5, the dialog is offered a new
                ' length of 15 s.
                Dim NewTimeSpan As TimeSpan = TimeSpan.FromSeconds(SelectedLength.TotalSeconds * TimeStretchRatio)
                If (New SmoothEditTransformWindow With {.Owner = Me}).Stretch(SelectedLength, NewTimeSpan, TimeStretchPreservePitch) Then
                    ' After the dialog the ratio is inverted to old length over new length:
                    ' stretching 10 s to 20 s gives 0.5, so 50 is passed to the editor below.
                    TimeStretchRatio = CSng(SelectedLength.TotalSeconds / NewTimeSpan.TotalSeconds)
                    If _CurrentUser IsNot Nothing Then
                        With _CurrentUser.Preferences.SmoothEdit
                            ' The preference keeps the opposite direction, new over old (2.0 in
                            ' the example), so the next dialog proposes the same 20 s target
                            ' again.
                            .CustomPreference("TimeStretchRatio", 1.0F) = CSng(NewTimeSpan.TotalSeconds / SelectedLength.TotalSeconds)
                            .CustomPreference("TimeStretchPreservePitch", False) = TimeStretchPreservePitch
                        End With
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.TimeStretchingEllipsisText)
                    ' TimeStretch is used when pitch is to be preserved; otherwise Resample is
                    ' called with the same percentage.
                    If TimeStretchPreservePitch Then
                        _AxEditor.Editor.Transform.TimeStretch(100 * TimeStretchRatio)
                    Else
                        _AxEditor.Editor.Transform.Resample(100 * TimeStretchRatio)
                    End If
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.PitchShift
                If CheckFullEditorLimits() = False Then Exit Sub
                ' The rate defaults to 150 and is clamped to 1 to 200.
                Dim PitchShiftRate As Integer = 150
                If _CurrentUser IsNot Nothing Then
                    PitchShiftRate = _CurrentUser.Preferences.SmoothEdit.CustomPreference("PitchShiftRate", 150).ToRange(1, 200)
                End If
                If (New SmoothEditTransformWindow With {.Owner = Me}).PitchShift(PitchShiftRate) Then
                    If _CurrentUser IsNot Nothing Then
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("PitchShiftRate", 150) = PitchShiftRate
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()
                    DisplayProgressBar(PlayoutStringResources.PitchShiftingEllipsisText)
                    ' The dialog's scale is reversed before it reaches the editor: 150 becomes 51,
                    ' 1 becomes 200 and 200 becomes 1.
                    _AxEditor.Editor.Transform.PitchShift(201 - PitchShiftRate)
                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.FadeIn
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.FadeInEllipsisText)
                With _AxEditor.Editor.Transform
                    .SmoothEnabled = False
                    ' The fade runs from 0 to 100 across the selection, and FadeOut below reverses
                    ' the arguments; neither fade calls CheckFullEditorLimits.
                    .Fade(0, 100)
                    .SmoothEnabled = True
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.FadeOut
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(PlayoutStringResources.FadeOutEllipsisText)
                With _AxEditor.Editor.Transform
                    .SmoothEnabled = False
                    .Fade(100, 0)
                    .SmoothEnabled = True
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.Duck
                If CheckFullEditorLimits() = False Then Exit Sub

                ' Defaults from a new SmoothEditDuckParams are kept when there is no user, the
                ' stored JSON is empty, deserialising throws, or the result is Nothing.
                Dim DuckParams As New SmoothEditDuckParams
                If _CurrentUser IsNot Nothing Then
                    Dim json As String = _CurrentUser.Preferences.SmoothEdit.CustomPreference("DuckParams", "")
                    If json > "" Then
                        Try
                            Dim JSONDucKParams As SmoothEditDuckParams = JsonConvert.DeserializeObject(Of SmoothEditDuckParams)(json)
                            If JSONDucKParams IsNot Nothing Then DuckParams = JSONDucKParams
                        Catch ex As Exception

                        End Try
                    End If
                End If
                ' The dialog is given the current selection length along with the parameters, and
                ' the parameters are saved back as JSON only when it returns True.
                If (New SmoothEditTransformWindow With {.Owner = Me}).Duck(DuckParams, _SelectedLength) Then
                    If _CurrentUser IsNot Nothing Then
                        _CurrentUser.Preferences.SmoothEdit.CustomPreference("DuckParams", "") = JsonConvert.SerializeObject(DuckParams)
                    End If
                    SetAudioEdited()
                    SetEditorDoingAction()

                    DisplayProgressBar(String.Format(PlayoutStringResources.DuckingToValueDecibelsEllipsisText, DuckParams.DuckdB))
                    ' The duck level is converted once and reused as the end of the fade down, the
                    ' amplify level and the start of the fade up.
                    Dim duckdBPercent As Double = ConvertDecibelsToPercentage(DuckParams.DuckdB)
                    ' The original selection bounds are turned into times before any SetSelection
                    ' below changes them.
                    Dim StartSelectionTimeSpan As TimeSpan = _AxEditor.GetTimeFromSamples(_AxEditor.Editor.Position.StartSelect)
                    Dim EndSelectionTimeSpan As TimeSpan = _AxEditor.GetTimeFromSamples(_AxEditor.Editor.Position.EndSelect)
                    _AxEditor.Editor.BeginOperations()
                    _AxEditor.Editor.Transform.SmoothEnabled = False

                    ' ctTimeSpan walks forward through the fade-down, ducked and fade-up segments;
                    ' with a 10 to 20 s selection, a 1 s fade down and a 2 s fade up, it moves 10,
                    ' 11, 18, 20.
                    Dim ctTimeSpan As TimeSpan = StartSelectionTimeSpan
                    If DuckParams.UseFadeDown Then
                        Dim FadeDownTimeSpan As TimeSpan = TimeSpan.FromSeconds(DuckParams.FadeDownDurationSeconds)
                        _AxEditor.SetSelection(StartSelectionTimeSpan, FadeDownTimeSpan)
                        _AxEditor.Editor.Transform.Fade(100, CSng(duckdBPercent))
                        ctTimeSpan += FadeDownTimeSpan
                        ' The extro is placed from the point where the fade down ends to the media
                        ' end, then CheckTimings runs on the item.
                        If DuckParams.SetExtro = SmoothEditDuckParams.SetExtroEnum.SetToFadeDownFinish Then
                            _MediaItem.Extro.SetStartAndEnd(ctTimeSpan, _MediaItem.MediaLength.End)
                            _MediaItem.CheckTimings()
                        End If
                    End If

                    Dim FadeUpTimeSpan As TimeSpan = TimeSpan.FromSeconds(DuckParams.FadeUpDurationSeconds)
                    ' The ducked span stops short of the fade up when one is used; in the example
                    ' it is 20 - 11 - 2 = 7 s, so 11 to 18 s is amplified.
                    Dim DuckLengthTimeSpan As TimeSpan = EndSelectionTimeSpan - ctTimeSpan - If(DuckParams.UseFadeUp, FadeUpTimeSpan, TimeSpan.Zero)
                    _AxEditor.SetSelection(ctTimeSpan, DuckLengthTimeSpan)
                    _AxEditor.Editor.Transform.Amplify(CSng(duckdBPercent))
                    ctTimeSpan += DuckLengthTimeSpan

                    If DuckParams.UseFadeUp Then
                        _AxEditor.SetSelection(ctTimeSpan, FadeUpTimeSpan)
                        _AxEditor.Editor.Transform.Fade(CSng(duckdBPercent), 100)
                        ctTimeSpan += FadeUpTimeSpan
                        ' Only one of the two extro options can match SetExtro, so the extro is
                        ' set at most once, either at the end of the fade down or at the end of
                        ' the fade up.
                        If DuckParams.SetExtro = SmoothEditDuckParams.SetExtroEnum.SetToFadeUpFinish Then
                            _MediaItem.Extro.SetStartAndEnd(ctTimeSpan, _MediaItem.MediaLength.End)
                            _MediaItem.CheckTimings()
                        End If
                    End If

                    _AxEditor.Editor.Transform.SmoothEnabled = True
                    ' The original selection is restored before EndOperations, so in the example
                    ' start 10 s with length 10 s is selected again.
                    _AxEditor.SetSelection(StartSelectionTimeSpan, EndSelectionTimeSpan - StartSelectionTimeSpan)
                    _AxEditor.Editor.EndOperations()

                    ClearEditorDoingAction()
                End If

            Case SmoothEditAudioEditorActionEnum.RMSNormalise
                ' Unsaved edits must be saved first, since the copier below reads the file at
                ' MediaLocation; declining the prompt or a failed save ends the Sub.
                If Not IsAudioEdited Then GoTo SkipRMSSaveExplain
                If MessageBox.Show(PlayoutStringResources.ThisItemMustBeSavedBeforeEntireFileCanBeRmsNormalisedText & vbLf + vbLf + PlayoutStringResources.OkToSaveNowQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then Exit Sub
                If Not Await SaveMediaItemAsync() Then Exit Sub
' Reached directly when nothing is edited, skipping the save prompt.
SkipRMSSaveExplain:
                ' -8 dB is the default, replaced by the media range's level when the range uses
                ' RMS normalisation; unlike peak normalisation, no user preference is read here.
                Dim RMSNormaliseDecibels As Double = -8
                Dim _mediaRange As MediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(MediaItem.MediaId)
                If _mediaRange IsNot Nothing Then
                    If _mediaRange.Settings.Normalisation.Mode = NormaliseModeEnum.RMSNormalisation Then
                        RMSNormaliseDecibels = _mediaRange.Settings.Normalisation.LeveldB
                    End If
                End If
                ' Exit Select rather than Exit Sub, so cancelling this dialog still queues the
                ' button refresh.
                If Not (New SmoothEditTransformWindow With {.Owner = Me}).RMSNormalise(RMSNormaliseDecibels) Then Exit Select
                SetAudioEdited()
                SetEditorDoingAction()
                DisplayProgressBar(String.Format(PlayoutStringResources.RMSNormalisingToValueDecibelsEllipsisText, RMSNormaliseDecibels))

                If _MediaEngine IsNot Nothing Then
                    ' Only engine players that are the same instance as _Player are closed.
                    For Each Player As MediaPlayerBase In _MediaEngine.MediaPlayers.Players.Values.Where(Function(pl) pl Is _Player)
                        Await Player.CloseAsync()
                    Next
                End If

                ' The current editor mode is kept locally, since the mode is switched to
                ' MediaLibrary here and the saved value is passed back to OpenMediaAsync at the
                ' end.
                Dim OpenEditorMode As EditMediaTypeEnum = _OpenEditorMode
                _AxEditor.Editor.Close()
                Me.OpenEditorMode = EditMediaTypeEnum.MediaLibrary

                If _Player.State.Status <> MediaPlayerState.StatusEnum.Empty Then     'Silly to close player if empty and AXEditor loses focus
                    Await _Player.CloseAsync() 'Release the file so can overwrite it
                End If

                ' The copier is held in the _CopyAudioFile field, and every path through the Try
                ' below disposes it and sets it to Nothing.
                _CopyAudioFile = New Multimedia6.CopyAudioFileNAudio With {.CopyDescription = String.Format(PlayoutStringResources.RMSNormalisingToValueDecibelsEllipsisText, RMSNormaliseDecibels)}
                With _CopyAudioFile
                    .NormalisationMode = CopyAudioFileBase.NormaliseModeEnum.RMSNormalisation
                    .Normalise = True
                    .NormalisationdB = RMSNormaliseDecibels
                    .AutoTop = False
                End With

                ' The temp file is created in the original's folder with the same extension, so
                ' the later rename needs only the original's file name.
                Dim TempFileName As String = GetTempFilename(IO.Path.GetDirectoryName(_MediaItem.MediaLocation), IO.Path.GetExtension(_MediaItem.MediaLocation))
                Dim Params As New CopyAudioFileParams With {.DestFileAttributes = IO.FileAttributes.Normal Or IO.FileAttributes.Temporary}
                Dim Success As Boolean
                Try
                    If _CopyAudioFile.CopyAudioFile(_MediaItem.MediaLocation, TempFileName, Params, False) = CopyResultEnum.Success Then
                        ' Levels are rescanned here only when the database does not permanently
                        ' process media during import.
                        If Not _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                            DisplayProgressBar(PlayoutStringResources.ScanningEllipsisText)
                            Dim sf As New ScanFileForLevels
                            Dim sfResult As Common6.BooleanResult
                            sfResult = sf.ScanFile(TempFileName, ConvertPercentageToDecibels(0.5), Progress.Actions?.FirstOrDefault(), Nothing)
                            ' A failed or empty scan throws into the outer Catch, which deletes
                            ' the temp file and leaves the original untouched.
                            If sfResult?.Result = False OrElse sf.Levels Is Nothing Then Throw New InvalidOperationException()
                            If _MediaItem.Levels Is Nothing Then _MediaItem.Levels = New MediaItemLevels
                            _MediaItem.Levels.LevelsSummary = sf.Levels.RoundValuesToDecimalPlaces(1)
                            Dim customGain As Double? = If(_mediaRange Is Nothing, CType(Nothing, Double?), MyriadMedia.GetCustomGainForLevels(_mediaRange.Settings.Normalisation, _MediaItem?.Levels?.LevelsSummary))
                            If customGain.HasValue Then
                                ' The gain is rounded to one place, so 3.14 becomes 3.1; a
                                ' non-zero result is capped at MaxCustomPlayGain, and 0 turns
                                ' custom gain off. When no gain is returned, the view model's gain
                                ' is left unchanged but the indicators are still refreshed.
                                customGain = Math.Round(customGain.Value, 1)
                                ViewModel.UseCustomPlayGain = customGain.Value <> 0
                                If ViewModel.UseCustomPlayGain Then
                                    ViewModel.CustomPlayGain = CSng(Math.Min(customGain.Value, ViewModel.MaxCustomPlayGain))
                                Else
                                    ViewModel.CustomPlayGain = 0
                                End If
                            End If
                            ViewModel.UpdatePlayGainIndicators()
                        End If
                        Success = True
                        ' The copier is released before the original file is deleted and the temp
                        ' file renamed.
                        _CopyAudioFile.Dispose()
                        _CopyAudioFile = Nothing
                        Try
                            ' If deleting the original throws, the rename is skipped and the error
                            ' is reported with the old path.
                            GeneralEx.DFSDelete(_MediaItem.MediaLocation)
                            Try
                                ' RenameFile takes only the new name, so the temp file takes the
                                ' original's name in the same folder.
                                My.Computer.FileSystem.RenameFile(TempFileName, Path.GetFileName(_MediaItem.MediaLocation))
                                ' Success is already True here, so the item is saved whenever the
                                ' rename succeeds. A rename failure is reported.
                                If Success Then SaveMediaItem()
                            Catch ex As Exception
                                ReportError(PlayoutStringResources.NormalisingTheAudioErrorText, ex, False, False)
                            End Try
                        Catch ex As Exception
                            ReportError(String.Format(PlayoutStringResources.DeletingOldFileValueErrorText, _MediaItem.MediaLocation), ex, False, False)
                        End Try
                    Else
                        ' A non-success copy result deletes the temp file and leaves the original
                        ' in place, with no error reported.
                        _CopyAudioFile.Dispose()
                        _CopyAudioFile = Nothing
                        GeneralEx.DFSDelete(TempFileName)
                    End If
                Catch ex As Exception
                    ' The null-conditional call is needed because the copier may already have been
                    ' disposed and cleared before the exception.
                    _CopyAudioFile?.Dispose()
                    _CopyAudioFile = Nothing
                    GeneralEx.DFSDelete(TempFileName)
                    ReportError(PlayoutStringResources.NormalisingTheAudioErrorText, ex, False, False)
                End Try

                ' The waveform is rescanned only when peak files are enabled in the database
                ' settings.
                If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
                    Await ScanWaveformAsync(True, True)
                End If
                ClearEditorDoingAction()

                ' The item is reopened with its id list and the saved editor mode, on success and
                ' on failure alike.
                Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, OpenEditorMode, False)

        End Select

        ' Queued on the dispatcher without Await; reached by every case that does not Exit Sub.
        DispatchService.InvokeAsync(AddressOf UpdateButtons)

    End Sub


End Class
