' Fetches ElevenLabs voices and voice models for the station's AI voice link settings and works
' out which voice, locale and model are selected. It also loads the voice lists of each configured
' source at the same time. The refresh button forces a fresh fetch, while the load path passes
' False. Results go into the window's AllElevenLabs fields. A voice or model reference missing
' from the settings is filled from those lists before the Selected fields are set.
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6.ClassExtensions
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Publishing6
Imports Microsoft.Graph.Models

Partial Friend Class StationSettingsWindow
  Inherits Window

#Region "Events"

  ''' <summary>
  ''' The button always passes True, unlike the load path, so the generator is asked to refresh
  ''' rather than reuse earlier results.
  ''' </summary>
  Private Async Sub DownloadElevenLabsVoiceInformationButton_Click(sender As Object, e As RoutedEventArgs)
    Await DownloadElevenLabsVoiceInformationAsync(True)
  End Sub

#End Region

#Region "Functions"

  ''' <summary>
  ''' Needs an API key, and the voice list must succeed before models are requested. A failure shows
  ''' a warning and returns, leaving the earlier selections as they were.
  ''' </summary>
  Private Async Function DownloadElevenLabsVoiceInformationAsync(forceRefresh As Boolean) As Task
    Dim AiVoiceLinkSettings = StationSettings.AiVoiceLink
    If String.IsNullOrWhiteSpace(AiVoiceLinkSettings?.ElevenLabsApiKey) Then
      MessageBox.Show(My.Resources.DatabaseSettingsResources.YouMustEnterYourElevenlabsApiKeyFirstText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
      Exit Function
    End If

    Using WaitCursor = New WaitCursor()
      Dim AiVoiceLinkGenerator As New ElevenLabsAiVoiceLinkGenerator(AiVoiceLinkSettings, _MyriadDatabase.FileLocations)
      Dim VoicesByLocaleResult = Await AiVoiceLinkGenerator.GetAvailableVoicesAsync(forceRefresh, _MyriadDatabase.DatabaseName, StationId)
      If VoicesByLocaleResult?.FailOrExceptionMessage() > "" Then
        ' Turns off the wait cursor override before the warning box opens; the Using block still
        ' disposes the cursor on exit.
        WaitCursor.DisableCursorOverride = True
        MessageBox.Show($"{VoicesByLocaleResult.FailOrExceptionMessage()}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Exit Function
      End If

      AllElevenLabsVoicesByLocale = VoicesByLocaleResult.Result

      Dim VoiceModelsResult = Await AiVoiceLinkGenerator.GetAvailableVoiceModelsAsync(forceRefresh, _MyriadDatabase.DatabaseName, StationId)
      If VoiceModelsResult?.FailOrExceptionMessage() > "" Then
        WaitCursor.DisableCursorOverride = True
        MessageBox.Show($"{VoiceModelsResult.FailOrExceptionMessage()}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Exit Function
      End If
      AllElevenLabsVoiceModels = VoiceModelsResult.Result
    End Using

    ' With no stored voice, picks the first voice of the locale whose name matches the current
    ' culture, such as "en-GB", ignoring case. If no locale matches, it uses the first locale
    ' listed.
    If String.IsNullOrWhiteSpace(AiVoiceLinkSettings?.ElevenLabsVoiceReference) Then
      Dim VoicesByLocale = (From Locale In AllElevenLabsVoicesByLocale Where Locale.Locale.Equals(Thread.CurrentThread.CurrentCulture.Name, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
      If VoicesByLocale Is Nothing Then VoicesByLocale = AllElevenLabsVoicesByLocale.FirstOrDefault
      If VoicesByLocale IsNot Nothing Then
        Dim VoiceInformation = VoicesByLocale.Voices.FirstOrDefault
        AiVoiceLinkSettings.ElevenLabsVoiceReference = VoiceInformation.Reference
      End If
    End If
    ' Searches every locale, ignoring case, and stops at the first matching reference. If none
    ' matches, SelectedElevenLabsVoiceLocale and SelectedElevenLabsVoice keep their previous
    ' values.
    For Each VoicesByLocale In AllElevenLabsVoicesByLocale
      Dim FoundVoice As Boolean
      For Each Voice In VoicesByLocale.Voices
        If Voice.Reference.Equals(AiVoiceLinkSettings.ElevenLabsVoiceReference, StringComparison.InvariantCultureIgnoreCase) Then
          SelectedElevenLabsVoiceLocale = VoicesByLocale
          SelectedElevenLabsVoice = Voice
          FoundVoice = True
          Exit For
        End If
      Next
      If FoundVoice Then Exit For
    Next

    Dim VoiceModelReference = AiVoiceLinkSettings.ElevenLabsVoiceModelReference
    ' The default reference is only used for the lookup. If it is absent from the list, the first
    ' model is taken, and the settings are written only when they had no model reference.
    If String.IsNullOrWhiteSpace(AiVoiceLinkSettings.ElevenLabsVoiceModelReference) Then VoiceModelReference = "eleven_turbo_v2_5"
    Dim VoiceModel = (From Model In AllElevenLabsVoiceModels Where Model.Reference.Equals(VoiceModelReference, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
    If VoiceModel Is Nothing Then VoiceModel = AllElevenLabsVoiceModels.FirstOrDefault
    If VoiceModel IsNot Nothing Then
      If String.IsNullOrWhiteSpace(AiVoiceLinkSettings.ElevenLabsVoiceModelReference) Then
        AiVoiceLinkSettings.ElevenLabsVoiceModelReference = VoiceModel.Reference
      End If
    End If
    ' Is Nothing when the model list is empty.
    SelectedElevenLabsVoiceModel = VoiceModel
  End Function

  Public Async Function LoadAiVoiceLinkSettingsAsync() As Task
    Dim AiVoiceLinkSettings = StationSettings?.AiVoiceLink
    If AiVoiceLinkSettings Is Nothing Then Exit Function

    Using WaitCursor = New WaitCursor()
      ' Local voices are always loaded, Google only when it is the voice source, and Azure or
      ' ElevenLabs only when their key is set. One wait cursor covers the whole batch until every
      ' task finishes.
      Dim Tasks As New List(Of Task) From {LoadLocalVoiceInformationAsync()}
      If AiVoiceLinkSettings.VoiceSource = StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Google Then
        Tasks.Add(DownloadGoogleVoiceInformationAsync(False))
      End If
      If AiVoiceLinkSettings.AzureSubscriptionKey > "" Then
        Tasks.Add(DownloadAzureVoiceInformationAsync(False))
      End If
      If AiVoiceLinkSettings.ElevenLabsApiKey > "" Then
        Tasks.Add(DownloadElevenLabsVoiceInformationAsync(False))
      End If
      Await Task.WhenAll(Tasks)
    End Using
  End Function

#End Region
End Class
