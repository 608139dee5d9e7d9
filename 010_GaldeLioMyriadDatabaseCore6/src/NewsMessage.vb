' Carries a news-source command or settings change as a MessageBase, identifying the affected
' source by number or by string.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.ServiceMessaging

Public Class NewsMessage
    Inherits MessageBase

    Public Enum SettingsTypeEnum
        NewsSourceSettings = &H401
        NewsAddSource = &H402
        NewsCheckSource = &H403
        NewsStartSource = &H404
        NewsStopSource = &H405
        NewsDeleteSource = &H406
        NewsDatabaseSettings = &H407
    End Enum

    Public Property SettingsType As SettingsTypeEnum
    Public Property SourceReference As Integer
    Public Property SourceReferenceString As String

    Public Overrides Function ToString() As String
        ' A non-empty SourceReferenceString wins. Otherwise NewsStopSource with reference 5
        ' renders as "NewsStopSource(5)".
        If SourceReferenceString > "" Then Return SettingsType.ToString & "(" & SourceReferenceString & ")"
        Return SettingsType.ToString & "(" & SourceReference & ")"
    End Function
End Class
