Imports System.IO
Imports GaldeLio.MyriadPublicData.Core.Contribution
Imports Newtonsoft.Json

' The AI system prompt a station downloads from the public data service: kept in a file per
' station under the shared data folder, and put before every GPT request the station makes.
Partial Public Class MyriadLog

    Private Function GetAiSystemPromptFilename() As String
        Dim dataFolder = MyriadDatabase?.FileLocations?.Data
        If String.IsNullOrWhiteSpace(dataFolder) Then Return Nothing
        Return Path.Combine(dataFolder, "AiSystemPrompts", $"Station{StationId}.json")
    End Function

    ''' <summary>
    ''' Stores the prompt as the station's system prompt, replacing any earlier one.
    ''' </summary>
    Public Function WriteAiSystemPromptToFile(prompt As MPDSystemPrompt) As Boolean
        Dim filename = GetAiSystemPromptFilename()
        If filename Is Nothing OrElse prompt Is Nothing Then Return False
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(filename))
            File.WriteAllText(filename, JsonConvert.SerializeObject(prompt))
            Return True
        Catch ex As Exception
            ReportError($"writing the AI system prompt to '{filename}'", ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The station's stored system prompt text; empty when it has none.
    ''' </summary>
    Public Function ReadAiSystemPromptFromFile() As String
        Dim filename = GetAiSystemPromptFilename()
        If filename Is Nothing OrElse Not File.Exists(filename) Then Return ""
        Try
            Return If(JsonConvert.DeserializeObject(Of MPDSystemPrompt)(File.ReadAllText(filename))?.Prompt, "")
        Catch ex As Exception
            ReportError($"reading the AI system prompt from '{filename}'", ex, True)
            Return ""
        End Try
    End Function

End Class
