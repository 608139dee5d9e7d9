' Defines the news database contract. After OpenDatabaseAsync connects by name and connection
' string for a given application type, it covers categories, priorities, send-to locations,
' stories, bulletins, attachments, edit history and housekeeping until CloseDatabase. Most
' operations return a BooleanResult, IntegerResult, StringResult or ObjectResult, so failures come
' back as values. Story and bulletin searches return paginated result types that record where the
' page starts and whether more follow.
Imports GaldeLio.Common6
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories

Namespace News.Database
Public Interface INewsDatabase

    Function OpenDatabaseAsync(databaseName As String, databaseConnect As String, appType As NewsApplicationTypeEnum, silentMode As Boolean) As Task(Of BooleanResult)
    Sub CloseDatabase()

    ''' <summary>
    ''' Hands the caller a new SqlConnection, which the caller then owns and must dispose.
    ''' </summary>
    Function GetNewDbConnectionAsync() As Task(Of SqlClient.SqlConnection)

    ''' <summary>
    ''' These Get members return synchronously, while the matching Read members below are awaited.
    ''' Both shapes return the same list types.
    ''' </summary>
    Function GetBulletinCategories() As ObjectResult(Of List(Of Category))
    Function GetStoryCategories() As ObjectResult(Of List(Of Category))
    Function GetStoryPriorities() As ObjectResult(Of List(Of Category))

    Function GetSendToLocations() As ObjectResult(Of List(Of SendToLocation))
    Function ReadSendToLocationImageAsync(sendToLocationId As Integer) As Task(Of ObjectResult(Of Byte()))

    Function ReadStoryCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category)))
    Function ReadBulletinCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category)))

    Function ReadSendToLocationsAsync() As Task(Of ObjectResult(Of List(Of SendToLocation)))
    Function ReadStoryPrioritiesAsync() As Task(Of ObjectResult(Of List(Of Category)))
    Function ReadDestinationsAsync() As Task(Of ObjectResult(Of List(Of Category)))

    Property DatabaseSettings As NewsDatabaseSettings
    Property DatabaseDescription As DatabaseDescription
    Function GetDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings))
    Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings))
    Function WriteDatabaseSettingsAsync(settings As NewsDatabaseSettings) As Task(Of BooleanResult)
    Function WriteStoryCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult)
    Function WriteBulletinCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult)
    Function WriteStoryPrioritiesAsync(priorities As List(Of Category)) As Task(Of BooleanResult)

    Function ReadStoryImageAttachmentInfosAsync(storyReference As Integer) As Task(Of ObjectResult(Of List(Of String)))
    Function ReadStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of ObjectResult(Of Byte()))
    Function AddStoryImageAttachmentAsync(storyReference As Integer, filename As String, data As Byte()) As Task(Of StringResult)
    Function DeleteStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of BooleanResult)
    Function ReadStoryEditHistoryAsync(storyReference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))
    Function ReadBulletinEditHistoryAsync(reference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))
    Function GetCategoryIcons() As Task(Of ObjectResult(Of Dictionary(Of String, Byte())))
    Function IsNewsCategoryInUseAsync(category As Integer) As Task(Of BooleanResult)
    Function IsNewsPriorityInUseAsync(priority As Integer) As Task(Of BooleanResult)
    Function IsBulletinCategoryInUseAsync(category As Integer) As Task(Of BooleanResult)
    Function SearchStoriesAsync(params As SearchStoriesParams) As Task(Of SearchNewsStoriesResults)
    Function SearchNewsStoriesEditHistoryAsync(params As SearchNewsEditHistoryParams) As Task(Of ObjectResult(Of List(Of EditHistoryItem)))

    Function ReadStoryAsync(reference As Integer) As Task(Of ObjectResult(Of Story))
    Function ReadNewsLocationNames() As Task(Of ObjectResult(Of List(Of String)))
    ''' <summary>
    ''' updateMediaItems tells the write whether to process the story's media items as well; the
    ''' returned IntegerResult carries an integer from the write.
    ''' </summary>
    Function WriteStoryAsync(story As Story, updateMediaItems As Boolean) As Task(Of IntegerResult)
    Function DeleteStoryAsync(reference As Integer) As Task(Of BooleanResult)
    Function ArchiveStoryAsync(reference As Integer) As Task(Of BooleanResult)
    Function GetNewStory() As ObjectResult(Of Story)
    Function PublishNewsStoryToSendToAsync(storyReference As Integer, sendToLocationId As Integer, params As SendToParams) As Task(Of BooleanResult)

    Function SearchNewsBulletinsAsync(params As SearchStoriesParams) As Task(Of SearchNewsBulletinsResults)

    Function ReadBulletinAsync(reference As Integer) As Task(Of ObjectResult(Of Bulletin))
    Function WriteBulletinAsync(bulletin As Bulletin) As Task(Of IntegerResult)
    Function DeleteBulletinAsync(reference As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' historyDateUtc is expected in UTC, matching the name.
    ''' </summary>
    Function AddToEditHistoryAsync(itemType As NewsItemTypeEnum, reference As Integer, historyDateUtc As Date, notes As String) As Task(Of BooleanResult)
    Function SetLastItemFiledAsync(itemType As NewsItemTypeEnum, itemDate As DateTime) As Task(Of BooleanResult)

    Function CanAutoAlterAudio(mediaId As Integer) As BooleanResult
    Function AudioIsInCaptureRange(mediaId As Integer) As BooleanResult

    Function ReadTotalNumberStoriesAsync() As Task(Of IntegerResult)

    Function GetStoryCategoryCountAsync() As Task(Of Integer)
    Function StoryCategoryContainsItemsAsync(category As Category) As Task(Of Boolean)
    Function DestinationContainsItemsAsync(category As Category) As Task(Of Boolean)
    Function GetCategoryByReference(reference As Integer) As Category
    ''' <summary>
    ''' Takes reference and category as inputs and passes its answer back through the ByRef
    ''' categoryOut.
    ''' </summary>
    Sub FindCategory(reference As Integer, category As Category, ByRef categoryOut As Category)
    Function DeleteNewsStoryMediaAttachmentAsync(mediaId As Integer) As Task(Of BooleanResult)
    Function ArchiveAudioAsync(storyReference As Integer, mediaIds As List(Of Integer), silentMode As Boolean) As Task
    Function DoHouseKeepingAsync(silentMode As Boolean) As Task
    ''' <summary>
    ''' Although named Async, this is a Sub that returns no Task, so callers cannot await it or see
    ''' its failures.
    ''' </summary>
    Sub SendDatabaseStatisticsAsync(sharedProps As Dictionary(Of String, String), silentMode As Boolean)

    ''' <summary>
    ''' Extends ObjectResult with paging data. ResultsStartOffset is where this page begins in the
    ''' full result set, and MoreResultsAvailable tells the caller whether to request another page.
    ''' Each constructor passes its arguments unchanged to the base.
    ''' </summary>
    Class PaginatedResults(Of TList)
        Inherits ObjectResult(Of TList)
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal result As TList, ByVal failMessage As String)
            MyBase.New(result, failMessage)
        End Sub
        Public Sub New(ByVal ex As Exception)
            MyBase.New(ex)
        End Sub
        Public Property ResultsStartOffset As Integer
        Public Property MoreResultsAvailable As Boolean
    End Class

    ''' <summary>
    ''' Provides only the empty and result-with-message constructors. Unlike the bulletin results,
    ''' it has no exception constructor.
    ''' </summary>
    Class SearchNewsStoriesResults
        Inherits PaginatedResults(Of List(Of StoryInfo))
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal result As List(Of StoryInfo), ByVal failMessage As String)
            MyBase.New(result, failMessage)
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a page of BulletinInfo. The exception constructor lets a failed search return a result
    ''' instead of throwing.
    ''' </summary>
    Class SearchNewsBulletinsResults
        Inherits PaginatedResults(Of List(Of BulletinInfo))
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal result As List(Of BulletinInfo), ByVal failMessage As String)
            MyBase.New(result, failMessage)
        End Sub
        Public Sub New(ByVal ex As Exception)
            MyBase.New(ex)
        End Sub
    End Class
End Interface
End Namespace
