' The captions the media browser's item template shows before a media item's details.
Public NotInheritable Class MediaEngineText

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property MediaId As String
        Get
            Return My.Resources.MediaResources.MediaIdColonText
        End Get
    End Property

    Public Shared ReadOnly Property Description As String
        Get
            Return My.Resources.GeneralResources.DescriptionColonText
        End Get
    End Property

    Public Shared ReadOnly Property StartAt As String
        Get
            Return "Last started:"
        End Get
    End Property

End Class
