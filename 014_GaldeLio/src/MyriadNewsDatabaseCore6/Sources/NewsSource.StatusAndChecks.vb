' Holds the status values a news source can report, and a wrapper that runs the new-story check so
' that failures are logged rather than thrown and the progress display is cleared whatever the
' outcome.
#Region "Imports"

Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Categories
Imports GaldeLio.MyriadDatabaseCore6.News.NewsPriorities
Imports GaldeLio.MyriadDatabaseCore6.News.Sources.Collections
Imports GaldeLio.MyriadDatabaseCore6.News.Sources
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports FluentFTP

#End Region
Namespace MyriadNewsDatabaseCore6.Sources
Partial Public Class NewsSource

#Region "Enumerations"

    Public Enum StatusEnum
        Stopping
        Stopped
        Active
        SourceIsInvalid
        SourceIsUnavailable
    End Enum

#End Region
#Region "Public Events"


#End Region
#Region "Private Methods"


#End Region
#Region "Working with Stories"


#End Region
#Region "Checking for New Stories during Service"

    ''' <summary>
    ''' Callers awaiting this task never see an exception from the check, because it is caught here.
    ''' </summary>
    Private Async Function CheckForNewStoriesAndResetProgressAsync() As Task
        Try
            Await CheckForNewStoriesAsync()
        Catch ex As Exception
            ' Only the exception message is logged, not its stack trace.
            AddToLog("An error occurred while checking for new Stories: " & ex.Message)
        Finally
            ' The Finally block resets progress and caption even when the check throws.
            Progress.CurrentActionProgress = 0
            Progress.MultiLineCaption = Nothing
        End Try
    End Function

#End Region
#Region "FTP-Specific Functions"


#End Region
End Class

End Namespace
