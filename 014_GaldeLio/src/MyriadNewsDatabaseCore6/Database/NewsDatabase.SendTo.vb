' Publishes a stored news story to a configured Send To location, reads the icon for a Send To
' location, and lists the computer names recorded in edit history. Publishing first reads the
' story, then looks up the location by ID in DatabaseSettings.SendToLocations. For CMS-type
' locations it writes an INI file holding database, story-audio and publish settings to a temp
' file, then starts a per-CMS executable and passes it the path of that file. Only the CMS file
' type is handled; other types get a failed result or an empty image. Validation failures log
' their exit through ___BRDebug and return a failed BooleanResult.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Database
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.Media
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media.Library
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Rulesets
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.News.Whats
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements INotifyPropertyChanged, INewsDatabase


    Public Async Function PublishNewsStoryToSendToAsync(storyReference As Integer, sendToLocationId As Integer, params As SendToParams) As Task(Of BooleanResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.PublishNewsStoryToSendToAsync
        ' Nothing params is replaced with defaults, so the JSON logging and the later
        ' CategoryReference and date reads always have an object to work on.
        If params Is Nothing Then params = New SendToParams
        ___BRDebug.EnterMethod2(DebugMode.Database, $"{storyReference} , {sendToLocationId}, {JsonConvert.SerializeObject(params)}")
        'validate params
        If (storyReference <= 0) Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid story reference")
            Return New BooleanResult(False, "Invalid Story reference")
        End If
        'load story
        Dim resultStory = Await ReadStoryAsync(storyReference)
        ' There are two separate failure cases: no result object at all, or a result with no story
        ' in it. The second case passes on the read's exception and fail message.
        If resultStory Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Story failed to read")
            Return New BooleanResult(False, "Story failed to rad")
        End If
        If resultStory.Result Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Story read failed ")
            Return New BooleanResult(False, resultStory.Exception) With {.FailMessage = resultStory.FailMessage}
        End If
        'Validate location id and load location object
        'Load send to location
        If DatabaseSettings.SendToLocations Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "No send to locations")
            Return New BooleanResult(False, "No Send To locations found")
        End If

        If sendToLocationId <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid location id")
            Return New BooleanResult(False, "Invalid Location ID")
        End If
        ' If several locations share an ID, the first one in the list is used.
        Dim location = DatabaseSettings.SendToLocations.Where(Function(x) x.ID = sendToLocationId).FirstOrDefault
        If location Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "send to location not found")
            Return New BooleanResult(False, "Send To location not found")
        End If
        'create message file 
        Select Case location.FileType
            Case SendToLocation.SendToFileTypeEnum.CMS

                'Ensure that the settings are populated 
                If Not (TypeOf location.Settings Is CMSSettings) Then
                    ___BRDebug.ExitMethod2(DebugMode.Database, "send to had no settings")
                    Return New BooleanResult(False, "Send To location does not have va\lid CMS Settings")
                End If
                ' The name becomes part of the executable file name. For example, Name "Web"
                ' launches MyriadNewsPostWeb.exe.
                If String.IsNullOrWhiteSpace(location.Settings.Name) Then
                    ___BRDebug.ExitMethod2(DebugMode.Database, "send to had no settings.name")
                    Return New BooleanResult(False, "Send To location does not have a valid CMS Name ")
                End If


                ' The General section passes the profile, connection string, database name and
                ' news folder to the external program.
                Dim iniDataOut As New IniFile.Ini From {
                    New IniFile.Section("General") From {
                        New IniFile.Property("ProfileName", _FileLocations.ProfileName),
                        New IniFile.Property("SqlConnect", _DatabaseDescription.DBConnect),
                        New IniFile.Property("Database", _DatabaseDescription.DBName),
                        New IniFile.Property("NewsPath", _FileLocations.News)
                    }
                }
                Dim storySection As New IniFile.Section("Story")
                With storySection
                    .Add(New IniFile.Property("StoryId", resultStory.Result.Reference))

                    If resultStory.Result.MediaAttachments?.Any Then
                        ' Keys are numbered from 1 (Audio1, Audio2, ...), while the list is
                        ' indexed from 0, hence count - 1.
                        For count = 1 To resultStory.Result.MediaAttachments.Count
                            Dim locationTypeString = _MyriadDatabase.Media.ReadItemLocation(resultStory.Result.MediaAttachments(count - 1).MediaId, LocationTypeEnum.Audio, True)
                            ' This is True only for a non-empty string, because VB compares
                            ' Nothing as equal to "". Attachments with no audio location are
                            ' skipped, so the numbering can have gaps. For example, if only
                            ' attachments 1 and 3 have audio, the keys are Audio1 and Audio3.
                            If locationTypeString > "" Then
                                .Add(New IniFile.Property("Audio" & count, locationTypeString))
                            End If
                        Next
                    End If
                End With
                iniDataOut.Add(storySection)
                Dim publishSection As New IniFile.Section("Publish")
                With publishSection
                    .Add(New IniFile.Property("CategoryReference", params.CategoryReference))
                    If params.StartDateUtc IsNot Nothing Then
                        ' The "o" round-trip format writes ISO 8601 with an offset.
                        ' ToUniversalTime treats Unspecified kinds as local time and leaves Utc
                        ' kinds unchanged.
                        .Add(New IniFile.Property("StartDateUtc", params.StartDateUtc.Value.ToUniversalTime.ToString("o")))
                    End If
                    If params.EndDateUtc IsNot Nothing Then
                        .Add(New IniFile.Property("EndDateUtc", params.EndDateUtc.Value.ToUniversalTime.ToString("o")))
                    End If
                    ' AutoPublish is written as 1 on every call; no parameter controls it.
                    .Add(New IniFile.Property("AutoPublish", 1))
                End With
                iniDataOut.Add(publishSection)

                ' The file has to still exist when the started program reads it, because
                ' Process.Start returns without waiting for that program to finish.
                Dim configFilename = GetTempFilename("ini")
                iniDataOut.SaveTo(configFilename)
                Dim cmsAppPath = IO.Path.Combine(NewsDbCoreShared.GetLocalNewsCMSAppPath(MyriadDatabase.FileLocations.ProfileName), $"MyriadNewsPost{location.Settings.Name}.exe")


                ' The executable is launched from the News\CMSApp folder under the Myriad 6 local
                ' files directory for the current profile.
                Dim localCmsMessagePath = IO.Path.Combine(MediaEngCoreShared.GetMyriadLocalFilesDirectory(SharedSettings.ProfileName, MediaEngCoreShared.MyriadVersionEnum.Six), "News", "CMSApp", $"MyriadNewsPost{location.Settings.Name}.exe")
                Dim parameters = ""
                ' The argument carries the /params switch with the INI path. A /debug switch is
                ' appended when debugging is enabled.
                parameters = ModGeneral.AddStringSection2(parameters, "/params", configFilename, "=", False, " ")
                If ___BRDebug.DebugEnabled Then parameters &= " /debug"
                Try
                    ' Success only means Process.Start returned a Process object. What the
                    ' external program does with the story is not checked here.
                    Dim result = Process.Start(localCmsMessagePath, parameters) IsNot Nothing
                    ___BRDebug.ExitMethod2(DebugMode.Database, $"Result:{result}")
                    Return New BooleanResult(result)
                Catch ex As Exception
                    ' Launch errors, such as a missing executable, end up here. The reported error
                    ' text becomes the FailMessage.
                    Dim exPt = ___BRDebug.ReportError("running the Send To CMS application", ex, True)
                    ___BRDebug.ExitMethod2(DebugMode.Database, "Process.Start failed")
                    Return New BooleanResult(False, ex) With {.FailMessage = exPt}
                End Try

            ' Any file type other than CMS is rejected, and the type is named in the message.
            Case Else
                ___BRDebug.ExitMethod2(DebugMode.Database, $"This type of Send To location ({location.FileType}) is not supported")
                Return New BooleanResult(False, $"This type of Send To location ({location.FileType}) is not supported")
        End Select
    End Function

    Public Async Function ReadSendToLocationImageAsync(sendToLocationId As Integer) As Task(Of ObjectResult(Of Byte())) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.ReadSendToLocationImageAsync
        ' The null-conditional operator makes a missing location list give the same "could not be
        ' found" result as an unknown ID.
        Dim location = DatabaseSettings.SendToLocations?.Where(Function(x) x.ID = sendToLocationId).FirstOrDefault
        If location Is Nothing Then
            ' This method has no other Await, so every path completes synchronously.
            Await Task.CompletedTask
            Return New ObjectResult(Of Byte())("Send To Location could not be found", Nothing)
        End If

        Select Case location.FileType
            Case SendToLocation.SendToFileTypeEnum.CMS

                Dim iconFileSpec = IO.Path.Combine(FileLocations.News, "CMSPublish.ico")
                ' A missing icon file returns an empty byte array together with a
                ' FileNotFoundException, not Nothing.
                If Not File.Exists(iconFileSpec) Then Return New ObjectResult(Of Byte())(Array.Empty(Of Byte), New FileNotFoundException)
                Return New ObjectResult(Of Byte())(File.ReadAllBytes(iconFileSpec))
        End Select
        ' Non-CMS location types fall through to the same empty-array, file-not-found result.
        Return New ObjectResult(Of Byte())(Array.Empty(Of Byte), New FileNotFoundException)
    End Function

    ''' <summary>
    ''' Returns each distinct ComputerName in EditHistory, sorted by name.
    ''' </summary>
    Public Async Function ReadNewsLocationNames() As Task(Of ObjectResult(Of List(Of String))) Implements INewsDatabase.ReadNewsLocationNames
        Dim result As New List(Of String)
        Try
            Using conn = Await GetNewDbConnectionAsync()
                Using sqlCmd As New SqlCommand("SELECT DISTINCT [ComputerName] AS Location FROM [EditHistory] ORDER BY [ComputerName]", conn)
                    ' The reader is opened through ExecuteReaderRetryAsync, with 5 and 250 passed
                    ' as its retry arguments.
                    Using myReader As SqlDataReader = Await ExecuteReaderRetryAsync(sqlCmd, 5, 250)
                        While Await myReader.ReadAsync()
                            ' A NULL ComputerName is added to the list as vbNullString (Nothing),
                            ' not skipped.
                            result.Add(SafeItem(myReader, "Location", vbNullString))
                        End While
                    End Using
                End Using
            End Using
            Return New ObjectResult(Of List(Of String))(result)
        Catch ex As Exception
            ' Any failure in connecting, querying or reading discards the rows collected so far
            ' and returns the exception instead.
            Return New ObjectResult(Of List(Of String))(ex)
        End Try
    End Function

End Class
End Namespace
