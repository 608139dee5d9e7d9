' Declares the news service calls: opening and closing a news database; reading, writing,
' archiving and searching stories and bulletins; managing story image attachments; reading
' categories, priorities, settings and edit history; and publishing stories to send-to locations.
' Most calls are asynchronous and wrap their answer in a result type, but GetNewNewsStory and
' GetNewsDatabaseCompatibilityLevel return directly. Story and bulletin searches return the
' INewsDatabase result types instead of an ObjectResult list.
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports System.Threading.Tasks
Imports GaldeLio.Common6

Namespace News
Public Interface INewsSr

    ''' <summary>
    ''' Adds to the boolean outcome the id of the station that was opened and the active user
    ''' sessions.
    ''' </summary>
    Class OpenNewsDatabaseResult : Inherits BooleanResult
        Public Property OpenStationId As Integer
        Public Property ActiveUserLocations As List(Of ActiveUserLocations)

        Sub New()
            MyBase.new
        End Sub

        Sub New(result As Boolean)
            MyBase.new(result)
        End Sub

        ''' <summary>
        ''' Assigns Result and FailMessage directly rather than through a base constructor, unlike
        ''' the other overloads.
        ''' </summary>
        Sub New(result As Boolean, failMessage As String)
            Me.Result = result
            Me.FailMessage = failMessage
        End Sub

        Sub New(result As Boolean, ex As Exception)
            MyBase.new(result, ex)
        End Sub
    End Class

    ''' <summary>
    ''' Each value matches the number in its name; None is zero.
    ''' </summary>
    Enum NewsDatabaseCompatibilityLevelEnum
        None = 0
        News4 = 4
        News6 = 6
    End Enum

    Class MyriadNewsUserInfo
        Public Property UserReference As Integer
        Public Property Name As String
        Public Property LoginName As String
        Public Property IsEditor As Boolean
    End Class

    ''' <summary>
    ''' Each instance holds one session's id and UTC start time; OpenNewsDatabaseResult carries a
    ''' list of them.
    ''' </summary>
    Class ActiveUserLocations
        Public Property SessionId As String
        Public Property SessionStartUtc As Date
    End Class

    ''' <summary>
    ''' Opens a news database by name; the result reports the station id it opened under and the
    ''' active user sessions.
    ''' </summary>
    Function OpenNewsDatabase(dbName As String) As Task(Of OpenNewsDatabaseResult)
    Function CloseNewsDatabase() As Task(Of VoidResult)

    Function GetNewNewsStory() As ObjectResult(Of Story)

    Function ReadNewsStory(reference As Integer) As Task(Of ObjectResult(Of Story))
    ''' <summary>
    ''' Returns an IntegerResult, whereas the delete and archive calls return only success as a
    ''' BooleanResult.
    ''' </summary>
    Function WriteNewsStory(story As Story) As Task(Of IntegerResult)
    Function DeleteNewsStory(reference As Integer) As Task(Of BooleanResult)
    Function ArchiveNewsStory(reference As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' Attachments are addressed by story reference plus filename; adding one sends the raw bytes
    ''' and returns a StringResult.
    ''' </summary>
    Function AddNewsStoryImageAttachment(storyReference As Integer, filename As String, data As Byte()) As Task(Of StringResult)
    Function ReadNewsStoryImageAttachment(storyReference As Integer, filename As String) As Task(Of ObjectResult(Of Byte()))
    Function ReadNewsStoryImageAttachmentInfos(storyReference As Integer) As Task(Of ObjectResult(Of List(Of String)))
    Function DeleteNewsStoryImageAttachment(storyReference As Integer, filename As String) As Task(Of BooleanResult)

    Function SearchNewsStories(params As SearchStoriesParams) As Task(Of INewsDatabase.SearchNewsStoriesResults)

    Function ReadNewsStoryCategories() As Task(Of ObjectResult(Of List(Of Category)))
    Function ReadNewsStoryEditHistory(storyReference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))

    Function GetNewsCategoryIcons() As Task(Of ObjectResult(Of Dictionary(Of String, Byte())))
    ''' <summary>
    ''' Takes a category id and answers with a BooleanResult, as do the priority and bulletin
    ''' category checks.
    ''' </summary>
    Function IsNewsStoryCategoryInUse(category As Integer) As Task(Of BooleanResult)
    Function IsNewsStoryPriorityInUse(priority As Integer) As Task(Of BooleanResult)
    Function ReadNewsLocationNames() As Task(Of ObjectResult(Of List(Of String)))
    Function ReadNewsBulletinCategories() As Task(Of ObjectResult(Of List(Of Category)))
    Function IsNewsBulletinCategoryInUse(category As Integer) As Task(Of BooleanResult)

    Function ReadNewsBulletinEditHistory(reference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))
    Function SearchNewsBulletins(params As SearchStoriesParams) As Task(Of INewsDatabase.SearchNewsBulletinsResults)
    Function ReadNewsBulletin(reference As Integer) As Task(Of ObjectResult(Of Bulletins.Bulletin))
    Function WriteNewsBulletin(bulletin As Bulletins.Bulletin) As Task(Of IntegerResult)
    Function DeleteNewsBulletin(reference As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' The Read and Get forms have the same signature and both return NewsDatabaseSettings.
    ''' </summary>
    Function ReadNewsDatabaseSettings() As Task(Of ObjectResult(Of NewsDatabaseSettings))
    Function GetNewsDatabaseSettings() As Task(Of ObjectResult(Of NewsDatabaseSettings))
    Function GetNewsStoryCategories() As Task(Of ObjectResult(Of List(Of Category)))
    Function GetNewsStoryPriorities() As Task(Of ObjectResult(Of List(Of Category)))
    Function GetNewsBulletinCategories() As Task(Of ObjectResult(Of List(Of Category)))

    Function GetNewsSendToLocations() As Task(Of ObjectResult(Of List(Of SendToLocation)))
    Function ReadNewsSendToLocationImage(sendToLocationId As Integer) As Task(Of ObjectResult(Of Byte()))
    ''' <summary>
    ''' Publishes one story to one send-to location, chosen by id, with extra SendToParams.
    ''' </summary>
    Function PublishNewsStoryToSendTo(storyReference As Integer, sendToLocationId As Integer, params As SendToParams) As Task(Of BooleanResult)

    ''' <summary>
    ''' Synchronous, returning the enum wrapped in an EnumResult.
    ''' </summary>
    Function GetNewsDatabaseCompatibilityLevel() As EnumResult(Of NewsDatabaseCompatibilityLevelEnum)

    Function ReadAllAuthorUsers() As Task(Of ObjectResult(Of List(Of MyriadNewsUserInfo)))
    Function ReadAllEditorUsers() As Task(Of ObjectResult(Of List(Of MyriadNewsUserInfo)))
    Function SearchNewsEditHistory(params As SearchNewsEditHistoryParams) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))
End Interface

End Namespace
