' Loads one bulletin by its reference. A row from Bulletins becomes a Bulletin object, then its
' BulletinItems rows are read and appended to it. Both queries run one after another on a single
' connection. Items of the collection type are also given story information from
' ReadStoryInfoAsync.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports System.Data.SqlClient
Imports System.Math

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase

    Async Function ReadBulletinAsync(ByVal reference As Integer) As Task(Of ObjectResult(Of Bulletin)) Implements INewsDatabase.ReadBulletinAsync
        Dim result As ObjectResult(Of Bulletin)

        ' One connection serves both queries. The first reader is disposed at the end of its Using
        ' block before the second command runs, because a default SqlClient connection allows only
        ' one open reader at a time.
        Using con As SqlConnection = Await GetNewDbConnectionAsync()

            Using cmd As New SqlCommand("SELECT * FROM [Bulletins] WHERE [Reference] = @Ref", con)

                cmd.Parameters.AddWithValue("@Ref", reference)

                Using rd As SqlDataReader = Await cmd.ExecuteReaderRetryAsync(5, 250)
                    ' When no row matches, the method ends early with a null bulletin and a
                    ' message, so the item query never runs.
                    If Not Await rd.ReadAsync Then
                        Return New ObjectResult(Of Bulletin)(Nothing, "Bulletin not found")
                    End If

                    ' result is created only once a row exists, and the item loop below relies on
                    ' it being set.
                    result = New ObjectResult(Of Bulletin)

                    ' Reference is taken from the argument, not the row. RecordMediaId passes
                    ' through Val before CInt, so "42" gives 42 and text with no leading number
                    ' gives 0.
                    Dim bulletin As New Bulletin With
                    {
                        .Reference = reference,
                        .Category = rd.SafeItem("Category", 0),
                        .Title = rd.SafeItem("Title", Nothing),
                        .BulletinType = rd.SafeItem("BulletinType", Bulletin.BulletinTypeEnum.BulletinType_Standard),
                        .BulletinTime = CSng(rd.SafeItem("BulletinTime", 0)),
                        .CreatedDateUtc = CDate(rd.SafeItem("CreatedUtc", Nothing)),
                        .LastModifiedDateUtc = CDate(rd.SafeItem("LastModifiedUtc", Nothing)),
                        .UsedCount = rd.SafeItem("UsedCount", 0),
                        .UsedHistory = rd.SafeItem("UsedHistory", Nothing),
                        .MaxRecordingLength = CSng(rd.SafeItem("MaxRecordingLength", 0)),
                        .RecordingMediaId = CInt(Val(rd.SafeItem("RecordMediaId", "0"))),
                        .PadList = rd.SafeItem("PadList", Nothing),
                        .PostRecordingTasks = rd.SafeItem("PostRecordingTasks", Nothing),
                        .PadPauses = rd.SafeItem("PadPauses", 0),
                        .IsLocked = rd.SafeItem("Locked", False)
                    }

                    result.Result = bulletin

                End Using

            End Using

            ' Items arrive in ascending Position order, which is the order AppendItem receives
            ' them.
            Using lCmd As New SqlCommand("SELECT * FROM [BulletinItems] WHERE [BulletinReference] = @Ref ORDER BY [Position]", con)

                lCmd.Parameters.AddWithValue("@Ref", reference)

                Using rd As SqlDataReader = Await lCmd.ExecuteReaderRetryAsync(5, 250)

                    While Await rd.ReadAsync
                        Dim item As New BulletinItem With
                        {
                            .Position = rd.SafeItem("Position", 0),
                            .ReferenceTime = CSng(rd.SafeItem("ReferenceTime", 0)),
                            .AudioDuration = CSng(rd.SafeItem("AudioDuration", 0)),
                            .ItemType = CType(rd.SafeItem("ItemType", 0), NewsItemTypeEnum),
                            .IsLocked = rd.SafeItem("Locked", False),
                            .BulletinAmends = rd.SafeItem("BulletinAmends", Nothing),
                            .Reference = rd.SafeItem("ItemReference", 0)
                        }

                        ' The item is appended before its Item property is filled in below.
                        result.Result.AppendItem(item)

                        ' This compares the raw column value, not the SafeItem result. Only
                        ' collection rows get extra data; element groups and media items leave
                        ' Item unset.
                        Select Case rd("ItemType")

                            Case NewsItemTypeEnum.NewsBulletin_ElementGroup

                            Case NewsItemTypeEnum.NewsBulletin_Collection

                                ' For collection rows, ItemReference holds a story reference,
                                ' which is passed with an empty Guid.
                                Dim c = Await ReadStoryInfoAsync(rd.SafeItem("ItemReference", 0), Guid.Empty)
                                item.Item = c

                            Case NewsItemTypeEnum.MediaItem

                        End Select

                    End While

                End Using

            End Using

        End Using

        Return result

    End Function

End Class
End Namespace
