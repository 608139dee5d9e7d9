' Looks up story information by either an integer reference or a GUID. Each public overload
' rejects its own invalid key with Nothing, then hands off to the two-argument ReadStoryInfoAsync,
' filling the other key with a blank value. Both overloads log entry and exit through the debug
' tracer.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Templates
Imports GaldeLio.MyriadDatabaseCore6.News.Rundowns
Imports GaldeLio.MyriadDatabaseCore6.News.Items
Imports GaldeLio.MyriadDatabaseCore6.News.Scripts
Imports GaldeLio.MyriadDatabaseCore6.News.Profiles
Imports HtmlAgilityPack
Imports System.Web

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements INewsDatabase, INotifyPropertyChanged

    Public Async Function ReadStoryInfoAsync(reference As Integer) As Task(Of StoryInfo)
        ___BRDebug.EnterMethod2(DebugMode.News, String.Format("Reference: {0}", reference), "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 876)

        ' Zero and negative references return Nothing without a lookup. The exit trace is written
        ' first so each traced entry has a matching exit.
        If reference <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.News, "Story ID not valid", "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 879)
            Return Nothing
        End If

        ' The reference is paired with Guid.Empty, the value the GUID overload treats as invalid,
        ' so only the reference carries a usable key. For example, 42 becomes (42, Guid.Empty).
        Dim info As StoryInfo = Await ReadStoryInfoAsync(reference, Guid.Empty)

        ___BRDebug.ExitMethod2(DebugMode.News, "", "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 885)
        Return info
    End Function

    Public Async Function ReadStoryInfoAsync(guid As Guid) As Task(Of StoryInfo)
        ___BRDebug.EnterMethod2(DebugMode.News, String.Format("guid: {0}", guid), "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 890)

        ' Only Guid.Empty is rejected here, and any other GUID is passed on unchanged.
        If guid = Guid.Empty Then
            ___BRDebug.ExitMethod2(DebugMode.News, "Story GUID not valid", "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 893)
            Return Nothing
        End If

        ' Reference 0 fills the integer slot, mirroring the first overload. That overload rejects
        ' 0 itself, so 0 never stands for a real reference here.
        Dim info As StoryInfo = Await ReadStoryInfoAsync(0, guid)

        ___BRDebug.ExitMethod2(DebugMode.News, "", "ReadStoryInfoAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Stories.vb", 899)
        Return info
    End Function

End Class
End Namespace
