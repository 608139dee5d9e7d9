' Provides three database utilities for the news database: counting stories created since a given
' time, recording when the last story or bulletin was filed, and reading one story's summary
' fields by reference. Each method opens its own connection through GetNewDbConnectionAsync and
' disposes it before returning. The two public methods catch failures, report them and return a
' result object carrying the message and exception. The private story reader rethrows instead, so
' its callers must handle exceptions themselves.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.LegacyMyriad4
Imports Newtonsoft.Json

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase, INewsSr6, System.ComponentModel.INotifyPropertyChanged

#Region " SECTION 4 - DATABASE UTILITIES "

#Region " Standard Database Enquiries "

    ''' <summary>
    ''' Get the total number of stories in the database
    ''' </summary>
    Public Async Function ReadTotalNumberStoriesAsync(createdSinceUtc As Date) As Task(Of IntegerResult)

        Const pn As String = NameOf(ReadTotalNumberStoriesAsync)

        ' Paired with ExitMethod2 in the Finally block, so the exit is traced whether the count
        ' succeeds or fails.
        EnterMethod2(DebugMode.Database, "", pn)

        Try

            'Create a new database connection
            Using conn As SqlConnection = Await GetNewDbConnectionAsync()

                Using cmd As New SqlCommand("SELECT count([Reference]) FROM [Stories] WHERE Created>=@createdSinceUtc", conn)

                    ' The cutoff is converted to local time before the comparison, so Created is
                    ' matched in local time. A Date with Unspecified kind is treated as UTC by
                    ' ToLocalTime.
                    cmd.Parameters.AddWithValue("@createdSinceUtc", createdSinceUtc.ToLocalTime)
                    Dim result As Object = Await cmd.ExecuteScalarAsync
                    ' COUNT returns 0 rather than NULL when no rows match, so the conversion never
                    ' sees Nothing.
                    Dim total As Integer = CInt(result)
                    Return New IntegerResult(total)

                End Using
            End Using
        Catch ex As Exception
            ' The reported message is wrapped with the exception, so callers get a failed
            ' IntegerResult instead of an exception.
            Dim message As String = ReportError("reading the total number of stories from the database", ex, True)
            Return New IntegerResult(message, ex)
        Finally
            ExitMethod2(DebugMode.Database, "", pn)
        End Try

    End Function

    ''' <summary>
    ''' Set the last date and time a story or bulletin item has been filed in the database
    ''' </summary>
    Public Async Function SetLastItemFiledAsync(ItemType As NewsItemTypeEnum, ItemDate As Date) As Task(Of BooleanResult) Implements INewsDatabase.SetLastItemFiledAsync

        Const pn As String = NameOf(SetLastItemFiledAsync)

        Dim sDatabaseId As String

        ' Only stories and bulletins have a setting key. Any other item type returns a default
        ' BooleanResult without touching the database.
        Select Case ItemType
            Case NewsItemTypeEnum.Story : sDatabaseId = "Stories.LastItemFiled"
            Case NewsItemTypeEnum.Bulletin : sDatabaseId = "Bulletins.LastItemFiled"
            Case Else : Return New BooleanResult
        End Select

        Try

            Using conn As SqlConnection = Await GetNewDbConnectionAsync()
                ' ItemDate.ToString formats using the current culture, so the stored text depends
                ' on the machine's regional settings.
                WriteSettingToDatabase(conn, sDatabaseId, ItemDate.ToString, "", True)
            End Using

            'indicate success
            Return New BooleanResult(True)

        Catch ex As Exception
            Dim message As String = ReportError("writing the last item filed setting to the database", ex, True)
            Return New BooleanResult(message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Read story information from the database
    ''' </summary>
    Private Async Function ReadStoryInfoAsync(reference As Integer) As Task(Of StoryInfo)

        Const pn As String = NameOf(ReadStoryInfoAsync)

        Dim result As New StoryInfo

        Dim sSQL As String =
            "SELECT [Reference],[GUID],[Author],[ApprovedBy],[Used],[Title],[Category],[Created],[LastModified] " &
            "FROM [Stories] WHERE [Reference] = @StoryRef"

        Try

            Using conn As SqlConnection = Await GetNewDbConnectionAsync()

                Using cmd As New SqlCommand(sSQL, conn)

                    cmd.Parameters.AddWithValue("@StoryRef", reference)

                    Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(cmd, 5, 250)

                        ' If no row matches the reference, the method returns a fresh StoryInfo
                        ' with its default values.
                        If Await reader.ReadAsync Then

                            result.Reference = SafeItem(Of Integer)(reader, "Reference", 0)
                            result.Author = SafeItem(reader, "Author", Nothing)
                            result.ApprovedBy = SafeItem(reader, "ApprovedBy", Nothing)
                            result.Used = SafeItem(reader, "Used", Nothing)
                            result.Title = SafeItem(reader, "Title", Nothing)
                            ' A NULL category falls back to 1.
                            result.Category = SafeItem(Of Integer)(reader, "Category", 1)

                            ' The current UTC time is read once, so a story missing both dates
                            ' gets the same fallback value in both fields.
                            Dim dtBlank As Date = Date.UtcNow
                            result.CreatedDateUtc = SafeItem(Of Date)(reader, "Created", dtBlank)
                            result.LastModifiedDateUtc = SafeItem(Of Date)(reader, "LastModified", dtBlank)

                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Rethrowing keeps the original stack trace. Unlike the public methods, this one
            ' reports nothing itself.
            Throw
        End Try

        ' Reached only when the read completed without error.
        Return result

    End Function

#End Region

#End Region

End Class
End Namespace
