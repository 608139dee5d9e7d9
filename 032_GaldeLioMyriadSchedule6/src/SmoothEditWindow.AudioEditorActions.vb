' Runs one audio-editor command, given as a nullable enum value, against the embedded editor
' control. Each command is logged to metrics, and the editor is stopped before the command runs.
' Most transforms take the same steps: check the full-editor limits, load the last-used values
' from the user's SmoothEdit preferences, show a SmoothEditTransformWindow, save the accepted
' values, mark the audio edited, and run the transform between SetEditorDoingAction and
' ClearEditorDoingAction. RMS normalisation rewrites the whole media file on disk instead and then
' reopens the item. Paths that leave through Exit Select still queue ShowAllTracks at the end,
' while Exit Sub and Return paths skip it.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI._BRCommonGeneral
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Publishing6.UI
Imports LanviVia

Partial Public Class SmoothEditWindow
    Inherits Window

    ''' <summary>
    ''' Async Sub, so callers cannot await it. Every Await inside it, including the RMS save, the
    ''' player closes and the reopen, runs after the caller has already continued.
    ''' </summary>
    Private Async Sub ProcessAudioEditorAction(ByVal action As SmoothEditAudioEditorActionEnum?)

        ' A missing action returns before anything is logged or stopped.
        If action Is Nothing Then Exit Sub

        ' The enum value's name is recorded under the "Action" key, once per call, before any
        ' command-specific check can cancel it.
        MetricsWatcher.TrackEvent("AudioEditorAction", new Dictionary(Of String, String) From {{"Action", action.ToString}})

        ' Captured before the command changes the audio. A total of one sample or fewer is treated
        ' as an effectively empty editor, so the insert-silence and insert-noise cases can zoom to
        ' fit once real audio exists.
        Dim isFlattened As Boolean = _AxEditor.Editor.Position.TotalSamples <= 1

        ' Playback or recording is halted for every action whose status is not the stopped/unknown
        ' state, so no edit runs against a playing buffer.
        If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.psqStop_Unknown Then
            _AxEditor.Stop()
        End If

