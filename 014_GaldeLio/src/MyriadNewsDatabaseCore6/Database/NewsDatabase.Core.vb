Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports Category = GaldeLio.MyriadDatabaseCore6.News.Database.Category

Namespace MyriadNewsDatabaseCore6.Database

''' <summary>
''' Opening and closing a news database, its settings (kept by name in its settings table), its
''' category trees, priorities and send-to locations, and the reads the capture and the news
''' programs make of its stories and sources.
''' </summary>
Partial Public Class NewsDatabase

    ''' <summary>
    ''' Settings kept under "Settings." and their property name; the lists have tables of their own.
    ''' </summary>
    Friend Const SETTING_PREFIX As String = "Settings."

    Public Sub New(currentUser As MyriadUser, fileLocations As SharedSettings.FileLocationsClass)
        _CurrentUser = currentUser
        _FileLocations = fileLocations
        MetricsWatcher = New ObjectWatcher(Me)
    End Sub

#Region "Properties"
    Public ReadOnly Property DatabaseName As String
        Get
            Return _DatabaseName
        End Get
    End Property

    Public ReadOnly Property FileLocations As SharedSettings.FileLocationsClass
        Get
            Return If(_FileLocations, SharedSettings?.FileLocations)
        End Get
    End Property

    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            _CurrentUser = value
            NotifyPropertyChanged(NameOf(CurrentUser))
        End Set
    End Property

    Private Property NewsDatabaseDescription As DatabaseDescription Implements INewsDatabase.DatabaseDescription
        Get
            Return _DatabaseDescription
        End Get
        Set(value As DatabaseDescription)
            _DatabaseDescription = value
            NotifyPropertyChanged(NameOf(NewsDatabaseDescription))
        End Set
    End Property

    ''' <summary>
    ''' A value kept by name in the database's settings; "" for one never written.
    ''' </summary>
    Default Public Property Setting(name As String) As String
        Get
            Using cn = GetNewDbConnection()
                Return DatabaseMethods.ReadSettingFromDatabase(cn, name, "")
            End Using
        End Get
        Set(value As String)
            Using cn = GetNewDbConnection()
                DatabaseMethods.WriteSettingToDatabase(cn, name, value, "", True)
            End Using
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Turns a story's body into plain text for its notes and script files.
    ''' </summary>
    Private ReadOnly Property HtmlHelper As HtmlHelper
        Get
            Return NewsDbCoreShared.HtmlHelper
        End Get
    End Property

    ''' <summary>
    ''' The story's plain-text fields with HTML entities (as feeds send them) turned into their
    ''' characters; the HTML fields are left as they are.
    ''' </summary>
    Private Shared Sub HtmlDecodeStory(story As Story)
        story.Title = Net.WebUtility.HtmlDecode(story.Title)
        story.Author = Net.WebUtility.HtmlDecode(story.Author)
        story.WebTitle = Net.WebUtility.HtmlDecode(story.WebTitle)
        story.WebSubTitle = Net.WebUtility.HtmlDecode(story.WebSubTitle)
        story.Cut = Net.WebUtility.HtmlDecode(story.Cut)
        story.OutCue = Net.WebUtility.HtmlDecode(story.OutCue)
    End Sub

