' Seeds a new news database with defaults and saves its name setting. The defaults are one
' bulletin category, one starter story, a story category tree and three story priorities. Each
' group is written to the database and then copied into DatabaseSettings. The groups run in a
' fixed order, each in its own Try block. When one group fails, the error is logged and the later
' groups still run, but DatabaseSettings is not updated for the failed group. SaveSettingsAsync is
' separate: it opens its own connection and stores the database name.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports System.Windows.Media
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Directory
Imports GaldeLio.MyriadDatabaseCore6.News.Actualities
Imports GaldeLio.MyriadDatabaseCore6.News.Classifications
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.Rota.Media
Imports GaldeLio.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6.Media
Imports Wpf = System.Windows
Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements GaldeLio.MyriadDatabaseCore6.News.Database.INewsDatabase
    Implements INotifyPropertyChanged

#Region "Initialisation"
    ''' <summary>
    ''' The supplied connection is used only for the bulletin category write. Later writes go
    ''' through methods that take no connection argument.
    ''' </summary>
    Private Async Function InsertDefaultDataAsync(cn As SqlClient.SqlConnection) As Task
        EnterMethod2()

        Try
            ' default bulletin categories (only one for playout)
            Dim bulletinCategory As New Category With {
                .Description = "Local Bulletins",
                .BackColour = ToArgb(Colors.White),
                .UserLong = 1,
                .IconReference = "ClipboardClock",
                .Reference = 1
            }

            Await WriteCategoryAsync(cn, CategoryTypeEnum.Bulletin, bulletinCategory, New List(Of Integer))

            ' DatabaseSettings is given a one-element list holding this category, replacing any
            ' earlier list. This line runs only if the write above did not throw.
            DatabaseSettings.BulletinCategories = {bulletinCategory}.ToList()
        Catch ex As Exception
            Append($"Failed to insert default Bulletin Categories: {ex.Message}")
        End Try

        Try
            ' Create default talk story
            Dim defaultTalkStory As Story = GetNewStory().Result
            ' These assignments overwrite the values on the story returned by GetNewStory.
            With defaultTalkStory
                .Title = "Myriad News v6 by GaldeLio"
                ' Category 100 is the Reference of the "Local Stories" root created in the next
                ' block. That category is written after this story, and if that later block fails
                ' the story still refers to it.
                .Category = 100
                ' The body comes from DEFAULT_BR_STORY converted to a string.
                .Body = DEFAULT_BR_STORY.ToString()
                ' The author combines a fixed prefix with ComputerName, so the same seed run on
                ' different machines gives different authors.
                .Author = "MyriadNews6." & ComputerName
                .HyperLink = "http://www.newsvendor.example"
                .Notes =
            "GaldeLio can be contacted by emailing hello@newsvendor.example, calling +44 20 7946 0000 or visiting www.newsvendor.example."
            End With

            Await WriteStoryAsync(defaultTalkStory, False)
        Catch ex As Exception
            Append($"Failed to insert default Story: {ex.Message}")
        End Try

        Try
            ' default story categories
            Dim storyCategories = New List(Of Category)

            ' References group the roots: local stories 100, wirefeeds 200, RSS 500 and archive
            ' 900. The loop below numbers local subcategories as 100 + i, giving 101, 102 and 103.
            Dim localStoriesRootCategory As New Category With {
                .Description = "Local Stories",
                .BackColour = ToArgb(Colors.LimeGreen),
                .Reference = 100
            }
            storyCategories.Add(localStoriesRootCategory)

            ' automatically add localStorySubCategories
            For i = 1 To 3
                Dim localStoryCategory As New Category With {
                    .Description = "Local Stories " & i,
                    .BackColour = ToArgb(Colors.LimeGreen),
                    .Reference = 100 + i
                }
                ' Subcategories are attached to their parent rather than added to storyCategories.
                ' The top-level list therefore holds four roots, and the children go with them.
                localStoriesRootCategory.AddCategory(localStoryCategory)
            Next

            Dim wirefeedCategory As New Category With {
                .Description = "Wirefeeds",
                .Reference = 200
            }
            storyCategories.Add(wirefeedCategory)

            ' Wirefeed subcategories set no Reference or colour here. Each has KillHours 240,
            ' which is ten days (240 / 24).
            wirefeedCategory.AddCategory(New Category With {.Description = "Bulletin", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Packages", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Business/City", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Sport", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Entertainment", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Politics", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Story Links", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Advisory", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Prospects", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Headlines", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Special Events", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "International", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Weather", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Urgent/Snap", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Raw Audio", .KillHours = 240})
            wirefeedCategory.AddCategory(New Category With {.Description = "Jobs", .KillHours = 240})

            Dim rssCategory As New Category With {
                .Description = "RSS",
                .Reference = 500,
                .IconReference = "Rss16Image",
                .BackColour = ToArgb(Colors.Orange)
            }
            storyCategories.Add(rssCategory)

            Dim storyArchive As New Category With {
                .Description = "Story Archive",
                .Reference = 900,
                .IconReference = "Filing16Image"
            }
            storyCategories.Add(storyArchive)

            'create default categories
            Await WriteCategoriesAsync(CategoryTypeEnum.Story, storyCategories)

            ' Settings receive this same list object, including its nested subcategories.
            DatabaseSettings.StoryCategories = storyCategories
        Catch ex As Exception
            Append($"Failed to insert default Story Categories: {ex.Message}")
        End Try

        Try
            ' default story priorities
            Dim storyPriorities As New List(Of Category)

            ' Priorities follow list position: Normal, Important, Flash. Normal's colour has alpha
            ' 0, so it is fully transparent.
            storyPriorities.Add(New Category With {.BackColour = ToArgb(Color.FromArgb(0, 0, 0, 0)), .Description = "Normal"})
            storyPriorities.Add(New Category With {.BackColour = ToArgb(Colors.Orange), .Description = "Important"})
            storyPriorities.Add(New Category With {.BackColour = ToArgb(Colors.Red), .Description = "Flash"})

            Await WriteStoryPrioritiesAsync(storyPriorities)

            ' Like the other groups, the priorities reach settings only after the write succeeds.
            DatabaseSettings.StoryPriorities = storyPriorities
        Catch ex As Exception
            Append($"Failed to insert default Story Priorities: {ex.Message}")
        End Try

        ExitMethod2()
    End Function
#End Region

    ''' <summary>
    ''' The name is written under the key "MyriadDatabase.Name" on a connection that the Using block
    ''' disposes.
    ''' </summary>
    Public Async Function SaveSettingsAsync() As Task
        EnterMethod2()

        Try
            Using cn = Await GetNewDbConnectionAsync()
                DatabaseMethods.WriteSettingToDatabase(cn, "MyriadDatabase.Name", MyriadDatabaseName, "", False)
            End Using
        Catch ex As Exception
            ' Errors are not rethrown. The message is passed to Append2 along with the
            ' ___BRDebug.DebugMode flag.
            Append2(___BRDebug.DebugMode, $"Error writing settings: {ex.Message}")
        Finally
            ' Because ExitMethod2 is in Finally, it runs on both the success and the error path.
            ExitMethod2()
        End Try
    End Function
End Class
End Namespace
