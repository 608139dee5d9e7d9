' Holds a display name paired with a file name for one news source configuration.
Namespace MyriadNewsDatabaseCore6
    Public Class NewsSourceConfigFileInfo
        Public Sub New(name As String, filename As String)
            Me.Name = name
            Me.Filename = filename
        End Sub
        Public Property Name As String
        Public Property Filename As String
    End Class
End Namespace
