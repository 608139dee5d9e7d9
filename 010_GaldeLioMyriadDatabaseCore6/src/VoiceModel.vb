''' <summary>
''' Holds a voice model's reference, name and description, optionally copied from an ElevenLabs
''' model, plus a summary that JSON serialization skips.
''' </summary>
Public Class VoiceModel
    Public Sub New()

    End Sub

    Public Sub New(fromElevenLabsModel As ElevenLabs.Models.Model)
        ' A Nothing model leaves all three properties empty.
        If fromElevenLabsModel Is Nothing Then Return
        Reference = fromElevenLabsModel.Id
        DisplayName = If(fromElevenLabsModel.Name, "")
        Description = If(fromElevenLabsModel.Description, "")
    End Sub

    <Newtonsoft.Json.JsonIgnore> ReadOnly Property Summary As String
        Get
            ' The quoted description is appended only when it is non-empty, so name Multi with
            ' description Fast gives Multi ("Fast").
            Return $"{DisplayName}" & If(Description > "", $" (""{Description}"")", "")
        End Get
    End Property

    Property Reference As String = ""
    Property DisplayName As String = ""
    Property Description As String = ""

End Class
