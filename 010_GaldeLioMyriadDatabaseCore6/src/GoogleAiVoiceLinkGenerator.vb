Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports Google.Cloud.TextToSpeech.V1Beta1

''' <summary>
''' A <see cref="AiVoiceLinkGeneratorBase"/> which speaks voice links with Google's Cloud
''' Text-to-Speech voices, signed in with the Google Cloud credentials of the computer.
''' </summary>
Public Class GoogleAiVoiceLinkGenerator
    Inherits AiVoiceLinkGeneratorBase

    Private ReadOnly _AiVoiceSettings As StationSettings.AiVoiceLinkSettingsClass
    Private ReadOnly _Database As MyriadDatabase
    Private ReadOnly _StationId As Integer

    Public Sub New(database As MyriadDatabase, stationId As Integer, avSettings As StationSettings.AiVoiceLinkSettingsClass)
        MyBase.New(database?.FileLocations)
        _Database = database
        _StationId = stationId
        _AiVoiceSettings = avSettings
    End Sub

    Protected Overrides ReadOnly Property CacheFileTitle As String
        Get
            Return "GoogleVoices"
        End Get
    End Property

    Public Overrides Function GetDefaultVoice(allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        Return GetVoiceInfoByReference(_AiVoiceSettings?.GoogleVoiceReference, allVoices)
    End Function

    Public Overrides Function GetDefaultVoiceReference() As String
        Return _AiVoiceSettings?.GoogleVoiceReference
    End Function

    Protected Overrides Async Function DoGetAvailableVoicesWorkAsync() As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
        Try
            Dim client As TextToSpeechClient = Await TextToSpeechClient.CreateAsync()
            Dim response As ListVoicesResponse = Await client.ListVoicesAsync(New ListVoicesRequest)
            Return New ObjectResult(Of List(Of VoicesByLocale))(GroupVoicesByLocale(response.Voices.Select(Function(v) New FullVoiceInformation(v)).ToList))
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the list of available voices from Google", ex, True, False)
            Return New ObjectResult(Of List(Of VoicesByLocale))(msg, ex)
        End Try
    End Function

    Protected Overrides Function DoGetAvailableVoiceModelsWorkAsync() As Task(Of ObjectResult(Of List(Of VoiceModel)))
        Return Task.FromResult(New ObjectResult(Of List(Of VoiceModel)) With {.FailMessage = My.Resources.DatabaseResources.ThisVoiceServiceDoesNotSupportVoiceModelsText})
    End Function

    ''' <summary>
    ''' Has Google speak the item's SSML into a temporary .wav file.
    ''' </summary>
    Public Overrides Async Function RenderAiVoiceLinkAsync(database As MyriadDatabase, stationId As Integer, item As AiVoiceLinkItem, audioFormat As AudioFormat, progress As ProgressItem) As Task(Of RenderResult)
        Dim result As New RenderResult
        Try
            Dim defaultVoice As String = GetDefaultVoiceReference()
            ' Google voice names start with their language code, e.g. "en-GB-Wavenet-A".
            Dim language As String = GetVoiceLanguage(defaultVoice)
            Dim ssml As XElement = CreateSsml(item, defaultVoice, _AiVoiceSettings.VoiceRate, language, "", False, result)
            Dim client As TextToSpeechClient = Await TextToSpeechClient.CreateAsync()
            Dim response As SynthesizeSpeechResponse = Await client.SynthesizeSpeechAsync(New SynthesisInput With {.Ssml = ssml.ToString},
                                                                                         New VoiceSelectionParams With {.LanguageCode = language, .Name = If(defaultVoice, "")},
                                                                                         New AudioConfig With {.AudioEncoding = AudioEncoding.Linear16})
            result.DestinationFileName = GetTemporaryAudioFileName(".wav")
            File.WriteAllBytes(result.DestinationFileName, response.AudioContent.ToByteArray())
            result.Result = True
            If progress IsNot Nothing Then progress.Progress = 100
            Return result
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("submitting the speech to the Google Text-to-Speech service", ex, True, False)
            Return New RenderResult(msg, ex) With {.FinalScript = result.FinalScript, .FinalSsml = result.FinalSsml}
        End Try
    End Function

End Class
