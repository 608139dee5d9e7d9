''' <summary>
''' Holds a header string and a list of sections; Sections stays Nothing until assigned.
''' </summary>
Public Class AiVoiceLinkTemplateInformation
    Public Property Header As String
    Public Property Sections As List(Of AiVoiceLinkSection)
End Class
