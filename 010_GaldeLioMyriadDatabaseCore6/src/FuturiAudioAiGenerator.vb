' Stand-in for the link to Futuri's Audio AI service, whose programming interface cannot be reached
' from here: the audio of a break note that was sent to it is fetched from the address it gave
' (kept as the log item's media external reference), as a plain download; the list of available
' break notes needs the service itself, so it is always refused.
Imports System.IO
Imports System.Net.Http
Imports GaldeLio.Common6

Public Class FuturiAudioAiGenerator

    Private ReadOnly _Database As MyriadDatabase
    Private ReadOnly _StationId As Integer

    Public Sub New(database As MyriadDatabase, stationId As Integer)
        _Database = database
        _StationId = stationId
    End Sub

    ''' <summary>
    ''' Downloads the break note's audio to a temporary file, named in the result's
    ''' DestinationFileName. An address that is not http(s) fails without a download.
    ''' </summary>
    Public Async Function DownloadFileAsync(logItem As LogItem, item As AiVoiceLinkItem, progress As ProgressItem) As Task(Of AiVoiceLinkGeneratorBase.RenderResult)
        Dim address As String = logItem?.MediaExternalReference
        If Not (address > "" AndAlso address.StartsWith("http", StringComparison.InvariantCultureIgnoreCase)) Then
            Return New AiVoiceLinkGeneratorBase.RenderResult("The breaknote has not been submitted to the Futuri service", Nothing)
        End If
        Try
            Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & Path.GetExtension(New Uri(address).AbsolutePath))
            Using client As New HttpClient
                Using response = Await client.GetAsync(address)
                    response.EnsureSuccessStatusCode()
                    Using output = File.Create(fileName)
                        Await response.Content.CopyToAsync(output)
                    End Using
                End Using
            End Using
            If progress IsNot Nothing Then progress.Progress = 100
            Return New AiVoiceLinkGeneratorBase.RenderResult With {.Result = True, .DestinationFileName = fileName, .FinalScript = item?.GetScriptText}
        Catch ex As Exception
            Return New AiVoiceLinkGeneratorBase.RenderResult(___BRDebug.ReportError("downloading the breaknote audio from Futuri", ex, True, False), ex)
        End Try
    End Function

    ''' <summary>
    ''' The break notes the station has on the service, by reference. The service cannot be
    ''' reached from here, so this always fails.
    ''' </summary>
    Public Function DownloadAvailableBreaknotesAsync(progress As ProgressItem) As Task(Of ObjectResult(Of Dictionary(Of String, String)))
        Return Task.FromResult(New ObjectResult(Of Dictionary(Of String, String)) With {.FailMessage = "The Futuri Audio AI service is not available"})
    End Function

End Class
