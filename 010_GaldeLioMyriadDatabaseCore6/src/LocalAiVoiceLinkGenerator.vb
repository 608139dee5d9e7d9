Imports System.Speech.Synthesis
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

''' <summary>
''' A <see cref="AiVoiceLinkGeneratorBase"/> which speaks voice links with the voices installed on
''' this computer.
''' </summary>
Public Class LocalAiVoiceLinkGenerator
    Inherits AiVoiceLinkGeneratorBase

    Private ReadOnly _AiVoiceSettings As StationSettings.AiVoiceLinkSettingsClass

    Public Sub New(avSettings As StationSettings.AiVoiceLinkSettingsClass, fileLocations As SharedSettings.FileLocationsClass)
        MyBase.New(fileLocations)
        _AiVoiceSettings = avSettings
    End Sub

    ''' <summary>
    ''' The installed voices differ from one computer to the next, so they are not cached.
    ''' </summary>
    Protected Overrides ReadOnly Property CacheFileTitle As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides Function GetDefaultVoice(allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        Return GetVoiceInfoByReference(_AiVoiceSettings?.LocalVoiceReference, allVoices)
    End Function

    Public Overrides Function GetDefaultVoiceReference() As String
        Return _AiVoiceSettings?.LocalVoiceReference
    End Function

    Protected Overrides Function DoGetAvailableVoicesWorkAsync() As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
        Try
            Using synthesizer As New SpeechSynthesizer
                Dim voices As List(Of FullVoiceInformation) = (From v In synthesizer.GetInstalledVoices Where v.Enabled Select New FullVoiceInformation(v.VoiceInfo)).ToList
                Return Task.FromResult(New ObjectResult(Of List(Of VoicesByLocale))(GroupVoicesByLocale(voices)))
            End Using
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the list of voices installed on this computer", ex, True, False)
            Return Task.FromResult(New ObjectResult(Of List(Of VoicesByLocale))(msg, ex))
        End Try
    End Function

    Protected Overrides Function DoGetAvailableVoiceModelsWorkAsync() As Task(Of ObjectResult(Of List(Of VoiceModel)))
        Return Task.FromResult(New ObjectResult(Of List(Of VoiceModel)) With {.FailMessage = My.Resources.DatabaseResources.ThisVoiceServiceDoesNotSupportVoiceModelsText})
    End Function

    ''' <summary>
    ''' Speaks the item's SSML into a temporary .wav file. The "nextItem" bookmark gives the
    ''' position where the next item may start.
    ''' </summary>
    Public Overrides Function RenderAiVoiceLinkAsync(database As MyriadDatabase, stationId As Integer, item As AiVoiceLinkItem, audioFormat As AudioFormat, progress As ProgressItem) As Task(Of RenderResult)
        Return Task.Run(Function()
                            Dim result As New RenderResult
                            Try
                                Dim ssml As XElement = CreateSsml(item, GetDefaultVoiceReference(), _AiVoiceSettings.VoiceRate, Globalization.CultureInfo.CurrentCulture.Name, "", False, result)
                                Dim fileName As String = GetTemporaryAudioFileName(".wav")
                                Using synthesizer As New SpeechSynthesizer
                                    AddHandler synthesizer.BookmarkReached, Sub(sender, e)
                                                                                If e.Bookmark = "nextItem" Then result.NextItemStartPosition = e.AudioPosition
                                                                            End Sub
                                    synthesizer.SetOutputToWaveFile(fileName)
                                    synthesizer.SpeakSsml(ssml.ToString)
                                End Using
                                result.DestinationFileName = fileName
                                result.Result = True
                                If progress IsNot Nothing Then progress.Progress = 100
                                Return result
                            Catch ex As Exception
                                Dim msg = BRDebug.ReportError("speaking the AI Voice Link with a voice on this computer", ex, True, False)
                                Return New RenderResult(msg, ex)
                            End Try
                        End Function)
    End Function

End Class