#Region "Open and close"
    ''' <summary>
    ''' Opens the named news database on the server: it must exist; its description, settings and
    ''' categories are read, and the capture program starts its housekeeping timer.
    ''' </summary>
    Public Async Function OpenDatabaseAsync(databaseName As String, databaseConnect As String, appType As NewsApplicationTypeEnum, silentMode As Boolean) As Task(Of BooleanResult) Implements INewsDatabase.OpenDatabaseAsync
        EnterMethod2(DebugMode.News, $"Database: {databaseName}")
        Try
            If String.IsNullOrWhiteSpace(databaseName) Then Return New BooleanResult With {.FailMessage = ExitMethod2(DebugMode.News, "No database name")}
            If Not Await Databases.CheckDatabaseExistsAsync(databaseConnect, databaseName, silentMode) Then
                Return New BooleanResult With {.FailMessage = ExitMethod2(DebugMode.News, $"News database '{databaseName}' does not exist")}
            End If
            _DatabaseName = databaseName
            _ServerConnectionString = databaseConnect
            _ApplicationType = appType
            _DatabaseConnectionString = New SqlConnectionStringBuilder(databaseConnect) With {.InitialCatalog = databaseName}.ConnectionString
            CurrentLogin = If(CurrentUser?.Name, Environment.UserName)
            ComputerName = Environment.MachineName

            Using cn = Await GetNewDbConnectionAsync()
                _DatabaseDescription = (Await Databases.ReadDatabaseDescriptionsAsync(cn, silentMode:=silentMode))?.FirstOrDefault
                _MyriadDatabaseName = DatabaseMethods.ReadSettingFromDatabase(cn, "MyriadDatabase.Name", "")
            End Using

            Dim settings = Await ReadDatabaseSettingsAsync()
            If settings.Result Is Nothing Then Return New BooleanResult With {.FailMessage = ExitMethod2(DebugMode.News, $"Could not read the settings of '{databaseName}': {settings.FailOrExceptionMessage}")}

            If FileLocations IsNot Nothing Then CacheCategoryIcons(IO.Path.Combine(FileLocations.News, "Images"), False)

            If appType = NewsApplicationTypeEnum.Capture Then
                _HouseKeepingTimer = New Timers.Timer(UPDATE_LASTACCESSED_INTERVALSECS * 1000) With {.AutoReset = True}
                _HouseKeepingTimer.Start()
            End If
            ExitMethod2(DebugMode.News)
            Return New BooleanResult(True)
        Catch ex As Exception
            AppendException2(ex)
            ExitMethod2(DebugMode.News)
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Stops housekeeping and forgets the connection; the database can be opened again.
    ''' </summary>
    Public Sub CloseDatabase() Implements INewsDatabase.CloseDatabase
        _HouseKeepingTimer?.Stop()
        _HouseKeepingTimer?.Dispose()
        _HouseKeepingTimer = Nothing
        _DatabaseConnectionString = Nothing
    End Sub

    Private Function GetNewDbConnection() As SqlConnection
        Dim conn As New SqlConnection(_DatabaseConnectionString)
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Hands a Myriad database log event on to the directory's event log.
    ''' </summary>
    Private Async Sub AddEventToDirectoryAsync(logItem As EventItem)
        Try
            If DirectoryDatabase IsNot Nothing Then Await DirectoryDatabase.AddEventAsync(logItem)
        Catch ex As Exception
            AppendException2(ex)
        End Try
    End Sub
#End Region

