Imports System.Net.Http
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.Contribution
Imports Newtonsoft.Json

''' <summary>
''' The suite's public data service, read over HTTP at its service location: here, the AI system
''' prompts published for a language.
''' </summary>
Public Class MyriadPublicData

    ''' <summary>
    ''' Where the service is; its address by default.
    ''' </summary>
    Public Shared Property ServiceLocationUrl As String = ServiceInformation.ServiceLocationUrl

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Sub New(database As MyriadDatabase)
        _MyriadDatabase = database
    End Sub

    ''' <summary>
    ''' The system prompts published for the culture (for example "en-GB").
    ''' </summary>
    Public Async Function ReadAvailableAiSystemPromptsAsync(cultureCode As String) As Task(Of ObjectResult(Of List(Of MPDSystemPrompt)))
        Try
            Dim url = ServiceLocationUrl & ServiceInformation.ReadAiSystemPromptsByCultureUrl.Replace("{culture}", Uri.EscapeDataString(If(cultureCode, "")))
            Using response = Await WebUtilitiesShared.SharedHttpClient.GetAsync(url)
                If Not response.IsSuccessStatusCode Then
                    Return New ObjectResult(Of List(Of MPDSystemPrompt))(Nothing, $"{CInt(response.StatusCode)} {response.ReasonPhrase}")
                End If
                Dim json = Await response.Content.ReadAsStringAsync()
                Return New ObjectResult(Of List(Of MPDSystemPrompt))(If(JsonConvert.DeserializeObject(Of List(Of MPDSystemPrompt))(json), New List(Of MPDSystemPrompt)))
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of List(Of MPDSystemPrompt)) With {.Exception = ex}
        End Try
    End Function

End Class
