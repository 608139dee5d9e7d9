Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4

''' <summary>
''' The categories of a News SE v4 story that the v4 code compares by number.
''' </summary>
Friend Enum StoryCategoryEnum
    Archive = DefaultStoryCategoryKeyEnum.Archive
End Enum

''' <summary>
''' A News SE (v4) news database opened for import: its connection, settings (kept by name, as the
''' v6 database keeps them), category trees (v4 tables keyed on ItemNumber/ParentItemNumber) and
''' priorities. It holds no news sources.
''' </summary>
Partial Public Class MyriadNewsDatabase4

    Private _FileLocations As SharedSettings.FileLocationsClass
    Private _DatabaseConnectionString As String
    Private _DatabaseDescription As DatabaseDescription
    Private _DatabaseSettings As NewsDatabaseSettings
    Private _MyriadDatabase As MyriadDatabase
    Private _StoryCategories As List(Of Category)
    Private _BulletinCategories As List(Of Category)
    Private _StoryPriorities As List(Of Category)
    Private _SendToLocations As New List(Of SendToLocation)
    Private _CategoryIcons As New Dictionary(Of String, Byte())

    Public Sub New(fileLocations As SharedSettings.FileLocationsClass)
        _FileLocations = fileLocations
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The directory's signed-in contact, who is named in the edit history.
    ''' </summary>
    Public Property CurrentUser As Directory6.Contact

    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            _MyriadDatabase = value
        End Set
    End Property

    Public Property DatabaseSettings As NewsDatabaseSettings Implements INewsDatabase.DatabaseSettings
        Get
            Return _DatabaseSettings
        End Get
        Set(value As NewsDatabaseSettings)
            _DatabaseSettings = value
            NotifyPropertyChanged(NameOf(DatabaseSettings))
        End Set
    End Property

    Public Property DatabaseDescription As DatabaseDescription Implements INewsDatabase.DatabaseDescription
        Get
            Return _DatabaseDescription
        End Get
        Set(value As DatabaseDescription)
            _DatabaseDescription = value
        End Set
    End Property
#End Region

#Region "Open and close"
    ''' <summary>
    ''' Opens the named v4 database on the server and reads its settings and categories.
    ''' </summary>
    Public Async Function OpenDatabaseAsync(databaseName As String, databaseConnect As String, appType As NewsApplicationTypeEnum, useEventLog As Boolean) As Task(Of BooleanResult) Implements INewsDatabase.OpenDatabaseAsync
        Try
            If String.IsNullOrWhiteSpace(databaseName) Then Return New BooleanResult With {.FailMessage = "No database name"}
            If Not Await Databases.CheckDatabaseExistsAsync(databaseConnect, databaseName, Not useEventLog) Then Return New BooleanResult With {.FailMessage = $"News SE database '{databaseName}' does not exist"}
            _DatabaseConnectionString = New SqlConnectionStringBuilder(databaseConnect) With {.InitialCatalog = databaseName}.ConnectionString
            _DatabaseDescription = New DatabaseDescription With {.DBName = databaseName, .DBConnect = databaseConnect}
            Dim settings = Await ReadDatabaseSettingsAsync()
            If settings.Result Is Nothing Then Return New BooleanResult With {.FailMessage = $"Could not read the settings of '{databaseName}'"}
            Return New BooleanResult(True)
        Catch ex As Exception
            AppendException(ex)
            Return New BooleanResult(ex)
        End Try
    End Function

    Public Sub CloseDatabase() Implements INewsDatabase.CloseDatabase
        _DatabaseConnectionString = Nothing
    End Sub

    Public Async Function GetNewDbConnectionAsync() As Task(Of SqlConnection) Implements INewsDatabase.GetNewDbConnectionAsync
        Dim conn As New SqlConnection(_DatabaseConnectionString)
        Await conn.OpenAsync()
        Return conn
    End Function
#End Region