#Disable Warning BC42016 ' Conversion from 'Integer?' to 'SmoothEditAudioEditorActionEnum' is implicit.
        ' The nullable action is compared straight against enum members. A non-null value can only
        ' reach here, because of the early exit above.
        Select Case action
            Case SmoothEditAudioEditorActionEnum.AudioSelectAll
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
                ' The progress bar is shown but not hidden in this case. Whatever clears it is not
                ' part of this branch.
                DisplayProgressBar("Copy to Clip..")
                _AxEditor.Editor.CopyToClipboard()
            Case SmoothEditAudioEditorActionEnum.AudioExportAudioSectionFile
                ExportSectionToAudioFile()
            Case SmoothEditAudioEditorActionEnum.AudioExportAudioSectionToMediaItem
                ExportSectionToMediaItem()
            Case SmoothEditAudioEditorActionEnum.AudioPaste
                AudioPaste()     ' This should be robust enough now
            Case SmoothEditAudioEditorActionEnum.AudioPasteAsNew
                ' Pasting as new marks the audio edited and raises the busy flag before touching
                ' the editor. UpdateMarkers runs after the paste, so markers reflect the pasted
                ' content before the progress bar and busy flag are cleared.
                SetAudioEdited()

                With _AxEditor.Editor
                    SetEditorDoingAction()
                    SetAudioEdited()
                    DisplayProgressBar("Pasting...")

                    ' BeginOperations and EndOperations wrap the single paste call, the same
                    ' bracket used around the two-step noise insertion below.
                    .BeginOperations()
                    .PasteFromClipboard()
                    .EndOperations()

                    UpdateMarkers()
                    HideProgressBar()
                    ClearEditorDoingAction()
                End With

            Case SmoothEditAudioEditorActionEnum.AudioMixPaste
                AudioMixPaste()
            Case SmoothEditAudioEditorActionEnum.AudioInsertWaveFile
                AudioInsertFile()
            Case SmoothEditAudioEditorActionEnum.AudioOverwriteWaveFile
                AudioInsertFile(True)
            Case SmoothEditAudioEditorActionEnum.AudioExportPadAudioSectionToFile
                ExportSectionToPad()
            Case SmoothEditAudioEditorActionEnum.AudioInsertTrailingAudio
                AudioInsertPadAsync()
            Case SmoothEditAudioEditorActionEnum.AudioOverwriteWithTrailingAudio
                AudioInsertPadAsync(True)

            ' Both media-browse actions share one branch. The only difference is the overwrite
            ' flag passed to AudioInsertFile, which is true only for AudioOverwriteAudio.
            Case SmoothEditAudioEditorActionEnum.AudioInsertAudio, SmoothEditAudioEditorActionEnum.AudioOverwriteAudio
                ' The browser starts at the last media id this user browsed and is limited to
                ' audio content.
                Dim selectedMediaItem As MediaItem = DbCoreUIShared.BrowseForMediaItem(_MyriadDatabase, _StationId, CurrentUser, Me, _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId, MediaContentTypesEnum.Audio)

                ' Cancelling the browser leaves with Exit Sub, so ShowAllTracks is not queued.
                If selectedMediaItem Is Nothing Then Exit Sub

                ' The last-browsed id is saved as soon as an item is picked, even if the checks
                ' below then reject it.
                _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = selectedMediaItem.MediaId

                ' Items with no length, or whose content type is not audio, are quietly ignored.
                ' This is also an Exit Sub path.
                If Not selectedMediaItem.HasLength OrElse selectedMediaItem.ContentType <> MediaContentTypesEnum.Audio Then Exit Sub

                ' The chosen item's file location is what gets inserted or overwritten, not its
                ' database record.
                AudioInsertFile(action = SmoothEditAudioEditorActionEnum.AudioOverwriteAudio, selectedMediaItem.MediaLocation)

            Case SmoothEditAudioEditorActionEnum.AudioTrimToSelection ' trim to selection active
                AudioTrimToSelection()

            Case SmoothEditAudioEditorActionEnum.AudioDeleteSelection ' delete selection active

                AudioDeleteSelection()

            Case SmoothEditAudioEditorActionEnum.AudioSilenceSelection ' silence selection active

                ' Unlike the effects further down, silencing the selection has no
                ' CheckFullEditorLimits gate and no settings dialog.
                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Erasing...")

                _AxEditor.Editor.Transform.Silence()

                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioInsertSilence
                ' Fallback duration used both when there is no current user and as the default key
                ' value for the stored preference.
                Const silenceSecondsDefault As Single = 1.5
                Dim silenceSeconds As Single = silenceSecondsDefault

                If _CurrentUser IsNot Nothing Then
                    silenceSeconds = _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertSilenceDuration", silenceSeconds)
                End If

                ' A stored value outside 0.001 to 1500 seconds is clamped before being offered.
                ' For example, a saved 2000 becomes 1500 in the prompt.
                silenceSeconds = silenceSeconds.ToRange(0.001, 1500)

                Dim response As String = ""
                ' The input box accepts only numeric characters. Cancelling returns without
                ' queuing ShowAllTracks.
                If Not GoodInputbox.Show("How many seconds of silence do you want to insert?", response, silenceSeconds.ToString, "Insert silence", New GoodInputBoxParams With {.ValidChars = GoodInputBoxParams.ValidCharsEnum.NumberedCharacters}) Then
                    Return
                End If

                ' Val reads the leading number from the text. An entry with no leading digits
                ' gives 0, which the range check below rejects.
                silenceSeconds = Val(response)

                ' The same 0.001 to 1500 range is enforced on the typed value, because the
                ' prompt's character filter does not limit magnitude.
                If Not silenceSeconds.IsInRange(0.001, 1500) Then
                    MessageBox.Show("You must enter a duration from 0.001 to 1500 seconds", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If

                If _CurrentUser IsNot Nothing Then
                    ' The accepted duration is saved before the edit runs, so it becomes the next
                    ' default even if the insert itself fails.
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertSilenceDuration", silenceSecondsDefault) = silenceSeconds
                End If

                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Inserting silence...")

                ' Seconds are multiplied by 1000 for the editor, so the default 1.5 s is passed as
                ' 1500.
                _AxEditor.Editor.Transform.InsertSilence(silenceSeconds * 1000)

                ' Only when the editor was effectively empty beforehand does the view refit to the
                ' new audio. Otherwise the current zoom is kept.
                If isFlattened Then
                    ZoomExecute(SmoothEditZoomModeEnum.FitAudioEditor)  ' Enhancement 5608
                End If

                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioInsertNoise
                ' Same prompt, clamp, validation and save steps as insert silence, with its own
                ' preference key.
                Const noiseSecondsDefault As Single = 1.5
                Dim noiseSeconds As Single = noiseSecondsDefault

                If _CurrentUser IsNot Nothing Then
                    noiseSeconds = _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertNoiseDuration", noiseSeconds)
                End If

                noiseSeconds = noiseSeconds.ToRange(0.001, 1500)

                Dim response As String = ""
                If Not GoodInputbox.Show("How many seconds of noise do you want to insert?", response, noiseSeconds.ToString, "Insert noise", New GoodInputBoxParams With {.ValidChars = GoodInputBoxParams.ValidCharsEnum.NumberedCharacters}) Then
                    Return
                End If

                noiseSeconds = Val(response)

                If Not noiseSeconds.IsInRange(0.001, 1500) Then
                    MessageBox.Show("You must enter a duration from 0.001 to 1500 seconds", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If

                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("InsertNoiseDuration", noiseSecondsDefault) = noiseSeconds
                End If

                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Inserting noise...")

                ' Noise is made in two steps inside one BeginOperations/EndOperations bracket:
                ' silence of the requested length is inserted, then AddNoise is called. The
                ' progress text is updated between the two steps.
                With _AxEditor.Editor
                    .BeginOperations()

                    .Transform.InsertSilence(noiseSeconds * 1000)
                    DisplayProgressBar("White Noise...")

                    .Transform.AddNoise()

                    .EndOperations()
                End With

                ' As with silence, the view is refit only if the editor held one sample or fewer
                ' before the action.
                If isFlattened Then
                    ZoomExecute(SmoothEditZoomModeEnum.FitAudioEditor)  ' Enhancement 5608
                End If

                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioReverse

                ' Each effect gated by CheckFullEditorLimits leaves with Exit Sub when the check
                ' fails, so no edit flag is set and ShowAllTracks is not queued.
                If Not CheckFullEditorLimits() Then Exit Sub

                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Reversing...")
                _AxEditor.Editor.Transform.Reverse()
                ClearEditorDoingAction()

            ' The variable holds decibels, not a percentage, despite its name. It defaults to 1
            ' dB, and a stored preference is clamped to -99 to 99.
            Case SmoothEditAudioEditorActionEnum.AudioAmplify
                If Not CheckFullEditorLimits() Then Exit Sub

                Dim amplifyPercent As Double = 1
                If _CurrentUser IsNot Nothing Then
                    amplifyPercent = _CurrentUser.Preferences.SmoothEdit.CustomPreference("AmplifydB", 1).ToRange(-99, 99)
                End If

                ' A dialog that is not accepted uses Exit Select, so nothing is saved or edited,
                ' but ShowAllTracks is still queued.
                If Not New SmoothEditTransformWindow With {.Owner = Me}.Amplify(amplifyPercent) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    ' Whatever value amplifyPercent holds once the dialog returns true is written
                    ' back as the next default.
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("AmplifydB", 1) = amplifyPercent
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Amplifying by " & amplifyPercent.ToString & "db...")
                ' Smoothing is switched off only for the amplify call and then set back to True,
                ' whatever it was before.
                With _AxEditor.Editor.Transform
                    .SmoothEnabled = False
                    ' The editor's Amplify takes a percentage, so the decibel value is converted
                    ' first.
                    .Amplify(MultimediaApi.ConvertDecibelsToPercentage(amplifyPercent))
                    .SmoothEnabled = True
                End With
                ClearEditorDoingAction()


            Case SmoothEditAudioEditorActionEnum.AudioNormalize
                If Not CheckFullEditorLimits() Then Exit Sub

                ' The starting level is -4 dB. If the media's range is set to true-peak
                ' normalisation, its level replaces this value. When a user is present, that
                ' user's stored NormalisedB preference then overrides both.
                Dim normaliseDB As Double = -4

                ' The range is read by the current item's MediaId. A missing range leaves the -4
                ' dB default in place.
                Dim currentRange As MediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(MediaItem.MediaId)

                If currentRange IsNot Nothing Then
                    If currentRange.Settings.Normalisation.Mode = NormaliseModeEnum.TruePeakNormalise Then
                        normaliseDB = currentRange.Settings.Normalisation.LeveldB
                    End If
                End If

                If _CurrentUser IsNot Nothing Then
                    ' The stored preference is clamped to -99 to 0 dB, so normalising never
                    ' targets above full scale.
                    normaliseDB = _CurrentUser.Preferences.SmoothEdit.CustomPreference("NormalisedB", -4).ToRange(-99, 0)
                End If

                ' Starts as peak mode. The dialog's result decides whether the editor normalises
                ' by RMS instead.
                Dim normaliseAsRMS As Boolean = False
                If Not New SmoothEditTransformWindow With {.Owner = Me}.Normalise(normaliseDB, normaliseAsRMS) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("NormalisedB", -4) = normaliseDB
                End If

                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Normalising to " & normaliseDB.ToString & "dB...")
                ' The decibel target is converted to a percentage and passed with the RMS flag to
                ' the editor's Normalize.
                _AxEditor.Editor.Transform.Normalize(MultimediaApi.ConvertDecibelsToPercentage(normaliseDB), normaliseAsRMS)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioVibrato
                If Not CheckFullEditorLimits() Then Exit Sub

                ' Level is clamped to 1 to 100 and frequency to 1 to 99999, both only when a
                ' user's stored values are loaded.
                Dim vibratoLevel As Integer = 100
                Dim vibratoFrequency As Integer = 10

                If _CurrentUser IsNot Nothing Then
                    vibratoLevel = _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoLevel", 100).ToRange(1, 100)
                    vibratoFrequency = _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoFrequency", 10).ToRange(1, 99999)
                End If

                If Not New SmoothEditTransformWindow With {.Owner = Me}.Vibrato(vibratoLevel, vibratoFrequency) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoLevel", 100) = vibratoLevel
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("VibratoFrequency", 10) = vibratoFrequency
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar(vibratoFrequency & "hz Vibrato...")
                ' The third argument is always 0 in this call.
                _AxEditor.Editor.Transform.Vibrato(vibratoLevel, vibratoFrequency, 0)
                ClearEditorDoingAction()
            Case SmoothEditAudioEditorActionEnum.AudioCompress
                If Not CheckFullEditorLimits() Then Exit Sub

                ' The percent local starts at 50, but the stored preference falls back to 80, so a
                ' user with no saved value sees 80 while a null user gets 50.
                Dim thresholdDb As Double = -6
                Dim percent As Integer = 50
                Dim attackms As Integer = 100

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        thresholdDb = .CustomPreference("CompressThresholddB", -6).ToRange(-92, 0)
                        percent = .CustomPreference("CompressPercent", 80).ToRange(1, 100)
                        attackms = .CustomPreference("CompressAttackMs", 100).ToRange(1, 99999)

                    End With
                End If

                ' Compand with the default mode is used for compression. The expander case below
                ' passes False to the same dialog method.
                If Not New SmoothEditTransformWindow With {.Owner = Me}.Compand(thresholdDb, percent, attackms) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        ' Only the threshold is rounded to one decimal before saving. For example,
                        ' -6.04 is stored as -6.0, while percent and attack are saved as they are.
                        .CustomPreference("CompressThresholddB", -6) = Math.Round(thresholdDb, 1)
                        .CustomPreference("CompressPercent", 80) = percent
                        .CustomPreference("CompressAttackMs", 100) = attackms
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Compressing...")
                ' Threshold, percent and attack are passed to the editor in the same order the
                ' dialog used.
                _AxEditor.Editor.Transform.Compressor(thresholdDb, percent, attackms)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioExpandVolume
                If Not CheckFullEditorLimits() Then Exit Sub

                Dim thresholddb As Double = -6
                Dim percent As Integer = 50
                Dim attackms As Integer = 100

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        thresholddb = .CustomPreference("ExpandThresholddB", -6).ToRange(-92, 0)
                        percent = .CustomPreference("ExpandPercent", 50).ToRange(1, 100)
                        attackms = .CustomPreference("ExpandAttackMs", 100).ToRange(1, 99999)
                    End With
                End If

                ' The trailing False selects the expand variant of the shared compand dialog.
                If Not New SmoothEditTransformWindow With {.Owner = Me}.Compand(thresholddb, percent, attackms, False) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("ExpandThresholddB", -6) = thresholddb
                        .CustomPreference("ExpandPercent", 50) = percent
                        .CustomPreference("ExpandAttackMs", 100) = attackms
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Expanding...")
                ' Unlike the compressor, the expander's threshold is saved without rounding.
                _AxEditor.Editor.Transform.Expander(thresholddb, percent, attackms)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioDelay
                If Not CheckFullEditorLimits() Then Exit Sub

                ' Delay level is clamped to 1 to 100, repeat level to 0 to 100, and delay time to
                ' 1 to 99999 ms.
                Dim level As Integer = 60
                Dim repeatlevel As Integer = 75
                Dim delayTimems As Integer = 50

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        level = .CustomPreference("DelayLevel", 60).ToRange(1, 100)
                        repeatlevel = .CustomPreference("DelayRepeatLevel", 75).ToRange(0, 100)
                        delayTimems = .CustomPreference("DelayTimeMs", 50).ToRange(1, 99999)
                    End With
                End If

                If Not New SmoothEditTransformWindow With {.Owner = Me}.Delay(level, repeatlevel, delayTimems) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("DelayLevel", 60) = level
                        .CustomPreference("DelayRepeatLevel", 75) = repeatlevel
                        .CustomPreference("DelayTimeMs", 50) = delayTimems
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Delaying...")
                ' The editor takes the delay time first, so the argument order differs from the
                ' dialog's order of level, repeat and time.
                _AxEditor.Editor.Transform.Delay(delayTimems, level, repeatlevel)
                ClearEditorDoingAction()


            Case SmoothEditAudioEditorActionEnum.AudioFlanger
                If Not CheckFullEditorLimits() Then Exit Sub

                ' Every flanger setting is clamped to 0 to 100 when loaded from preferences.
                Dim level As Integer = 75
                Dim repeatlevel As Integer = 50
                Dim delayrate As Integer = 5
                Dim sweepdepth As Integer = 50
                Dim sweeplevel As Integer = 50

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        level = .CustomPreference("FlangerLevel", 75).ToRange(0, 100)
                        repeatlevel = .CustomPreference("FlangerRepeatLevel", 50).ToRange(0, 100)
                        delayrate = .CustomPreference("FlangerDelayRate", 5).ToRange(0, 100)
                        sweepdepth = .CustomPreference("FlangerSweepDepth", 50).ToRange(0, 100)
                        sweeplevel = .CustomPreference("FlangerSweepLevel", 50).ToRange(0, 100)
                    End With
                End If

                ' The flanger dialog is reused for chorus below. Only the defaults, preference
                ' keys and final transform call differ.
                If Not New SmoothEditTransformWindow With {.Owner = Me}.Flanger(level, repeatlevel, delayrate, sweepdepth, sweeplevel) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("FlangerLevel", 75) = level
                        .CustomPreference("FlangerRepeatLevel", 50) = repeatlevel
                        .CustomPreference("FlangerDelayRate", 5) = delayrate
                        .CustomPreference("FlangerSweepDepth", 50) = sweepdepth
                        .CustomPreference("FlangerSweepLevel", 50) = sweeplevel
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Flanging...")
                ' The editor's Flanger takes the delay rate first, then level, repeat, sweep depth
                ' and sweep level, with a trailing 0.
                _AxEditor.Editor.Transform.Flanger(delayrate, level, repeatlevel, sweepdepth, sweeplevel, 0)
                ClearEditorDoingAction()


            Case SmoothEditAudioEditorActionEnum.AudioChorus
                If Not CheckFullEditorLimits() Then Exit Sub

                ' Chorus starts with no repeat and a longer delay rate of 20 than the flanger's 5.
                Dim level As Integer = 60
                Dim repeatlevel As Integer = 0
                Dim delayrate As Integer = 20
                Dim sweepdepth As Integer = 50
                Dim sweeplevel As Integer = 50

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        level = .CustomPreference("ChorusLevel", 60).ToRange(0, 100)
                        repeatlevel = .CustomPreference("ChorusRepeatLevel", 0).ToRange(0, 100)
                        delayrate = .CustomPreference("ChorusDelayRate", 20).ToRange(0, 100)
                        sweepdepth = .CustomPreference("ChorusSweepDepth", 50).ToRange(0, 100)
                        sweeplevel = .CustomPreference("ChorusSweepLevel", 50).ToRange(0, 100)
                    End With
                End If

                If Not New SmoothEditTransformWindow With {.Owner = Me}.Flanger(level, repeatlevel, delayrate, sweepdepth, sweeplevel) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("ChorusLevel", 60) = level
                        .CustomPreference("ChorusRepeatLevel", 0) = repeatlevel
                        .CustomPreference("ChorusDelayRate", 20) = delayrate
                        .CustomPreference("ChorusSweepDepth", 50) = sweepdepth
                        .CustomPreference("ChorusSweepLevel", 50) = sweeplevel
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Flanging...")
                ' Same argument order as the flanger call, with Chorus on the editor.
                _AxEditor.Editor.Transform.Chorus(delayrate, level, repeatlevel, sweepdepth, sweeplevel, 0)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioTelephone
                If Not CheckFullEditorLimits() Then Exit Sub

                ' The band is fixed and takes no preferences or dialog: half of 2700 is 1350, plus
                ' 300 gives 1650, which is passed with 100 to BandPassFilter.
                Dim bandwidth As Single = 2700

                bandwidth /= 2
                bandwidth = 300 + bandwidth

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Telephone...")
                _AxEditor.Editor.Transform.BandPassFilter(bandwidth, 100)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.DeleteSilence
                If Not CheckFullEditorLimits() Then Exit Sub

                ' The default threshold is 20 percent converted to decibels. Its CInt truncation
                ' is used as the preference fallback, and the result is clamped to -92 to 0 dB.
                Dim thresholddB As Double = GaldeLio.Multimedia6.MultimediaApi.ConvertPercentageToDecibels(20)
                Dim attackCurve As Integer = 100
                Dim releaseCurve As Integer = 25

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        thresholddB = .CustomPreference("DeleteSilenceThresholddB", CInt(thresholddB)).ToRange(-92, 0)
                        ' Attack and release are each clamped to 0 to 1048576.
                        attackCurve = .CustomPreference("DeleteSilenceAttackms", 100).ToRange(0, 1048576)
                        releaseCurve = .CustomPreference("DeleteSilenceReleasems", 25).ToRange(0, 1048576)
                    End With
                End If

                If Not New SmoothEditTransformWindow With {.Owner = Me}.DeleteSilence(thresholddB, attackCurve, releaseCurve) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("DeleteSilenceThresholddB", 20) = thresholddB
                        .CustomPreference("DeleteSilenceAttackms", 100) = attackCurve
                        .CustomPreference("DeleteSilenceReleasems", 25) = releaseCurve
                    End With
                End If

                SetAudioEdited()

                SetEditorDoingAction()
                DisplayProgressBar("Deleting Silence...")
                ' Threshold, attack and release go to the editor in the same order the dialog
                ' used.
                _AxEditor.Editor.Transform.DeleteSilence(thresholddB, attackCurve, releaseCurve)
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioTimestretch
                If Not CheckFullEditorLimits() Then Exit Sub

                ' The ratio is clamped to 0.1 to 4 when loaded, and pitch preservation defaults to
                ' off.
                Dim timestretchratio As Single = 1 ' newduration/origduration
                Dim timestretchpresservepitch As Boolean = False

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        timestretchratio = .CustomPreference("TimeStretchRatio", timestretchratio).ToRange(0.1, 4)
                        timestretchpresservepitch = .CustomPreference("TimeStretchPreservePitch", False)
                    End With
                End If

                ' The dialog is offered the selection length scaled by the stored ratio. For
                ' example, a 10 s selection with ratio 2 proposes 20 s.
                Dim newDuration As TimeSpan = TimeSpan.FromSeconds(SelectedLength.TotalSeconds * timestretchratio)

                If Not New SmoothEditTransformWindow With {.Owner = Me}.Stretch(SelectedLength, newDuration, timestretchpresservepitch) Then Exit Select

                ' The ratio is recomputed from the dialog's durations. A 10 s selection with a 20
                ' s result gives 0.5, and that value is both saved and used below.
                timestretchratio = SelectedLength.TotalSeconds / newDuration.TotalSeconds

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        .CustomPreference("TimeStretchRatio", 1) = timestretchratio
                        .CustomPreference("TimeStretchPreservePitch", False) = timestretchpresservepitch
                    End With
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Time Stretching...")
                ' With pitch preserved the editor time-stretches; otherwise it resamples. Either
                ' call gets the ratio times 100, so 0.5 becomes 50.
                If timestretchpresservepitch Then
                    _AxEditor.Editor.Transform.TimeStretch(100 * timestretchratio)
                Else
                    _AxEditor.Editor.Transform.Resample(100 * timestretchratio)
                End If
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioPitchShift
                If Not CheckFullEditorLimits() Then Exit Sub

                Dim pitchshiftrate As Integer = 150

                If _CurrentUser IsNot Nothing Then
                    ' The stored rate is clamped to 1 to 200, with a default of 150.
                    pitchshiftrate = _CurrentUser.Preferences.SmoothEdit.CustomPreference("PitchShiftRate", 150).ToRange(1, 200)
                End If

                If Not New SmoothEditTransformWindow With {.Owner = Me}.PitchShift(pitchshiftrate) Then Exit Select

                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("PitchShiftRate", 150) = pitchshiftrate
                End If

                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Pitch Shifting...")
                ' The rate is mirrored around 201 before being passed: 150 becomes 51, 1 becomes
                ' 200 and 200 becomes 1.
                _AxEditor.Editor.Transform.PitchShift(201 - pitchshiftrate) 'Return value is (201-PitchShiftRate) * 0.01 ie in between 2 and 0.5
                ClearEditorDoingAction()

            ' Fades need no limits check or dialog. Smoothing is switched off around the Fade call
            ' and set back to True afterwards.
            Case SmoothEditAudioEditorActionEnum.AudioFadeIn
                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Fade in...")
                With _AxEditor.Editor.Transform
                    .SmoothEnabled = False
                    ' Fade in ramps from 0 to 100. The fade out below uses the reverse pair.
                    .Fade(0, 100)
                    .SmoothEnabled = True
                End With
                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.AudioFadeOut
                SetAudioEdited()


                SetEditorDoingAction()
                DisplayProgressBar("Fade out...")
                With _AxEditor.Editor.Transform
                    .SmoothEnabled = False
                    .Fade(100, 0)
                    .SmoothEnabled = True
                End With
                ClearEditorDoingAction()

                ClearEditorDoingAction()

            Case SmoothEditAudioEditorActionEnum.RmsNormalise

                ' Unedited audio goes straight ahead. Edited audio needs a prompt that defaults to
                ' Yes: the save is awaited only when the answer is not No, because AndAlso
                ' short-circuits, and the branch proceeds only if that save succeeds.
                If Not IsAudioEdited OrElse (MessageBox.Show("This item must be saved before the entire file can be RMS Normalised." & vbLf _
                                                    & vbLf & "Is it OK to save now?",
                                                         GetApplicationTitle,
                                                         MessageBoxButton.YesNo,
                                                         MessageBoxImage.Question,
                                                         MessageBoxResult.Yes) <> MessageBoxResult.No AndAlso Await SaveMediaItemAsync()) Then
                    ' Starts at -8 dB and takes the media range's level only when that range is
                    ' set to RMS normalisation. No user preference is read or saved for this
                    ' action.
                    Dim rmsNormaliseDB As Double = -8
                    Dim currentRange As MediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(MediaItem.MediaId)

                    If currentRange IsNot Nothing Then
                        If currentRange.Settings.Normalisation.Mode = NormaliseModeEnum.RMSNormalise Then
                            rmsNormaliseDB = currentRange.Settings.Normalisation.LeveldB
                        End If
                    End If


                    ' A declined dialog uses Exit Select, leaving the file untouched and still
                    ' queuing ShowAllTracks.
                    If Not New SmoothEditTransformWindow With {.Owner = Me}.RMSNormalise(rmsNormaliseDB) Then Exit Select

                    SetAudioEdited()

                    SetEditorDoingAction()
                    DisplayProgressBar("RMS Normalising to " & rmsNormaliseDB.ToString & "dB...")

                    ' Players chosen by IsPlayerToClose are closed and awaited one at a time,
                    ' before the file at MediaLocation is deleted and replaced below.
                    If My.Application.MediaEngine IsNot Nothing Then

                        '   Get a references to the players
                        For Each player As MediaPlayerBase In My.Application.MediaEngine.MediaPlayers.Players.Values.Where(AddressOf IsPlayerToClose)
                            Await player.CloseAsync
                        Next

                    End If

                    ' The current open mode is kept so the item can be reopened the same way at
                    ' the end. The editor is closed and the window switched to media mode before
                    ' any file work starts.
                    Dim origOpenMode As EditMediaTypeEnum = _OpenEditorMode
                    _AxEditor.Editor.Close()
                    OpenEditorMode = EditMediaTypeEnum.Media
                    ' The window's own player is closed only if its state is something other than
                    ' Unknown.
                    If _Player.State.Status <> MediaPlayerState.StatusEnum.Unknown Then
                        Await _Player.CloseAsync
                    End If

                    ' The copier is kept in a field, so both the success path and the Catch below
                    ' can dispose it and clear it.
                    _CopyAudioFile = New CopyAudioFileNAudio With {.CopyDescription = "RMS Normalising to " & rmsNormaliseDB.ToString & "dB..."}

                    With _CopyAudioFile
                        .NormalisationMode = GaldeLio.Multimedia6.CopyAudioFileBase.NormaliseModeEnum.RMSNormalise
                        .Normalise = True
                        .NormalisationdB = rmsNormaliseDB
                        ' Peak normalisation and automatic topping are left off, so only RMS
                        ' normalisation is applied during the copy.
                        .AutoTop = False
                    End With

                    ' The temp file is made in the same folder with the same extension, because
                    ' RenameFile below takes only a new name and renames in place.
                    Dim tempFilename As String = GetTempFilename(Path.GetDirectoryName(_MediaItem.MediaLocation), Path.GetExtension(_MediaItem.MediaLocation))
                    Dim copyParams As New CopyAudioFileParams With {.DestFileAttributes = FileAttributes.Normal Or FileAttributes.Temporary}

                    Try
                        ' Any copy result other than Successful skips the whole swap, and the item
                        ' is simply reopened from its existing file.
                        If _CopyAudioFile.CopyAudioFile(_MediaItem.MediaLocation, tempFilename, copyParams) = CopyResultEnum.Successful Then

                            ' Levels are rescanned here only when the database does not
                            ' permanently process media during import.
                            If Not _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                                DisplayProgressBar("Scanning...")
                                Dim levelScanner As New ScanFileForLevels()

                                ' The scan uses a floor of 0.5 percent converted to decibels, and
                                ' reports to the first progress action if there is one.
                                Dim result = levelScanner.ScanFile(tempFilename, MultimediaApi.ConvertPercentageToDecibels(0.5), Progress.Actions?.FirstOrDefault)

                                ' A failed scan is reported through the Catch below, so the original
                                ' is not replaced, the temp file is deleted and the item is reopened.
                                If result?.Result = False OrElse levelScanner.Levels Is Nothing Then
                                    ' Throwing here sends control to the outer Catch, which
                                    ' disposes the copier, deletes the temp file and reports the
                                    ' error.
                                    Throw New InvalidOperationException()
                                End If

                                If _MediaItem.Levels Is Nothing Then _MediaItem.Levels = New MediaItemLevels

                                ' Scanned levels are rounded to one decimal place before being
                                ' stored on the item.
                                _MediaItem.Levels.LevelsSummary = levelScanner.Levels.RoundValuesToDecimalPlaces(1)

                                ' The play gain is worked out from the range's normalisation
                                ' settings and the new level summary. No value leaves the
                                ' play-gain settings unchanged.
                                Dim mediaPlayGain = MyriadMedia.GetCustomGainForLevels(currentRange?.Settings.Normalisation, _MediaItem?.Levels?.LevelsSummary)

                                If mediaPlayGain.HasValue Then

                                    ' The gain is rounded to one decimal, and any non-zero result
                                    ' turns custom gain on, capped at MaxCustomPlayGain. For
                                    ' example, 3.46 becomes 3.5, and with a maximum of 3 it is
                                    ' stored as 3.
                                    mediaPlayGain = Math.Round(mediaPlayGain.Value, 1)
                                    ViewModel.UseCustomPlayGain = (mediaPlayGain.Value <> 0)

                                    If ViewModel.UseCustomPlayGain Then
                                        ViewModel.CustomPlayGain = Math.Min(mediaPlayGain.Value, ViewModel.MaxCustomPlayGain)
                                    Else
                                        ViewModel.CustomPlayGain = 0
                                    End If

                                End If

                                ' The indicators are refreshed even when no gain value was
                                ' produced.
                                ViewModel.UpdatePlayGainIndicators()

                            End If

                            Dim copyComplete As Boolean = True

                            ' The copier is disposed and cleared before the original file is
                            ' deleted and the temp file renamed over it.
                            _CopyAudioFile.Dispose()
                            _CopyAudioFile = Nothing

                            Try

                                ' If deleting the original fails, the rename and save are skipped
                                ' and only the delete error is reported. The temp file then
                                ' remains beside the original.
                                DFSDelete(_MediaItem.MediaLocation)

                                Try
                                    ' The temp file takes the original's file name, so
                                    ' MediaLocation points to the normalised audio without any
                                    ' database path change.
                                    My.Computer.FileSystem.RenameFile(tempFilename, Path.GetFileName(_MediaItem.MediaLocation))

                                    ' The item record is saved only after the rename succeeds,
                                    ' which also persists the levels and play gain set above.
                                    If copyComplete Then SaveMediaItem()

                                Catch ex As Exception
                                    ReportError("normalising the audio", ex)
                                End Try

                            Catch ex As Exception
                                ReportError($"deleting the old file {_MediaItem.MediaLocation}", ex)
                            End Try

                        End If

                    Catch ex As Exception
                        ' The copier may already be Nothing if the failure happened after it was
                        ' disposed, which is why a null-conditional call is used.
                        _CopyAudioFile?.Dispose()
                        _CopyAudioFile = Nothing
                        DFSDelete(tempFilename)
                        ReportError("normalising the audio", ex)

                    End Try

                    ' The waveform is rescanned only when peak files are enabled, so the reopened
                    ' editor draws the new audio.
                    If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then

                        Await ScanWaveformAsync()

                    End If

                    ClearEditorDoingAction()

                    ' The item is reopened with the saved mode and the same id list, restoring the
                    ' editor closed earlier.
                    Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, origOpenMode)

                Else
                    ' Declining the save prompt, or a failed save, leaves without queuing
                    ' ShowAllTracks.
                    Exit Sub
                End If

        End Select

        ' Queued on the dispatcher without being awaited, after every path that leaves the Select
        ' normally, including cancelled transform dialogs.
        DispatchService.InvokeAsync(AddressOf ShowAllTracks)

    End Sub

End Class
