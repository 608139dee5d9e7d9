Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports Microsoft.CognitiveServices.Speech

''' <summary>
''' A <see cref="AiVoiceLinkGeneratorBase"/> which speaks voice links with Azure's neural voices,
''' on the station's subscription key and region.
''' </summary>
Public Class AzureAiVoiceLinkGenerator
    Inherits AiVoiceLinkGeneratorBase

    Private ReadOnly _AiVoiceSettings As StationSettings.AiVoiceLinkSettingsClass

    Public Sub New(avSettings As StationSettings.AiVoiceLinkSettingsClass, fileLocations As SharedSettings.FileLocationsClass)
        MyBase.New(fileLocations)
        _AiVoiceSettings = avSettings
    End Sub

    Protected Overrides ReadOnly Property CacheFileTitle As String
        Get
            Return "AzureVoices"
        End Get
    End Property

    Public Overrides Function GetDefaultVoice(allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        Return GetVoiceInfoByReference(_AiVoiceSettings?.AzureVoiceReference, allVoices)
    End Function

    Public Overrides Function GetDefaultVoiceReference() As String
        Return _AiVoiceSettings?.AzureVoiceReference
    End Function

    Protected Overrides Async Function DoGetAvailableVoicesWorkAsync() As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
        Try
            Using synthesizer As New SpeechSynthesizer(SpeechConfig.FromSubscription(_AiVoiceSettings.AzureSubscriptionKey, _AiVoiceSettings.AzureRegion), Nothing)
                Dim voicesResult As SynthesisVoicesResult = Await synthesizer.GetVoicesAsync("")
                If voicesResult.Reason <> ResultReason.VoicesListRetrieved Then
                    Return New ObjectResult(Of List(Of VoicesByLocale)) With {.FailMessage = voicesResult.ErrorDetails}
                End If
                Return New ObjectResult(Of List(Of VoicesByLocale))(GroupVoicesByLocale(voicesResult.Voices.Select(Function(v) New FullVoiceInformation(v)).ToList))
            End Using
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the list of available voices from Azure", ex, True, False)
            Return New ObjectResult(Of List(Of VoicesByLocale))(msg, ex)
        End Try
    End Function

    Protected Overrides Function DoGetAvailableVoiceModelsWorkAsync() As Task(Of ObjectResult(Of List(Of VoiceModel)))
        Return Task.FromResult(New ObjectResult(Of List(Of VoiceModel)) With {.FailMessage = My.Resources.DatabaseResources.ThisVoiceServiceDoesNotSupportVoiceModelsText})
    End Function

    ''' <summary>
    ''' Has Azure speak the item's SSML, with the station's style where a section names none, into
    ''' a temporary .wav file. The "nextItem" bookmark gives the position where the next item may
    ''' start.
    ''' </summary>
    Public Overrides Async Function RenderAiVoiceLinkAsync(database As MyriadDatabase, stationId As Integer, item As AiVoiceLinkItem, audioFormat As AudioFormat, progress As ProgressItem) As Task(Of RenderResult)
        Dim result As New RenderResult
        Try
            Dim defaultVoice As String = GetDefaultVoiceReference()
            ' Azure voice names start with their locale, e.g. "en-GB-RyanNeural".
            Dim language As String = GetVoiceLanguage(defaultVoice)
            Dim ssml As XElement = CreateSsml(item, defaultVoice, _AiVoiceSettings.VoiceRate, language, _AiVoiceSettings.AzureVoiceStyle, True, result)
            Dim config As SpeechConfig = SpeechConfig.FromSubscription(_AiVoiceSettings.AzureSubscriptionKey, _AiVoiceSettings.AzureRegion)
            config.SetSpeechSynthesisOutputFormat(SpeechSynthesisOutputFormat.Riff24Khz16BitMonoPcm)
            Using synthesizer As New SpeechSynthesizer(config, Nothing)
                AddHandler synthesizer.BookmarkReached, Sub(sender, e)
                                                            If e.Text = "nextItem" Then result.NextItemStartPosition = TimeSpan.FromTicks(CLng(e.AudioOffset))
                                                        End Sub
                Dim speech As SpeechSynthesisResult = Await synthesizer.SpeakSsmlAsync(ssml.ToString)
                If speech.Reason <> ResultReason.SynthesizingAudioCompleted Then
                    Return New RenderResult("Azure did not complete the speech", Nothing) With {.FinalScript = result.FinalScript, .FinalSsml = result.FinalSsml}
                End If
                result.DestinationFileName = GetTemporaryAudioFileName(".wav")
                File.WriteAllBytes(result.DestinationFileName, speech.AudioData)
            End Using
            result.Result = True
            If progress IsNot Nothing Then progress.Progress = 100
            Return result
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("submitting the speech to the Azure speech service", ex, True, False)
            Return New RenderResult(msg, ex) With {.FinalScript = result.FinalScript, .FinalSsml = result.FinalSsml}
        End Try
    End Function

End Class