#Region "Settings"
    ''' <summary>
    ''' The settings kept by name, with the v4 category trees and priorities.
    ''' </summary>
    Private Async Function ReadDatabaseSettingsInternalAsync() As Task(Of NewsDatabaseSettings)
        Dim settings As New NewsDatabaseSettings
        Using cn = Await GetNewDbConnectionAsync()
            For Each p In NewsDatabase.SettingProperties()
                Dim stored = DatabaseMethods.ReadSettingFromDatabase(cn, NewsDatabase.SETTING_PREFIX & p.Name, Nothing)
                If stored IsNot Nothing Then p.SetValue(settings, NewsDatabase.SettingFromText(stored, p.PropertyType))
            Next
        End Using
        settings.StoryCategories = ValueOrThrow(Await ReadStoryCategoriesAsync())
        settings.BulletinCategories = ValueOrThrow(Await ReadBulletinCategoriesAsync())
        settings.StoryPriorities = ValueOrThrow(Await ReadStoryPrioritiesAsync())
        settings.SendToLocations = _SendToLocations
        Return settings
    End Function

    Private Async Function WriteDatabaseSettingsInternalAsync(settings As NewsDatabaseSettings) As Task
        Using cn = Await GetNewDbConnectionAsync()
            For Each p In NewsDatabase.SettingProperties()
                DatabaseMethods.WriteSettingToDatabase(cn, NewsDatabase.SETTING_PREFIX & p.Name, NewsDatabase.SettingToText(p.GetValue(settings)), "", True)
            Next
        End Using
        For Each r In {Await WriteStoryCategoriesAsync(settings.StoryCategories), Await WriteBulletinCategoriesAsync(settings.BulletinCategories), Await WriteStoryPrioritiesAsync(settings.StoryPriorities)}
            If r.Exception IsNot Nothing Then Throw r.Exception
        Next
    End Function

    ''' <summary>
    ''' The names of the HTML story templates in the News folder's Templates folder.
    ''' </summary>
    Private Function ReadHtmlTemplateFiles(namesOnly As Boolean) As List(Of String)
        Dim folder = IO.Path.Combine(If(_FileLocations?.News, ""), "Templates")
        If Not IO.Directory.Exists(folder) Then Return New List(Of String)
        Return IO.Directory.GetFiles(folder, "*.htm*").Select(Function(f) If(namesOnly, IO.Path.GetFileName(f), f)).ToList
    End Function

    Private Shared Function ValueOrThrow(Of T)(result As ObjectResult(Of T)) As T
        If result.Exception IsNot Nothing Then Throw result.Exception
        Return result.Result
    End Function
#End Region