#Region "Settings"
    Public Async Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings)) Implements INewsDatabase.ReadDatabaseSettingsAsync
        Try
            Dim settings As New NewsDatabaseSettings
            Using cn = Await GetNewDbConnectionAsync()
                For Each p In SettingProperties()
                    Dim stored = DatabaseMethods.ReadSettingFromDatabase(cn, SETTING_PREFIX & p.Name, Nothing)
                    If stored IsNot Nothing Then p.SetValue(settings, SettingFromText(stored, p.PropertyType))
                Next
            End Using
            settings.StoryCategories = ValueOrThrow(Await ReadCategoriesAsync(CategoryTypeEnum.Story))
            settings.BulletinCategories = ValueOrThrow(Await ReadCategoriesAsync(CategoryTypeEnum.Bulletin))
            settings.Destinations = ValueOrThrow(Await ReadCategoriesAsync(CategoryTypeEnum.Destination))
            settings.StoryPriorities = ValueOrThrow(Await ReadStoryPrioritiesAsync())
            settings.SendToLocations = ValueOrThrow(Await ReadSendToLocationsAsync())
            DatabaseSettings = settings
            Return New ObjectResult(Of NewsDatabaseSettings)(settings)
        Catch ex As Exception
            Return New ObjectResult(Of NewsDatabaseSettings)(ex)
        End Try
    End Function

    Public Async Function GetDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings)) Implements INewsDatabase.GetDatabaseSettingsAsync
        If DatabaseSettings IsNot Nothing Then Return New ObjectResult(Of NewsDatabaseSettings)(DatabaseSettings)
        Return Await ReadDatabaseSettingsAsync()
    End Function

    ''' <summary>
    ''' Writes the settings kept by name, the category trees, priorities and send-to locations.
    ''' </summary>
    Public Async Function WriteDatabaseSettingsAsync(settings As NewsDatabaseSettings) As Task(Of BooleanResult) Implements INewsDatabase.WriteDatabaseSettingsAsync
        If settings Is Nothing Then Return New BooleanResult With {.FailMessage = "No settings"}
        Try
            Using cn = Await GetNewDbConnectionAsync()
                For Each p In SettingProperties()
                    DatabaseMethods.WriteSettingToDatabase(cn, SETTING_PREFIX & p.Name, SettingToText(p.GetValue(settings)), "", True)
                Next
            End Using
            For Each r In {Await WriteCategoriesAsync(CategoryTypeEnum.Story, settings.StoryCategories),
                           Await WriteCategoriesAsync(CategoryTypeEnum.Bulletin, settings.BulletinCategories),
                           Await WriteCategoriesAsync(CategoryTypeEnum.Destination, settings.Destinations),
                           Await WriteStoryPrioritiesAsync(settings.StoryPriorities),
                           Await WriteSendToLocationsAsync(settings.SendToLocations, True)}
                If Not r.Result Then Return r
            Next
            DatabaseSettings = settings
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' The settings' own values: every public read-write property of a plain type, and the fonts.
    ''' </summary>
    Friend Shared Function SettingProperties() As IEnumerable(Of Reflection.PropertyInfo)
        Return GetType(NewsDatabaseSettings).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).
            Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters.Length = 0 AndAlso
                      (p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(String) OrElse
                       p.PropertyType Is GetType(HtmlFont) OrElse p.PropertyType Is GetType(List(Of String))))
    End Function

    Friend Shared Function SettingToText(value As Object) As String
        If value Is Nothing Then Return ""
        If TypeOf value Is HtmlFont Then Return DirectCast(value, HtmlFont).ToJson
        If TypeOf value Is List(Of String) Then Return String.Join(vbLf, DirectCast(value, List(Of String)))
        If TypeOf value Is [Enum] Then Return CInt(value).ToInvariantString
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function SettingFromText(text As String, type As Type) As Object
        If type Is GetType(String) Then Return text
        If type Is GetType(HtmlFont) Then Return HtmlFont.FromJson(text)
        If type Is GetType(List(Of String)) Then Return text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
        If type.IsEnum Then Return [Enum].ToObject(type, Integer.Parse(text, Globalization.CultureInfo.InvariantCulture))
        Return Convert.ChangeType(text, type, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ValueOrThrow(Of T)(result As ObjectResult(Of T)) As T
        If result.Exception IsNot Nothing Then Throw result.Exception
        Return result.Result
    End Function
#End Region

#Region "Categories"
    ''' <summary>
    ''' A category tree from its table: the top categories, each holding its children in order.
    ''' </summary>
    Private Async Function ReadCategoriesAsync(catType As CategoryTypeEnum) As Task(Of ObjectResult(Of List(Of Category)))
        Try
            Dim all As New List(Of Category)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand($"SELECT * FROM {EnumFunctions.GetEnumDescription(catType)} ORDER BY [SortKey], [Reference]", cn)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        all.Add(New Category With {
                            .Reference = reader.SafeItem(Of Integer)("Reference", 0),
                            .ParentCategory = reader.SafeItem(Of Integer)("ParentReference", 0),
                            .SortKey = reader.SafeItem(Of Integer)("SortKey", 0),
                            .Description = reader.SafeItem("Description", ""),
                            .BackColour = reader.SafeItem(Of Integer)("BackColour", 0),
                            .ForeColour = reader.SafeItem(Of Integer)("ForeColour", 0),
                            .KillHours = reader.SafeItem(Of Integer)("KillHours", 0),
                            .ArchiveHours = reader.SafeItem(Of Integer)("ArchiveHours", 0),
                            .UserLong = reader.SafeItem(Of Integer)("UserLong", 0),
                            .DefaultCategoryKey = CType(reader.SafeItem(Of Integer)("DefaultCategoryKey", 0), DefaultStoryCategoryKeyEnum),
                            .IconReference = reader.SafeItem("IconReference", "")})
                    Loop
                End Using
            End Using
            For Each c In all
                c.Categories = all.Where(Function(child) child.ParentCategory = c.Reference AndAlso child IsNot c).ToList
                c.IsEdited = False
            Next
            Return New ObjectResult(Of List(Of Category))(all.Where(Function(c) c.ParentCategory = 0 OrElse Not all.Any(Function(p) p.Reference = c.ParentCategory)).ToList)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of Category))(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes a category tree to its table; categories no longer in the tree are deleted.
    ''' </summary>
    Private Async Function WriteCategoriesAsync(catType As CategoryTypeEnum, categories As List(Of Category)) As Task(Of BooleanResult)
        Try
            Dim written As New List(Of Integer)
            Using cn = Await GetNewDbConnectionAsync()
                For Each c In If(categories, New List(Of Category))
                    c.ParentCategory = 0
                    Await WriteCategoryAsync(cn, catType, c, written)
                Next
                Return Await DeleteCategoriesAsync(cn, catType, written)
            End Using
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes one category and its children (a new one gets the reference the table gives it),
    ''' adding each reference written to written.
    ''' </summary>
    Private Async Function WriteCategoryAsync(cn As SqlConnection, catType As CategoryTypeEnum, category As Category, written As List(Of Integer)) As Task
        Dim table = EnumFunctions.GetEnumDescription(catType)
        Using cmd As New SqlCommand($"IF EXISTS(SELECT [Reference] FROM {table} WHERE [Reference] = @Reference)
                UPDATE {table} SET [ParentReference] = @ParentReference, [SortKey] = @SortKey, [Description] = @Description, [BackColour] = @BackColour, [ForeColour] = @ForeColour,
                    [KillHours] = @KillHours, [ArchiveHours] = @ArchiveHours, [UserLong] = @UserLong, [DefaultCategoryKey] = @DefaultCategoryKey, [IconReference] = @IconReference
                    WHERE [Reference] = @Reference; SELECT @Reference
            ELSE
                INSERT INTO {table} ([ParentReference], [SortKey], [Description], [BackColour], [ForeColour], [KillHours], [ArchiveHours], [UserLong], [DefaultCategoryKey], [IconReference])
                    VALUES (@ParentReference, @SortKey, @Description, @BackColour, @ForeColour, @KillHours, @ArchiveHours, @UserLong, @DefaultCategoryKey, @IconReference); SELECT SCOPE_IDENTITY()", cn)
            With cmd.Parameters
                .AddWithValue("@Reference", category.Reference)
                .AddWithValue("@ParentReference", category.ParentCategory)
                .AddWithValue("@SortKey", category.SortKey)
                .AddWithValue("@Description", If(category.Description, ""))
                .AddWithValue("@BackColour", category.BackColour)
                .AddWithValue("@ForeColour", category.ForeColour)
                .AddWithValue("@KillHours", category.KillHours)
                .AddWithValue("@ArchiveHours", category.ArchiveHours)
                .AddWithValue("@UserLong", category.UserLong)
                .AddWithValue("@DefaultCategoryKey", CInt(category.DefaultCategoryKey))
                .AddWithValue("@IconReference", If(category.IconReference, ""))
            End With
            category.Reference = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
        End Using
        category.IsEdited = False
        written.Add(category.Reference)
        For Each child In If(category.Categories, New List(Of Category))
            child.ParentCategory = category.Reference
            Await WriteCategoryAsync(cn, catType, child, written)
        Next
    End Function

    Private Async Function DeleteCategoriesAsync(cn As SqlConnection, catType As CategoryTypeEnum, keep As List(Of Integer)) As Task(Of BooleanResult)
        Try
            Dim sql = $"DELETE FROM {EnumFunctions.GetEnumDescription(catType)}"
            If keep.Any Then sql &= $" WHERE [Reference] NOT IN ({String.Join(",", keep.Select(Function(k) k.ToInvariantString))})"
            Using cmd As New SqlCommand(sql, cn)
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    Public Async Function ReadStoryCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadStoryCategoriesAsync
        Return Await ReadCategoriesAsync(CategoryTypeEnum.Story)
    End Function

    Public Async Function ReadBulletinCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadBulletinCategoriesAsync
        Return Await ReadCategoriesAsync(CategoryTypeEnum.Bulletin)
    End Function

    Public Async Function WriteStoryCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult) Implements INewsDatabase.WriteStoryCategoriesAsync
        Return Await WriteCategoriesAsync(CategoryTypeEnum.Story, categories)
    End Function

    Public Async Function ReadStoryPrioritiesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadStoryPrioritiesAsync
        Try
            Dim priorities As New List(Of Category)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT [ID], [Name], [BackColour] FROM [StoryPriorities] ORDER BY [ID]", cn)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        Dim p As New Category With {.Reference = reader.SafeItem(Of Integer)("ID", 0), .Description = reader.SafeItem("Name", ""), .BackColour = reader.SafeItem(Of Integer)("BackColour", 0)}
                        p.IsEdited = False
                        priorities.Add(p)
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of Category))(priorities)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of Category))(ex)
        End Try
    End Function

    Public Function GetStoryPriorities() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetStoryPriorities
        Return New ObjectResult(Of List(Of Category))(DatabaseSettings?.StoryPriorities)
    End Function

    ''' <summary>
    ''' The story priority with this reference, or Nothing.
    ''' </summary>
    Public Function GetPriorityFromId(id As Integer) As Category
        Return DatabaseSettings?.StoryPriorities?.FirstOrDefault(Function(p) p.Reference = id)
    End Function

    Public Async Function IsBulletinCategoryInUseAsync(category As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsBulletinCategoryInUseAsync
        Return Await IsInUseAsync("SELECT TOP 1 [Reference] FROM [Bulletins] WHERE [Category] = @Value", category)
    End Function

    Public Async Function IsNewsPriorityInUseAsync(priority As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsNewsPriorityInUseAsync
        Return Await IsInUseAsync("SELECT TOP 1 [Reference] FROM [Stories] WHERE [Priority] = @Value", priority)
    End Function

    Private Async Function IsInUseAsync(sql As String, value As Integer) As Task(Of BooleanResult)
        Try
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand(sql, cn)
                cmd.Parameters.AddWithValue("@Value", value)
                Return New BooleanResult(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250) IsNot Nothing)
            End Using
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function
#End Region

#Region "Send To locations"
    Public Async Function ReadSendToLocationsAsync() As Task(Of ObjectResult(Of List(Of SendToLocation))) Implements INewsDatabase.ReadSendToLocationsAsync
        Try
            Dim locations As New List(Of SendToLocation)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT * FROM [SendTo] ORDER BY [Reference]", cn)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        locations.Add(New SendToLocation With {
                            .ID = reader.SafeItem(Of Integer)("Reference", 0),
                            .Description = reader.SafeItem("Description", ""),
                            .ItemType = reader.SafeItem(Of Integer)("ItemType", 0),
                            .FileType = reader.SafeItem(Of Integer)("FileType", 0),
                            .AudioFormat = New Multimedia6.AudioFormat With {.LegacySerialisation = reader.SafeItem("FormatString", "")},
                            .FilePath = reader.SafeItem("FilePath", ""),
                            .FilenamePrefix = reader.SafeItem("FilenamePrefix", ""),
                            .FilenameFormat = reader.SafeItem("FilenameFormat", ""),
                            .FilenameSuffix = reader.SafeItem("FilenameSuffix", "")})
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of SendToLocation))(locations)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of SendToLocation))(ex)
        End Try
    End Function

    Public Function GetSendToLocations() As ObjectResult(Of List(Of SendToLocation)) Implements INewsDatabase.GetSendToLocations
        Return New ObjectResult(Of List(Of SendToLocation))(DatabaseSettings?.SendToLocations)
    End Function
#End Region

#Region "Stories and audio"
    Public Async Function ReadStoryAsync(reference As Integer) As Task(Of ObjectResult(Of Story)) Implements INewsDatabase.ReadStoryAsync
        Return Await PrvReadStoryAsync(reference, Guid.Empty)
    End Function

    ''' <summary>
    ''' Stories by date, text (in the fields the flags name; the title when none), category (with
    ''' the categories under it) and priority, in the order asked for, a page at a time. Errors come
    ''' back inside the result.
    ''' </summary>
    Public Async Function SearchStoriesAsync(params As SearchStoriesParams) As Task(Of INewsDatabase.SearchNewsStoriesResults) Implements INewsDatabase.SearchStoriesAsync
        Try
            Dim results As New INewsDatabase.SearchNewsStoriesResults With {.Result = New List(Of StoryInfo)}
            Using connection = Await GetNewDbConnectionAsync(), cmd As SqlCommand = connection.CreateCommand
                Dim conditions As New List(Of String)
                If params.StartDateUtc IsNot Nothing Then
                    conditions.Add("([CreateDateUtc] >= @StartDate)")
                    cmd.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value.ToUniversalTime)
                End If
                If params.EndDateUtc IsNot Nothing Then
                    conditions.Add("([CreateDateUtc] <= @EndDate)")
                    cmd.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value.ToUniversalTime)
                End If
                If Not String.IsNullOrWhiteSpace(params.SearchQuery) Then
                    Dim fields As New List(Of String)
                    If params.SearchFlags.HasFlag(SearchFlagsEnum.Title) OrElse params.SearchFlags = 0 Then fields.Add("[Title] LIKE @Query")
                    If params.SearchFlags.HasFlag(SearchFlagsEnum.Body) Then fields.Add("[Body] LIKE @Query")
                    If params.SearchFlags.HasFlag(SearchFlagsEnum.Author) Then fields.Add("[Author] LIKE @Query")
                    If params.SearchFlags.HasFlag(SearchFlagsEnum.ApprovedBy) Then fields.Add("[ApprovedBy] LIKE @Query")
                    conditions.Add($"({String.Join(" OR ", fields)})")
                    cmd.Parameters.AddWithValue("@Query", "%" & params.SearchQuery & "%")
                End If
                If params.Category > 0 Then
                    Dim ids As New List(Of Integer)
                    Dim found As Category = Nothing
                    Dim root As New Category
                    root.Categories.AddRange(If(DatabaseSettings?.StoryCategories, New List(Of Category)))
                    FindCategory(params.Category, root, found)
                    If found IsNot Nothing Then GetDescendantCategories(found, ids)
                    If ids.Count = 0 Then ids.Add(params.Category)
                    conditions.Add($"([Category] IN ({String.Join(",", ids.Select(Function(c) c.ToInvariantString))}))")
                End If
                If params.Priority > 0 Then
                    conditions.Add("([Priority] = @Priority)")
                    cmd.Parameters.AddWithValue("@Priority", params.Priority)
                End If

                cmd.CommandText = "SELECT [Reference],[GUID],[Author],[ApprovedBy],[Used],[Title],[Category],[CreateDateUtc],[LastModifiedUtc] FROM [Stories]"
                If conditions.Any Then cmd.CommandText &= " WHERE " & String.Join(" AND ", conditions)
                Select Case params.SortOrder
                    Case SortOrderEnum.CreatedAscending : cmd.CommandText &= " ORDER BY [CreateDateUtc] ASC"
                    Case SortOrderEnum.TitleAscending : cmd.CommandText &= " ORDER BY [Title] ASC"
                    Case SortOrderEnum.LastModifiedAscending : cmd.CommandText &= " ORDER BY [LastModifiedUtc] ASC"
                    Case SortOrderEnum.LastModifiedDescending : cmd.CommandText &= " ORDER BY [LastModifiedUtc] DESC"
                    Case SortOrderEnum.PriorityThenCreatedDescending : cmd.CommandText &= " ORDER BY [Priority] ASC, [CreateDateUtc] DESC"
                    Case Else : cmd.CommandText &= " ORDER BY [CreateDateUtc] DESC"
                End Select
                If params.MaxResults > 0 Then
                    ' One row more than a page is fetched, to tell whether another page follows.
                    cmd.CommandText &= " OFFSET @Offset ROWS FETCH NEXT (@MaxResults+1) ROWS ONLY"
                    cmd.Parameters.AddWithValue("@MaxResults", params.MaxResults)
                    cmd.Parameters.AddWithValue("@Offset", params.ResultsStartOffset)
                End If

                Using dr = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await dr.ReadAsync
                        results.Result.Add(New StoryInfo With {
                            .Reference = DatabaseMethods.SafeItem(Of Integer)(dr, "Reference", 0),
                            .GUID = DatabaseMethods.SafeItem(Of Guid)(dr, "GUID", Guid.Empty),
                            .Author = DatabaseMethods.SafeItem(dr, "Author", Nothing),
                            .ApprovedBy = DatabaseMethods.SafeItem(dr, "ApprovedBy", Nothing),
                            .Used = DatabaseMethods.SafeItem(dr, "Used", Nothing),
                            .Title = DatabaseMethods.SafeItem(dr, "Title", Nothing),
                            .Category = DatabaseMethods.SafeItem(Of Integer)(dr, "Category", 1),
                            .CreatedDateUtc = DatabaseMethods.SafeItem(Of Date)(dr, "CreateDateUtc", Date.MinValue),
                            .LastModifiedDateUtc = DatabaseMethods.SafeItem(Of Date)(dr, "LastModifiedUtc", Date.MinValue)})
                    Loop
                End Using
            End Using
            If params.MaxResults > 0 Then
                results.ResultsStartOffset = params.ResultsStartOffset
                If results.Result.Count > params.MaxResults Then
                    results.Result.RemoveAt(results.Result.Count - 1)
                    results.MoreResultsAvailable = True
                End If
            End If
            Return results
        Catch ex As Exception
            Return New INewsDatabase.SearchNewsStoriesResults(Nothing, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The story a source captured that names this audio file as its original, or Nothing.
    ''' </summary>
    Public Async Function ReadStoryFromOriginalAudioFileAsync(sourceReference As Integer, audioFilename As String) As Task(Of ObjectResult(Of Story))
        Try
            Dim reference As Integer
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT TOP 1 [Reference] FROM [Stories] WHERE [SourceReference] = @Source AND ([OriginalAudioFile] = @File OR [OriginalAudioFile] = @Title) ORDER BY [Reference] DESC", cn)
                cmd.Parameters.AddWithValue("@Source", sourceReference.ToInvariantString)
                cmd.Parameters.AddWithValue("@File", If(audioFilename, ""))
                cmd.Parameters.AddWithValue("@Title", IO.Path.GetFileNameWithoutExtension(If(audioFilename, "")))
                reference = CInt(If(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250), 0))
            End Using
            If reference <= 0 Then Return New ObjectResult(Of Story)(CType(Nothing, Story))
            Return Await ReadStoryAsync(reference)
        Catch ex As Exception
            Return New ObjectResult(Of Story)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Moves a story into another category, as housekeeping archives them.
    ''' </summary>
    Public Async Function MoveItemToCategoryAsync(itemType As NewsItemTypeEnum, reference As Integer, category As Integer, silentMode As Boolean) As Task(Of BooleanResult)
        Try
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("UPDATE [Stories] SET [Category] = @Category, [LastModifiedUtc] = @Now WHERE [Reference] = @Reference", cn)
                cmd.Parameters.AddWithValue("@Category", category)
                cmd.Parameters.AddWithValue("@Now", Date.UtcNow)
                cmd.Parameters.AddWithValue("@Reference", reference)
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            If Not silentMode Then AppendException2(ex)
            Return New BooleanResult(ex)
        End Try
    End Function

    Public Async Function ReadStoryImageAttachmentInfosAsync(storyReference As Integer) As Task(Of ObjectResult(Of List(Of String))) Implements INewsDatabase.ReadStoryImageAttachmentInfosAsync
        Try
            Dim files As New List(Of String)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT [ImageFilename] FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef ORDER BY [Position]", cn)
                cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await reader.ReadAsync
                        files.Add(reader.SafeItem("ImageFilename", ""))
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of String))(files)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of String))(ex)
        End Try
    End Function

    Public Async Function ReadBulletinEditHistoryAsync(reference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem))) Implements INewsDatabase.ReadBulletinEditHistoryAsync
        Try
            Dim items As New List(Of EditHistoryItem)
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT [ActionDateUtc],[LoginName],[ComputerName],[Notes] FROM [EditHistory] WHERE [ItemReference] = @Ref AND [ItemType] = @Type ORDER BY [ActionDateUtc]", cn)
                cmd.Parameters.AddWithValue("@Ref", reference)
                cmd.Parameters.AddWithValue("@Type", CInt(NewsItemTypeEnum.Bulletin))
                Using dr = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    Do While Await dr.ReadAsync
                        items.Add(New EditHistoryItem With {
                            .TimestampUtc = CDate(DatabaseMethods.SafeItem(dr, "ActionDateUtc", Nothing)),
                            .LoginName = DatabaseMethods.SafeItem(dr, "LoginName", Nothing),
                            .LocationName = DatabaseMethods.SafeItem(dr, "ComputerName", Nothing),
                            .Notes = DatabaseMethods.SafeItem(dr, "Notes", Nothing)})
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of EditHistoryItem))(items)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of EditHistoryItem))(ex)
        End Try
    End Function

    ''' <summary>
    ''' True when the media ID is in the database's audio capture range.
    ''' </summary>
    Public Function AudioIsInCaptureRange(mediaId As Integer) As BooleanResult Implements INewsDatabase.AudioIsInCaptureRange
        Dim s = DatabaseSettings
        If s Is Nothing Then Return New BooleanResult With {.FailMessage = "No settings"}
        Return New BooleanResult(mediaId >= s.AudioCaptureRangeStart AndAlso mediaId <= s.AudioCaptureRangeEnd)
    End Function

    ''' <summary>
    ''' Audio may be changed with its story (title, archiving) when the settings allow it and it is
    ''' in the capture range.
    ''' </summary>
    Public Function CanAutoAlterAudio(mediaId As Integer) As BooleanResult Implements INewsDatabase.CanAutoAlterAudio
        If DatabaseSettings Is Nothing OrElse Not DatabaseSettings.UpdateAudioWithStoryDetails Then Return New BooleanResult(False)
        Return AudioIsInCaptureRange(mediaId)
    End Function
#End Region

#Region "Sources"
    ''' <summary>
    ''' Stamps when the source last checked and, after an import, when and which story it filed.
    ''' </summary>
    Public Async Function WriteNewsSourceLastCheckedAsync(source As NewsSource, importDateUtc As Date?, storyReference As Integer?, storyGuid As Guid?, silentMode As Boolean) As Task(Of BooleanResult)
        Try
            Dim sql = "UPDATE [Sources] SET [LastCheckedDateUtc] = @Checked"
            If importDateUtc.HasValue Then sql &= ", [LastSuccessfulImportDateUtc] = @Imported, [LastStoryId] = @StoryId"
            Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand(sql & " WHERE [Reference] = @Reference", cn)
                cmd.Parameters.AddWithValue("@Checked", source.LastCheckedDateUtc)
                If importDateUtc.HasValue Then
                    cmd.Parameters.AddWithValue("@Imported", importDateUtc.Value)
                    cmd.Parameters.AddWithValue("@StoryId", If(storyReference, 0))
                    source.LastSuccessfulImportStoryId = If(storyReference, 0)
                End If
                cmd.Parameters.AddWithValue("@Reference", source.Reference)
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            If Not silentMode Then AppendException2(ex)
            Return New BooleanResult(ex)
        End Try
    End Function
    ''' <summary>
    ''' The media ID ranges the other sources capture into: name, first and last ID.
    ''' </summary>
    Public Async Function ReadNewsSourceRangesAsync(excludeReference As Integer) As Task(Of List(Of Tuple(Of String, Integer, Integer)))
        Dim ranges As New List(Of Tuple(Of String, Integer, Integer))
        Using cn = Await GetNewDbConnectionAsync(), cmd As New SqlCommand("SELECT [SourceName], [CaptureRangeStart], [CaptureRangeEnd] FROM [Sources] WHERE [Reference] > 0 AND [Reference] <> @Exclude ORDER BY [CaptureRangeStart]", cn)
            cmd.Parameters.AddWithValue("@Exclude", excludeReference)
            Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                Do While Await reader.ReadAsync
                    ranges.Add(Tuple.Create(reader.SafeItem("SourceName", ""), reader.SafeItem(Of Integer)("CaptureRangeStart", 0), reader.SafeItem(Of Integer)("CaptureRangeEnd", 0)))
                Loop
            End Using
        End Using
        Return ranges
    End Function
#End Region

End Class

End Namespace
