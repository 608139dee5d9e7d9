' Handles three station-settings actions. The first edits the ElevenLabs voice settings, which are
' kept as a JSON string on the station's AI voice link. The second downloads an AI system prompt
' and writes it out through the station's shared playout log. The third fills the YR.No weather
' land list the first time its combo is opened. The land handler uses the _gotYRNoLands flag, so
' the download runs only until it succeeds once.
Imports System.ComponentModel
Imports GaldeLio.Svly.Common
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks.ElevenLabs
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPublicData.Core.Contribution


Partial Friend Class StationSettingsWindow
    Inherits Window
    Implements ILoadingWindow
    Implements INotifyPropertyChanged


    Private Async Sub EditVoiceSettingsButton_Click(sender As Object, e As RoutedEventArgs)
        Dim currentSettings As ElevenLabsVoiceSettings = Nothing
        ' Comparing with "" is true only for a non-empty string, so a missing link or missing JSON
        ' skips parsing. Unreadable JSON is ignored and leaves currentSettings as Nothing, so the
        ' fetch below runs.
        If StationSettings?.AiVoiceLink?.ElevenLabsVoiceSettings > "" Then
            Try
                currentSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ElevenLabsVoiceSettings)(StationSettings.AiVoiceLink.ElevenLabsVoiceSettings)
            Catch ex As Exception

            End Try
        End If
        If currentSettings Is Nothing Then
            ' With no usable stored settings, asks the generator for the referenced voice's
            ' current settings. A failure message is shown but does not stop the handler, and a
            ' null result falls through to defaults.
            Dim result = Await ElevenLabsAiVoiceLinkGenerator.GetVoiceSettingsAsync(StationSettings.AiVoiceLink.ElevenLabsVoiceReference, StationSettings.AiVoiceLink)
            If result?.FailOrExceptionMessage > "" Then
                MessageBox.Show(result.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            currentSettings = result?.Result
        End If
        ' Makes sure the dialog always receives a settings object, default-constructed when
        ' neither the stored JSON nor the fetch produced one.
        If currentSettings Is Nothing Then
            currentSettings = New ElevenLabsVoiceSettings
        End If
        Dim voiceSettingsWindow As New UI.AiVoiceLinks.ElevenLabs.EditElevenLabsVoiceSettingsWindow(currentSettings, SelectedElevenLabsVoice, StationSettings.AiVoiceLink) With {.Owner = GetWindow(Me)}
        ' ShowDialog returns a nullable Boolean, and only an explicit True saves. Cancelling, or a
        ' dialog that returns no settings, leaves the stored JSON string unchanged.
        If voiceSettingsWindow.ShowDialog = True Then
            currentSettings = voiceSettingsWindow.VoiceSettings
            If currentSettings IsNot Nothing Then
                StationSettings.AiVoiceLink.ElevenLabsVoiceSettings = Newtonsoft.Json.JsonConvert.SerializeObject(currentSettings)
            End If
        End If
    End Sub

    Private Async Sub DownloadAiGptSystemPromptsButton_Click(sender As Object, e As RoutedEventArgs)
        Dim settingsService As MyriadPublicData = New MyriadPublicData(MyriadDatabase)
        Using busyCursor As New WaitCursor
            Dim result = Await settingsService.ReadAvailableAiSystemPromptsAsync(System.Globalization.CultureInfo.CurrentCulture.Name)
            ' A null result ends the handler silently. Failures that arrive as a message are
            ' reported just below.
            If result Is Nothing Then
                Exit Sub
            End If
            ' A missing list or any failure message aborts. The cursor override is switched off
            ' first so the message box is not shown under the wait cursor.
            If result.Result Is Nothing OrElse result.FailOrExceptionMessage > "" Then
                busyCursor.DisableCursorOverride = True
                MessageBox.Show($"{result?.FailOrExceptionMessage}", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            Dim newOptimisationSettings As MPDSystemPrompt = Nothing
            Dim settingsList = result.Result
            ' A single prompt is used without asking. Several prompts are offered in a picker
            ' keyed by Guid string and labelled by name. An empty list leaves
            ' newOptimisationSettings as Nothing and exits below.
            If settingsList.Count = 1 Then
                newOptimisationSettings = settingsList.First
            ElseIf settingsList.Count > 1 Then
                Dim settingsDictionary As New Dictionary(Of String, Object)
                For Each os In settingsList
                    settingsDictionary.Add(os.Guid.ToString, os.Name)
                Next
                Dim selectedid As String
                busyCursor.DisableCursorOverride = True
                selectedid = SelectItemWindow.Show(
                         Me,
                         settingsDictionary,
                         New SelectItemWindow.SelectItemParams With
                         {
                             .DialogTitle = My.Resources.DatabaseSettingsResources.SelectGptOptimisationSettingsToUseText
                         }
                     )
                ' A blank selection is treated as a cancel and changes nothing.
                If String.IsNullOrWhiteSpace(selectedid) Then
                    Exit Sub
                End If
                busyCursor.DisableCursorOverride = False
                ' Maps the chosen key back to its prompt by comparing Guid strings.
                For Each os In settingsList
                    If os.Guid.ToString = selectedid Then
                        newOptimisationSettings = os
                        Exit For
                    End If
                Next
            End If
            If newOptimisationSettings Is Nothing Then
                Exit Sub
            End If
            ' The prompt is persisted only through the station's shared playout log. If no log is
            ' returned, the handler exits without a message.
            Dim playoutLog = _MyriadDatabase.GetSharedPlayoutLog(StationId, True)
            If playoutLog Is Nothing Then
                Exit Sub
            End If
            playoutLog.WriteAiSystemPromptToFile(newOptimisationSettings)
            MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.LatestOptimisationsFromValueHaveBeenDownloadedWillBeUsedForFutureGptScriptsText, newOptimisationSettings.Name), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End Using
    End Sub

    Private Async Sub YRNoWeatherLandsCombo_DropDownOpened(sender As Object, e As EventArgs)
        ' Once a download has succeeded, later openings reuse YRNoLands without another request.
        If Not _gotYRNoLands Then
            Dim siteName As String = StationSettings.Weather.YRNoSettings.SiteName
            If String.IsNullOrWhiteSpace(siteName) Then
                MessageBox.Show(My.Resources.DatabaseSettingsResources.YouMustEnterStationEmailAddressToUseApiMetNoWeatherDataServiceText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                ' Remembers the stored land before YRNoLands is replaced, so it can be matched
                ' against the new list.
                Dim land As String = Nothing
                If Not String.IsNullOrWhiteSpace(StationSettings.Weather.YRNoSettings?.LandArea) Then
                    land = StationSettings.Weather.YRNoSettings.LandArea
                End If
                Try
                    Dim landList = Await YRNoWeatherProvider.GetLandsAsync(siteName)
                    ' Removes duplicates with YRLandComparer, then sorts the remaining entries by
                    ' their default ordering.
                    YRNoLands = landList.Distinct(New StationSettings.WeatherSettings.YRNoSettingsClass.YRLandComparer).OrderBy(Function(li) li).ToList
                    _gotYRNoLands = True
                Catch ex As Exception
                    ___BRDebug.ReportError(My.Resources.DatabaseSettingsResources.DownloadingListLandsFromApiMetNoText, ex, False)
                    ' After a failure the flag stays False, so the next opening of the combo
                    ' retries the download.
                    Exit Sub
                End Try
                If YRNoLands IsNot Nothing AndAlso land IsNot Nothing Then
                    ' Reassigns the stored land to the equal entry in the new list. If no entry
                    ' matches, FirstOrDefault yields Nothing and the land area is cleared.
                    StationSettings.Weather.YRNoSettings.LandArea = YRNoLands.Where(Function(la) la = land).FirstOrDefault
                End If
            End If
        End If
    End Sub

End Class