#Region "Categories, priorities and send-to locations"
    ''' <summary>
    ''' Adds to parent the v4 categories whose ParentItemNumber is parentNumber, each with its own
    ''' children, in SortKey order; story and bulletin categories share the v4 table layout.
    ''' </summary>
    Private Sub FillNewsStoryCategoriesFromv4DataTableEx(rs As DataTable, parent As Category, parentNumber As Integer, isExpanded As Boolean)
        FillNewsCategoriesFromv4DataTableEx(rs, parent, parentNumber, isExpanded)
    End Sub

    Private Sub FillNewsCategoriesFromv4DataTableEx(rs As DataTable, parent As Category, parentNumber As Integer, isExpanded As Boolean)
        ' Top categories have no parent: 0 or NULL.
        For Each row In rs.Select($"ISNULL(ParentItemNumber, 0) = {parentNumber.ToInvariantString}", "SortKey")
            Dim cat As New Category With {
                .Reference = CInt(row("ItemNumber")),
                .ParentCategory = parentNumber,
                .SortKey = SafeField(Of Integer)(row, "SortKey"),
                .Description = SafeField(Of String)(row, "Description"),
                .BackColour = SafeField(Of Integer)(row, "BackColour"),
                .ForeColour = SafeField(Of Integer)(row, "ForeColour"),
                .KillHours = SafeField(Of Integer)(row, "KillHours"),
                .UserLong = SafeField(Of Integer)(row, "UserLong"),
                .DefaultCategoryKey = CType(SafeField(Of Integer)(row, "DefaultCategoryKey"), DefaultStoryCategoryKeyEnum),
                .IconReference = SafeField(Of String)(row, "IconReference"),
                .IsExpanded = isExpanded}
            If cat.Reference <> parentNumber Then FillNewsCategoriesFromv4DataTableEx(rs, cat, cat.Reference, isExpanded)
            cat.IsEdited = False
            parent.Categories.Add(cat)
        Next
    End Sub

    Private Sub GetDescendantCategories(category As Category, ByRef outCategories As List(Of Integer))
        outCategories.AddRange(category.GetSelfAndDescendants.Select(Function(c) c.Reference))
    End Sub

    ''' <summary>
    ''' Whether the story's audio of this attachment is to be rewritten with the story: it still
    ''' names an audio item (a media ID above zero).
    ''' </summary>
    Private Function MediaAttachmentRemoved(attachment As StoryMediaAttachment) As Boolean
        Return attachment IsNot Nothing AndAlso attachment.MediaId > 0
    End Function

    Private Shared Function SafeField(Of T)(row As DataRow, column As String) As T
        If Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return Nothing
        Return CType(row(column), T)
    End Function

    Public Async Function ReadStoryPrioritiesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadStoryPrioritiesAsync
        Try
            Dim priorities As New List(Of Category)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT [ID], [Description], [BackColour] FROM [StoryPriorities] ORDER BY [ID]", cn)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        Dim p As New Category With {.Reference = reader.SafeItem(Of Integer)("ID", 0), .Description = reader.SafeItem("Description", ""), .BackColour = reader.SafeItem(Of Integer)("BackColour", 0)}
                        p.IsEdited = False
                        priorities.Add(p)
                    Loop
                End Using
            End Using
            _StoryPriorities = priorities
            Return New ObjectResult(Of List(Of Category))(priorities)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of Category))(ex)
        End Try
    End Function

    Public Function GetStoryCategories() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetStoryCategories
        Return New ObjectResult(Of List(Of Category))(_StoryCategories)
    End Function

    Public Function GetBulletinCategories() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetBulletinCategories
        Return New ObjectResult(Of List(Of Category))(_BulletinCategories)
    End Function

    Public Function GetStoryPriorities() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetStoryPriorities
        Return New ObjectResult(Of List(Of Category))(_StoryPriorities)
    End Function

    ''' <summary>
    ''' A News SE database keeps no send-to locations of its own: those given with its settings.
    ''' </summary>
    Public Async Function ReadSendToLocationsAsync() As Task(Of ObjectResult(Of List(Of SendToLocation))) Implements INewsDatabase.ReadSendToLocationsAsync
        Await Task.CompletedTask
        Return New ObjectResult(Of List(Of SendToLocation))(_SendToLocations)
    End Function

    Public Function GetSendToLocations() As ObjectResult(Of List(Of SendToLocation)) Implements INewsDatabase.GetSendToLocations
        Return New ObjectResult(Of List(Of SendToLocation))(_SendToLocations)
    End Function
#End Region

#Region "Stories and audio"
    Public Function GetNewStory() As ObjectResult(Of Story) Implements INewsDatabase.GetNewStory
        Dim s As New Story With {.Author = CurrentUser?.Name, .GUID = Guid.NewGuid}
        If DatabaseSettings IsNot Nothing Then s.WordsPerMinute = DatabaseSettings.ReadWordsPerMinute
        If _FileLocations IsNot Nothing Then s.AttachmentBase = IO.Path.Combine(_FileLocations.News, "StoryFiles")
        Return New ObjectResult(Of Story)(s)
    End Function

    Public Async Function ReadNewsLocationNames() As Task(Of ObjectResult(Of List(Of String))) Implements INewsDatabase.ReadNewsLocationNames
        Try
            Dim result As New List(Of String)
            Using conn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT DISTINCT [ComputerName] AS Location FROM [EditHistory] ORDER BY [ComputerName]", conn)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        result.Add(DatabaseMethods.SafeItem(reader, "Location", vbNullString))
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of String))(result)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of String))(ex)
        End Try
    End Function

    Public Function AudioIsInCaptureRange(mediaId As Integer) As BooleanResult Implements INewsDatabase.AudioIsInCaptureRange
        If DatabaseSettings Is Nothing Then Return New BooleanResult With {.FailMessage = "No settings"}
        Return New BooleanResult(mediaId >= DatabaseSettings.AudioCaptureRangeStart AndAlso mediaId <= DatabaseSettings.AudioCaptureRangeEnd)
    End Function

    Public Function CanAutoAlterAudio(mediaId As Integer) As BooleanResult Implements INewsDatabase.CanAutoAlterAudio
        If DatabaseSettings Is Nothing OrElse Not DatabaseSettings.UpdateAudioWithStoryDetails Then Return New BooleanResult(False)
        Return AudioIsInCaptureRange(mediaId)
    End Function
#End Region

#Region "News sources: a News SE database holds none"
    Private Const NO_SOURCES As String = "A News SE database holds no news sources"

    Public Async Function ReadNewsSources(locationId As Integer?, silentMode As Boolean) As Task(Of ObjectResult(Of List(Of NewsSource))) Implements INewsSr6.ReadNewsSources
        Await Task.CompletedTask
        Return New ObjectResult(Of List(Of NewsSource))(New List(Of NewsSource))
    End Function

    Public Async Function WriteNewsDatabaseSettings(settings As NewsDatabaseSettings) As Task(Of BooleanResult) Implements INewsSr6.WriteNewsDatabaseSettings
        Return Await WriteDatabaseSettingsAsync(settings)
    End Function

    Public Async Function ReadNewsConfigurationFiles() As Task(Of ObjectResult(Of List(Of SourceTemplateInfo))) Implements INewsSr6.ReadNewsConfigurationFiles
        Await Task.CompletedTask
        Return New ObjectResult(Of List(Of SourceTemplateInfo))(New List(Of SourceTemplateInfo))
    End Function

    Public Async Function ReadNewsSourceConfiguration(template As SourceTemplateInfo) As Task(Of ObjectResult(Of NewsSourceConfiguration)) Implements INewsSr6.ReadNewsSourceConfiguration
        Await Task.CompletedTask
        Return New ObjectResult(Of NewsSourceConfiguration)(Nothing, NO_SOURCES)
    End Function

    Public Async Function DeleteNewsSource(reference As Integer, deleteConfigFile As Boolean, configFile As String) As Task(Of BooleanResult) Implements INewsSr6.DeleteNewsSource
        Await Task.CompletedTask
        Return New BooleanResult(False, NO_SOURCES)
    End Function

    Public Async Function WriteNewsSource(source As NewsSource) As Task(Of IntegerResult) Implements INewsSr6.WriteNewsSource
        Await Task.CompletedTask
        Return New IntegerResult(0, NO_SOURCES)
    End Function

    Public Async Function StartNewsSource(reference As Integer) As Task(Of BooleanResult) Implements INewsSr6.StartNewsSource
        Await Task.CompletedTask
        Return New BooleanResult(False, NO_SOURCES)
    End Function

    Public Async Function StopNewsSource(reference As Integer) As Task(Of BooleanResult) Implements INewsSr6.StopNewsSource
        Await Task.CompletedTask
        Return New BooleanResult(False, NO_SOURCES)
    End Function

    Public Async Function CheckNewsSourceForStories(reference As Integer) As Task(Of BooleanResult) Implements INewsSr6.CheckNewsSourceForStories
        Await Task.CompletedTask
        Return New BooleanResult(False, NO_SOURCES)
    End Function

    Public Async Function AddNewsSource(template As SourceTemplateInfo, source As NewsSource) As Task(Of IntegerResult) Implements INewsSr6.AddNewsSource
        Await Task.CompletedTask
        Return New IntegerResult(0, NO_SOURCES)
    End Function
#End Region

#Region "Members the v6 database also has"
    Public Function GetCategoryByReference(reference As Integer) As Category Implements INewsDatabase.GetCategoryByReference
        Return If(_StoryCategories, New List(Of Category)).SelectMany(Function(c) c.GetSelfAndDescendants).FirstOrDefault(Function(c) c.Reference = reference)
    End Function

    Public Sub FindCategory(reference As Integer, category As Category, ByRef categoryOut As Category) Implements INewsDatabase.FindCategory
        Dim found = category.GetSelfAndDescendants.FirstOrDefault(Function(c) c.Reference = reference)
        If found IsNot Nothing Then categoryOut = found
    End Sub

    Public Async Function GetStoryCategoryCountAsync() As Task(Of Integer) Implements INewsDatabase.GetStoryCategoryCountAsync
        Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT COUNT(*) FROM [StoryCategories]", cn)
            Return CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
        End Using
    End Function

    Public Async Function StoryCategoryContainsItemsAsync(category As Category) As Task(Of Boolean) Implements INewsDatabase.StoryCategoryContainsItemsAsync
        If category Is Nothing OrElse category.Reference <= 0 Then Return False
        Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT TOP 1 [Reference] FROM [Stories] WHERE [Category] = @CategoryID", cn)
            cmd.Parameters.AddWithValue("@CategoryID", category.Reference)
            Return (Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)) IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' A News SE database has no destinations.
    ''' </summary>
    Public Async Function DestinationContainsItemsAsync(category As Category) As Task(Of Boolean) Implements INewsDatabase.DestinationContainsItemsAsync
        Await Task.CompletedTask
        Return False
    End Function

    Public Async Function DeleteNewsStoryMediaAttachmentAsync(mediaId As Integer) As Task(Of BooleanResult) Implements INewsDatabase.DeleteNewsStoryMediaAttachmentAsync
        Try
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("DELETE FROM [StoriesAudio] WHERE [HDReference] = @MediaId", cn)
                cmd.Parameters.AddWithValue("@MediaId", mediaId)
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' A News SE database is opened only to import from: it is not kept, archived or reported on.
    ''' </summary>
    Public Async Function DoHouseKeepingAsync(silentMode As Boolean) As Task Implements INewsDatabase.DoHouseKeepingAsync
        Await Task.CompletedTask
    End Function

    Public Async Function ArchiveAudioAsync(storyReference As Integer, mediaIds As List(Of Integer), silentMode As Boolean) As Task Implements INewsDatabase.ArchiveAudioAsync
        Await Task.CompletedTask
    End Function

    Public Sub SendDatabaseStatisticsAsync(sharedProps As Dictionary(Of String, String), silentMode As Boolean) Implements INewsDatabase.SendDatabaseStatisticsAsync
    End Sub
#End Region

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

End Class

End Namespace
