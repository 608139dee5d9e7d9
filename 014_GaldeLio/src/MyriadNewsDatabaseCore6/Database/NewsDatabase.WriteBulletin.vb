' Saves a news bulletin and its ordered item list in one transaction, inserting a new row or
' updating an existing one. A bulletin whose Reference is zero or negative is treated as new and
' takes the identity the database assigns. For an existing one, the stored category is read first,
' the header row is updated, and every child item row is deleted and written again from the
' object. Edit-history entries are then added, and the scope is completed only after every step
' has succeeded.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements INotifyPropertyChanged, MyriadDatabaseCore6.News.Database.INewsDatabase

#Region " Methods "

#Region " Public Methods "

#Region " Bulletins "

#Region " Write "

    ''' <summary>
    ''' Returns the bulletin's Reference on success, or 0 with the exception on failure. It never
    ''' throws to the caller, because a null argument and any exception inside both become a failed
    ''' IntegerResult.
    ''' </summary>
    Public Async Function WriteBulletinAsync(bulletin As MyriadDatabaseCore6.News.Bulletins.Bulletin) As Task(Of IntegerResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.WriteBulletinAsync
        If bulletin Is Nothing Then Return New IntegerResult(0, New ArgumentNullException(NameOf(bulletin)))

        ' Kept so a failed save can undo the identity written into the object during an insert,
        ' since that identity is lost when the transaction rolls back.
        Dim originalReference As Integer = bulletin.Reference
        Try
            Dim isNew As Boolean = (bulletin.Reference <= 0)
            ' Every command below runs on this one connection inside the scope, so the header, the
            ' item rows and the history entries are committed together or not at all.
            Using scope = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                Using conn = Await GetNewDbConnectionAsync()

                    Dim currentCategory As Integer
                    ' The category is read before the update overwrites it, so a category change
                    ' can be detected and logged later.
                    If Not isNew Then
                        Using cmd = New SqlCommand("SELECT [Category] FROM [Bulletins] WHERE [Reference] = @Ref", conn)
                            cmd.Parameters.AddWithValue("@Ref", bulletin.Reference)
                            currentCategory = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
                        End Using
                    End If

                    ' The insert ends with SCOPE_IDENTITY(), so one scalar call both inserts the
                    ' row and returns its new Reference. The update leaves CreatedUtc unchanged,
                    ' so the creation time is written only once.
                    Using cmd = New SqlCommand(If(isNew,
                                        "INSERT INTO [Bulletins] (Category,Title,BulletinType,BulletinTime,
                                                    CreatedUtc,LastModifiedUtc,UsedCount,UsedHistory,
                                                    ImportAdverts,StationDatabase,PadList,RecordMediaId, 
                                                    MaxRecordingLength, PostRecordingTasks,PadPauses,Locked) 
                                                  VALUES (@Category,@Title,@BulletinType,@BulletinTime,
                                                    @Created,@LastModified,@UsedCount,@UsedHistory,
                                                    @ImportAdverts,@StationDatabase,@PadList,@RecordMediaId, 
                                                    @MaxRecordingLength, @PostRecordingTasks,@PadPauses,@Locked); SELECT SCOPE_IDENTITY();",
                                        "UPDATE [Bulletins] SET Category = @Category,
                            Title = @Title,
                            BulletinType = @BulletinType,
                            BulletinTime = @BulletinTime,
                            LastModifiedUtc = @LastModified,
                            UsedCount = @UsedCount,
                            UsedHistory = @UsedHistory,
                            ImportAdverts = @ImportAdverts,
                            StationDatabase = @StationDatabase,
                            PadList = @PadList,
                            RecordMediaId = @RecordMediaId, 
                            MaxRecordingLength = @MaxRecordingLength,
                            PostRecordingTasks = @PostRecordingTasks,
                            PadPauses = @PadPauses,
                            Locked = @Locked
                            WHERE [Reference] = @Ref"), conn)

                        With cmd.Parameters

                            ' Both SQL texts share this parameter set, so some parameters go
                            ' unused in one branch: @Ref in the insert and @Created in the update.
                            .AddWithValue("@Ref", bulletin.Reference)
                            .AddWithValue("@Category", bulletin.Category)
                            .AddWithValue("@Title", bulletin.Title)
                            .AddWithValue("@BulletinType", bulletin.BulletinType)
                            .AddWithValue("@BulletinTime", bulletin.BulletinTime)

                            ' One timestamp feeds both columns, so a new row starts with
                            ' CreatedUtc equal to LastModifiedUtc.
                            Dim nowUtc = Now.ToUniversalTime
                            .AddWithValue("@Created", nowUtc)
                            .AddWithValue("@LastModified", nowUtc)

                            .AddWithValue("@UsedCount", bulletin.UsedCount)
                            .AddWithValue("@UsedHistory", bulletin.UsedHistory)
                            ' These two columns are always written as NULL, whatever the bulletin
                            ' holds.
                            .AddWithValue("@ImportAdverts", DBNull.Value)
                            .AddWithValue("@StationDatabase", DBNull.Value)
                            .AddWithValue("@PadList", bulletin.PadList)
                            .AddWithValue("@RecordMediaId", bulletin.RecordingMediaId)
                            .AddWithValue("@MaxRecordingLength", bulletin.MaxRecordingLength)
                            .AddWithValue("@PostRecordingTasks", bulletin.PostRecordingTasks)
                            .AddWithValue("@PadPauses", bulletin.PadPauses)
                            .AddWithValue("@Locked", bulletin.IsLocked)

                        End With

                        If isNew Then
                            ' SCOPE_IDENTITY() returns a decimal, so CInt converts it, and the
                            ' object now carries its database key for the item inserts below.
                            bulletin.Reference = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
                        Else
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                        End If

                    End Using

                    ' Items are replaced rather than merged. Deleting all existing rows and
                    ' inserting the current list means items removed from the bulletin disappear
                    ' and positions are rewritten exactly. A new bulletin has no rows to delete.
                    If Not isNew Then
                        Using cmd = New SqlCommand("DELETE FROM [BulletinItems] WHERE [BulletinReference] = @Ref", conn)
                            cmd.Parameters.AddWithValue("@Ref", bulletin.Reference)
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                        End Using
                    End If

                    ' One INSERT runs per item, each with its own command. An empty Items list
                    ' leaves the bulletin with no item rows.
                    For Each bItem In bulletin.Items
                        Using cmd = New SqlCommand("INSERT INTO [BulletinItems] 
                                                            ([BulletinReference],[Position],[ItemReference],[ItemType],[ReferenceTime],[AudioDuration],[Locked],[BulletinAmends]) 
                                                    VALUES 
                                                            (@BulletinReference,@Position,@ItemReference,@ItemType,@ReferenceTime,@AudioDuration,@Locked,@BulletinAmends)", conn)
                            With cmd.Parameters
                                .AddWithValue("@BulletinReference", bulletin.Reference)
                                .AddWithValue("@Position", bItem.Position)
                                .AddWithValue("@ItemReference", bItem.Reference)
                                .AddWithValue("@ItemType", bItem.ItemType)
                                .AddWithValue("@ReferenceTime", bItem.ReferenceTime)
                                .AddWithValue("@AudioDuration", bItem.AudioDuration)
                                .AddWithValue("@Locked", bItem.IsLocked)
                                ' A Nothing BulletinAmends is stored as a database NULL rather
                                ' than being passed as a missing value.
                                .AddWithValue("@BulletinAmends", If(bItem.BulletinAmends, DBNull.Value))
                            End With
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                        End Using
                    Next

                    ' A single timestamp is shared by the category-move entry and the save entry,
                    ' so both history rows for this save carry the same time.
                    Dim edited As Date = Date.UtcNow

                    ' Only existing bulletins can log a move, and only when the stored category
                    ' differs. For example, if the category read was 3 and the bulletin now holds
                    ' 7, a move entry is written.
                    If Not isNew AndAlso currentCategory <> bulletin.Category Then
                        Dim oldC As MyriadDatabaseCore6.News.Database.Category = Nothing
                        ' A temporary parent is filled with the configured bulletin categories so
                        ' that FindCategory can search them for the new category number.
                        Dim tempCats As New MyriadDatabaseCore6.News.Database.Category
                        tempCats.Categories.AddRange(DatabaseSettings.BulletinCategories)
                        FindCategory(bulletin.Category, tempCats, oldC)

                        ' The message names the destination category by its description. If no
                        ' match was found, it falls back to the raw number, e.g. "Bulletin moved
                        ' to Category '7'".
                        Await AddToEditHistoryAsync(conn, Enums.NewsItemTypeEnum.Bulletin, bulletin.Reference, edited, $"Bulletin moved to Category '{If(oldC IsNot Nothing, oldC.Description, CObj(bulletin.Category))}'")
                    End If

                    Await AddToEditHistoryAsync(conn, Enums.NewsItemTypeEnum.Bulletin, bulletin.Reference, edited, "Bulletin Saved")

                End Using

                ' Completion is the last step inside the scope. Any exception before it leaves the
                ' scope incomplete, so disposal rolls back everything written above.
                scope.Complete()
            End Using

            Return New IntegerResult(bulletin.Reference)

        Catch ex As Exception
            ' The object's Reference is put back, e.g. to 0 for a failed insert, so a retry is
            ' still treated as new.
            bulletin.Reference = originalReference
            Return New IntegerResult(0, ex)
        End Try
    End Function

#End Region

#End Region

#End Region

#End Region

End Class
End Namespace
