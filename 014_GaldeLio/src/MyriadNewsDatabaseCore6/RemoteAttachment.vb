' Describes one attachment: where it lives remotely, where a local temporary copy sits, its MIME
' type, its references and any exception met while handling it.
Option Explicit On

Namespace MyriadNewsDatabaseCore6
<Serializable>
Public Class RemoteAttachment

    ''' <summary>
    ''' The three location and type strings start empty rather than Nothing. ExternalReference and
    ''' UniqueReference still start as Nothing.
    ''' </summary>
    Public Sub New()
        RemoteLocation = ""
        LocalTempLocation = ""
        MimeType = ""
    End Sub
    Public Property RemoteLocation As String
    Public Property LocalTempLocation As String
    Public Property MimeType As String
    Public Property ExternalReference As String
    Public Property UniqueReference As String
    Public Property ExceptionObject As Exception

    Public Property MediaId As Integer
    Public Property StoryReference As Integer

End Class
End Namespace
