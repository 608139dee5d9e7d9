' Carries one incoming story in the form recorded by Type: a Story object or text, with any audio
' files and attachments, its reference strings and any exception met while handling it.
Namespace MyriadNewsDatabaseCore6
Public Class NewStoryInfo

    Public Enum NewStoryTypeEnum As Integer
        StoryObject = 0
        StoryText = 1
        StoryLink = 2
    End Enum

    Public Property StoryObject As GaldeLio.MyriadDatabaseCore6.News.Stories.Story
    Public Property StoryText As String
    Public Property Type As NewStoryTypeEnum
    ''' <summary>
    ''' Both lists start empty rather than Nothing, so callers can add to them straight away.
    ''' </summary>
    Public Property AudioFiles As New List(Of RemoteAttachment)
    Public Property Attachments As New List(Of RemoteAttachment)
    Public Property ExternalReference As String
    Public Property SourceItem As String
    Public Property UniqueReference As String
    Public Property ExceptionObject As Exception

End Class
End Namespace
