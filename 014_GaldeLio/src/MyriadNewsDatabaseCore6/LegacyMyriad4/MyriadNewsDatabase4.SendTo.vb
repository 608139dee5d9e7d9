' Publishes a news story to a configured Send To location and supplies the icon shown for such
' locations. For the CMS location type, publishing writes an INI file that describes the database,
' the story's local audio files and the publish options, then starts a separate per-CMS executable
' and passes it the INI path. Both location methods look the location up by ID in the cached
' _SendToLocations list. Every failure comes back as a result object rather than an exception, and
' each exit path is traced through ___BRDebug. The category members at the end complete
' synchronously and do no database work.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Http
Imports System.ServiceModel
Imports System.Web
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.General.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Events.Classes
Imports GaldeLio.MyriadDatabaseCore6.News.PlaceHolders
Imports GaldeLio.MyriadDatabaseCore6.News.Rundown
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.News.Wires
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Celery
Imports HtmlAgilityPack
Imports IniFile
Imports Newtonsoft.Json

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4

    Partial Public Class MyriadNewsDatabase4
        Implements GaldeLio.MyriadDatabaseCore6.News.Database.INewsDatabase
        Implements INewsSr6
        Implements INotifyPropertyChanged

#Region "Send To"


        Public Async Function PublishNewsStoryToSendToAsync(storyReference As Integer, sendToLocationId As Integer, params As SendToParams) As Task(Of BooleanResult) Implements INewsDatabase.PublishNewsStoryToSendToAsync
            ' A null params is replaced by defaults, so the later reads of CategoryReference and
            ' the date fields never dereference Nothing.
            If params Is Nothing Then params = New SendToParams
            ___BRDebug.EnterMethod2(DebugMode.FunctionEntryExit, $"{storyReference} , {sendToLocationId}, {JsonConvert.SerializeObject(params)}")
            ' Zero and negative references are rejected before any database read is attempted.
            If storyReference <= 0 Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "Invalid story reference")
                Return New BooleanResult(False, "Invalid Story reference")
            End If
            Dim storyResult = Await ReadStoryAsync(storyReference)
            Dim story = storyResult
            ' Two failure levels are checked: a missing wrapper, and a wrapper whose Result is
            ' empty. In the second case the read's own exception and fail message are passed up to
            ' the caller.
            If story Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "Story failed to read")
                Return New BooleanResult(False, "Story failed to rad")
            End If
            If story.Result Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "Story read failed ")
                Return New BooleanResult(False, storyResult.Exception) With {.FailMessage = storyResult.FailMessage}
            End If
            ' The location list is held in memory, so a list that was never loaded fails here
            ' before the ID is even validated.
            If Me._SendToLocations Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "No send to locations")
                Return New BooleanResult(False, "No Send To locations found")
            End If
            If sendToLocationId <= 0 Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "Invalid location id")
                Return New BooleanResult(False, "Invalid Location ID")
            End If
            'Which send to location
            Dim location = Me._SendToLocations.Where(Function(item) item.ID = sendToLocationId).FirstOrDefault
            If location Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "send to location not found")
                Return New BooleanResult(False, "Send To location not found")
            End If
            With location
                ' Only CMS locations can be published; every other file type falls through to Case
                ' Else and is reported as unsupported.
                Select Case .FileType
                    Case SendToLocation.SendToFileTypeEnum.CMS
                        'Settings is CMSSettings
                        If Not TypeOf .Settings Is CMSSettings Then
                            ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "send to had no settings")
                            Return New BooleanResult(False, "Send To location does not have va\lid CMS Settings")
                        End If
                        ' The CMS name picks the executable (MyriadNewsPost{Name}.exe), so a blank
                        ' name would point at a program that cannot exist.
                        If String.IsNullOrWhiteSpace(.Settings.Name) Then
                            ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "send to had no settings.name")
                            Return New BooleanResult(False, "Send To location does not have a valid CMS Name ")
                        End If
                        ' The General section carries the profile, connection string, database
                        ' name and news path, so the external program can open the same database
                        ' and files as this instance.
                        Dim ini As New Ini
                        Dim section = New Section("General")
                        section.Add(New [Property]("ProfileName", Me._FileLocations.ProfileName))
                        section.Add(New [Property]("SqlConnect", Me._DatabaseDescription.DBConnect))
                        section.Add(New [Property]("Database", Me._DatabaseDescription.DBName))
                        section.Add(New [Property]("NewsPath", Me._FileLocations.News))
                        ini.Add(section)
                        section = New Section("Story")
                        With section
                            .Add(New [Property]("StoryId", story.Result.Reference))
                            'Iterate Media files
                            If story.Result.MediaAttachments?.Any Then
                                ' Keys are numbered from 1 by attachment position, not by how many
                                ' files were found. With three attachments where the second has no
                                ' local location, the keys written are Audio1 and Audio3.
                                For index As Integer = 1 To story.Result.MediaAttachments.Count
                                    Dim filename = Me._MyriadDatabase.Media.ReadItemLocation(story.Result.MediaAttachments(index - 1).MediaId, DataLocations.LocationTypeEnum.Local, True)
                                    ' In VB string comparison Nothing counts as empty, so both a
                                    ' missing location and an empty path are skipped.
                                    If filename > "" Then
                                        .Add(New [Property]("Audio" & index, filename))
                                    End If
                                Next
                            End If
                        End With
                        ini.Add(section)
                        section = New Section("Publish")
                        With section
                            .Add(New [Property]("CategoryReference", params.CategoryReference))
                            ' Dates are converted to UTC and written in the round-trip "o" format,
                            ' and they are omitted entirely when unset. A DateTime of Unspecified
                            ' kind is treated as local time by ToUniversalTime.
                            If params.StartDateUtc.HasValue Then .Add(New [Property]("StartDateUtc", params.StartDateUtc.Value.ToUniversalTime.ToString("o")))
                            If params.EndDateUtc.HasValue Then .Add(New [Property]("EndDateUtc", params.EndDateUtc.Value.ToUniversalTime.ToString("o")))
                            ' AutoPublish is always written as 1; params has no way to turn it
                            ' off.
                            .Add(New [Property]("AutoPublish", 1))
                        End With
                        ini.Add(section)
                        'save the inifile
                        Dim filename_ini = GetTempFilename("ini")
                        ini.SaveTo(filename_ini)
                        'Run the program
                        Dim filename_app = IO.Path.Combine(NewsDbCoreShared.GetLocalNewsCMSAppPath(Me.MyriadDatabase.FileLocations.ProfileName), $"MyriadNewsPost{.Settings.Name}.exe")
                        Dim pms = ""
                        ' The INI path is appended under the /params switch, and /debug is added
                        ' only when debugging is enabled here.
                        pms = AddStringSection2(pms, "/params", filename_ini, "=", False, " ")
                        If DebugEnabled Then pms &= " /debug"
                        Try
                            ' The launched program is not awaited. Success only means
                            ' Process.Start returned a process object, not that the story was
                            ' actually published.
                            Dim result = Process.Start(filename_app, pms) IsNot Nothing
                            ___BRDebug.EnterMethod2(DebugMode.FunctionEntryExit, $"Result:{result}")
                            Return New BooleanResult(result)
                        Catch ex As Exception
                            ' ReportError's returned text becomes the FailMessage, and the
                            ' exception is attached, so callers see both.
                            Dim errormessage = ___BRDebug.ReportError("running the Send To CMS application", ex, True)
                            ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, "Process.Start failed")
                            Return New BooleanResult(False, ex) With {.FailMessage = errormessage}
                        End Try
                    Case Else
                        ___BRDebug.ExitMethod2(DebugMode.FunctionEntryExit, $"This type of Send To location ({ .FileType}) is not supported")
                        Return New BooleanResult(False, $"This type of Send To location ({ .FileType}) is not supported")
                End Select
            End With
        End Function


        ''' <summary>
        ''' Resolves an icon for a location by its ID, using the same lookup as publishing.
        ''' </summary>
        Public Async Function ReadSendToLocationImageAsync(sendToLocationId As Integer) As Task(Of ObjectResult(Of Byte())) Implements INewsDatabase.ReadSendToLocationImageAsync
            Dim location = Me._SendToLocations.Where(Function(item) item.ID = sendToLocationId).FirstOrDefault
            If location Is Nothing Then
                ' Nothing in this method awaits real work; this keeps the not-found path
                ' consistent with the async signature.
                Await Task.CompletedTask
                Return New ObjectResult(Of Byte())("Send To Location could not be found", Nothing)
            End If
            With location
                Select Case .FileType
                    Case SendToLocation.SendToFileTypeEnum.CMS
                        ' Every CMS location shares the single CMSPublish.ico in the news folder.
                        ' If that file is missing, or the type is not CMS, an empty array is
                        ' returned with a FileNotFoundException.
                        Dim filename As String = IO.Path.Combine(_FileLocations.News, "CMSPublish.ico")
                        If File.Exists(filename) Then
                            Return New ObjectResult(Of Byte())(File.ReadAllBytes(filename))
                        End If
                        Return New ObjectResult(Of Byte())(System.Array.Empty(Of Byte), New FileNotFoundException)
                    Case Else
                        Return New ObjectResult(Of Byte())(System.Array.Empty(Of Byte), New FileNotFoundException)
                End Select
            End With
        End Function
#End Region

        ''' <summary>
        ''' Generates the list of Destination stories for Publish by Category, in order
        ''' of ascending sort order, And then alphabetically.
        ''' </summary>
        ''' <returns></returns>
        Public Async Function ReadDestinationsAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadDestinationsAsync
            ' Completes synchronously and returns a new, empty list without reading any
            ' categories.
            Await Task.CompletedTask
            Return New ObjectResult(Of List(Of Category))(New List(Of Category))
        End Function

        Public Async Function GetCategoryIcons() As Task(Of ObjectResult(Of Dictionary(Of String, Byte()))) Implements INewsDatabase.GetCategoryIcons
            Await Task.CompletedTask
            ' Returns the _CategoryIcons dictionary as currently held; nothing is loaded or
            ' refreshed by this call.
            Return New ObjectResult(Of Dictionary(Of String, Byte()))(_CategoryIcons)
        End Function
    End Class
End Namespace
