''' <summary>
''' Holds one locale, its language name and the voices available for it.
''' </summary>
Public Class VoicesByLocale
    Public Property Locale As String
    Public Property Language As String
    Public Property Voices As List(Of FullVoiceInformation)
End Class
