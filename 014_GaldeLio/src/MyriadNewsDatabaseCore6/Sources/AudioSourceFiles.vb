' An audio source for news that only records the given news source when it is initialised.
' Fetching new audio files finishes at once and leaves the story list unchanged, and closing also
' finishes at once with no other work.
Imports GaldeLio.MyriadDatabaseCore6.News

Namespace MyriadNewsDatabaseCore6.Sources
Public Class AudioSourceFiles
    Inherits NewsSourceAudioBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Async Function InitialiseAsync(source As NewsSource) As Task
        Me.Source = source
        Await Task.CompletedTask
    End Function

    Public Overrides Async Function GetNewAudioFilesAsync(source As NewsSource, stories As List(Of MyriadDatabaseCore6.News.Stories.Story), cancellationToken As Threading.CancellationToken) As Task
        Await Task.CompletedTask
    End Function

    Public Overrides Async Function CloseAsync() As Task
        Await Task.CompletedTask
    End Function

End Class
End Namespace
