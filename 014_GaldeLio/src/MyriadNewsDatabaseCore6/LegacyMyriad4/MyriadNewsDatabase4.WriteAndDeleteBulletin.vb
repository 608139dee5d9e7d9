' Persists news bulletins for this legacy database class: a save writes the bulletin row and its
' items, and a delete removes both. A save runs inside one ReadCommitted transaction scope on a
' single connection. It reads the stored category of an existing bulletin, inserts or updates the
' Bulletins row, and replaces all of its BulletinItems rows. It then writes edit-history records
' through AddToEditHistoryAsync. A bulletin whose Reference is zero or less counts as new and
' takes its database identity as its Reference. Both methods catch exceptions and return them
' inside their result objects.
Imports System.ComponentModel

Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Text
Imports System.Transactions
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Converters
Imports GaldeLio.Common6.MarkupConverter
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabase4
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase
    Implements INewsSr6
    Implements INotifyPropertyChanged



    ''' <summary>
    ''' Returns the saved Reference on success, or 0 with the exception on failure. For example, a
    ''' bulletin with Reference 0 is inserted, SCOPE_IDENTITY yields an identity such as 57, and
    ''' both the result and bulletin.Reference become 57.
    ''' </summary>
    Public Overloads Async Function WriteBulletinAsync(bulletin As Bulletin) As Task(Of IntegerResult) Implements INewsDatabase.WriteBulletinAsync
        If bulletin Is Nothing Then Return New IntegerResult(0, New ArgumentNullException("bulletin"))
        ' Kept so that the catch block can undo the identity assigned by the insert if a later
        ' step fails and the transaction rolls back.
        Dim originalReference As Integer = bulletin.Reference

        Try
            'New or Modified Bulletin
            Dim IsNewBulletin As Boolean = bulletin.Reference <= 0

            ' Nothing commits unless Complete is reached. Any exception leaves the scope
            ' uncompleted, so its disposal discards the row, item and history writes together.
            Using tcScope As TransactionScope = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)

                Using conn As SqlConnection = Await GetNewDbConnectionAsync()

                    Dim sql As String = ""
                    Dim newbulletinref As Integer

                    'Get the existing record Category (if it exists)
                    If IsNewBulletin = False Then
                        Using enCommand As New SqlCommand("SELECT [Category] FROM [Bulletins] WHERE [Reference] = @Ref", conn)
                            enCommand.Parameters.AddWithValue("@Ref", bulletin.Reference)
                            ' Despite its name, newbulletinref holds the category stored before
                            ' this save, and is later compared with bulletin.Category to detect a
                            ' move. For a new bulletin it stays 0 and is never checked.
                            newbulletinref = CInt(Await enCommand.ExecuteScalarRetryAsync(5, 250))
                        End Using
                    End If

                    If IsNewBulletin = True Then
                        ' The trailing SELECT SCOPE_IDENTITY() makes the batch return the identity
                        ' generated by this insert, which ExecuteScalar reads.
                        sql = "INSERT INTO [Bulletins] (Category,Title,BulletinType,BulletinTime,
                                                    Created,LastModified,UsedCount,UsedHistory,
                                                    ImportAdverts,StationDatabase,PadList,RecordHDReference, 
                                                    MaxRecordingLength, PostRecordingTasks,PadPauses,Locked) 
                                                  VALUES (@Category,@Title,@BulletinType,@BulletinTime,
                                                    @Created,@LastModified,@UsedCount,@UsedHistory,
                                                    @ImportAdverts,@StationDatabase,@PadList,@RecordHDReference, 
                                                    @MaxRecordingLength, @PostRecordingTasks,@PadPauses,@Locked); SELECT SCOPE_IDENTITY();"
                    Else

                        ' Created is absent here, so an existing bulletin keeps its original
                        ' creation time.
                        sql = "UPDATE [Bulletins] SET Category = @Category,
                            Title = @Title,
                            BulletinType = @BulletinType,
                            BulletinTime = @BulletinTime,
                            LastModified = @LastModified,
                            UsedCount = @UsedCount,
                            UsedHistory = @UsedHistory,
                            ImportAdverts = @ImportAdverts,
                            StationDatabase = @StationDatabase,
                            PadList = @PadList,
                            RecordHDReference = @RecordHDReference, 
                            MaxRecordingLength = @MaxRecordingLength,
                            PostRecordingTasks = @PostRecordingTasks,
                            PadPauses = @PadPauses,
                            Locked = @Locked
                            WHERE [Reference] = @Ref"
                    End If


                    'Save the Bulletin
                    Using itCommand As New SqlCommand(sql, conn)

                        With itCommand.Parameters

                            ' @Ref is only referenced by the UPDATE text, and @Created only by the
                            ' INSERT text, but both parameter sets are added whichever statement
                            ' runs.
                            .AddWithValue("@Ref", bulletin.Reference)

                            .AddWithValue("@Category", bulletin.Category)
                            .AddWithValue("@Title", bulletin.Title)
                            .AddWithValue("@BulletinType", bulletin.BulletinType)
                            .AddWithValue("@BulletinTime", bulletin.BulletinTime)

                            Dim Created As Date = Now
                            ' Both timestamps come from one local-time reading converted to UTC,
                            ' so a new row gets identical Created and LastModified values.
                            Dim LastModified As Date = Created.ToUniversalTime
                            .AddWithValue("@Created", LastModified)
                            .AddWithValue("@LastModified", LastModified)

                            .AddWithValue("@UsedCount", bulletin.UsedCount)
                            .AddWithValue("@UsedHistory", bulletin.UsedHistory)

                            ' These two columns are written as NULL on every insert and update.
                            .AddWithValue("@ImportAdverts", DBNull.Value)
                            .AddWithValue("@StationDatabase", DBNull.Value)

                            .AddWithValue("@PadList", bulletin.PadList)

                            .AddWithValue("@RecordHDReference", bulletin.RecordingMediaId)
                            .AddWithValue("@MaxRecordingLength", bulletin.MaxRecordingLength)
                            .AddWithValue("@PostRecordingTasks", bulletin.PostRecordingTasks)
                            .AddWithValue("@PadPauses", bulletin.PadPauses)

                            .AddWithValue("@Locked", bulletin.IsLocked)

                            If IsNewBulletin = True Then
                                ' The identity is assigned here, before the transaction commits,
                                ' which is why the catch block restores originalReference.
                                bulletin.Reference = CInt(Await itCommand.ExecuteScalarRetryAsync(5, 250))
                            Else
                                Await itCommand.ExecuteNonQueryRetryAsync(5, 250)
                            End If

                        End With
                    End Using


                    'delete the existing Bulletin Items
                    If IsNewBulletin = False Then

                        ' Items are replaced wholesale: all stored rows are deleted and the
                        ' current list is reinserted, so removed or reordered items need no
                        ' separate handling.
                        Using deCommand As New SqlCommand("DELETE FROM [BulletinItems] WHERE [BulletinReference] = @Ref", conn)
                            deCommand.Parameters.AddWithValue("@Ref", bulletin.Reference)

                            Await deCommand.ExecuteNonQueryRetryAsync(5, 250)
                        End Using
                    End If

                    'Save the Bulletin items
                    For Each item In bulletin.Items
                        Using itCommand As New SqlCommand("INSERT INTO [BulletinItems] 
                                                            ([BulletinReference],[Position],[ItemReference],[ItemType],[ReferenceTime],[AudioDuration],[Locked],[BulletinAmends]) 
                                                    VALUES 
                                                            (@BulletinReference,@Position,@ItemReference,@ItemType,@ReferenceTime,@AudioDuration,@Locked,@BulletinAmends)",
                                                       conn)

                            With itCommand.Parameters
                                ' This runs after the insert, so the items of a new bulletin
                                ' attach to its fresh identity.
                                .AddWithValue("@BulletinReference", bulletin.Reference)
                                .AddWithValue("@Position", item.Position)
                                .AddWithValue("@ItemReference", item.Reference)
                                .AddWithValue("@ItemType", item.ItemType)
                                .AddWithValue("@ReferenceTime", item.ReferenceTime)
                                .AddWithValue("@AudioDuration", item.AudioDuration)
                                .AddWithValue("@Locked", item.IsLocked)
                                ' A Nothing BulletinAmends becomes DBNull, because AddWithValue
                                ' needs DBNull.Value to send a SQL NULL.
                                .AddWithValue("@BulletinAmends", If(item.BulletinAmends, DBNull.Value))

                                Await itCommand.ExecuteNonQueryRetryAsync(5, 250)
                            End With
                        End Using
                    Next

                    'Edit Transaction date must be consistent for all changes
                    Dim etDate As Date = Date.UtcNow

                    'If the Bulletin category has changed then add a history record
                    If IsNewBulletin = False AndAlso newbulletinref <> bulletin.Category Then
                        ' The new category's description is resolved by wrapping
                        ' _BulletinCategories in a temporary Category and passing it to
                        ' FindCategory, then reading newcat. If newcat is still Nothing, the
                        ' message falls back to the numeric category, giving text such as
                        ' "Bulletin moved to Category '12'".
                        Dim newcat As Category = Nothing
                        Dim NewDB As New Category

                        NewDB.Categories.AddRange(_BulletinCategories)

                        FindCategory(bulletin.Category, NewDB, newcat)

                        Await AddToEditHistoryAsync(conn, NewsItemTypeEnum.BULLETIN, bulletin.Reference, etDate, $"Bulletin moved to Category '{If(newcat IsNot Nothing, newcat.Description, bulletin.Category)}'")
                    End If

                    'Add a history record
                    Await AddToEditHistoryAsync(conn, NewsItemTypeEnum.BULLETIN, bulletin.Reference, etDate, "Bulletin Saved")

                End Using

                ' This is reached only after every write has succeeded, and it lets the scope
                ' commit when disposed.
                tcScope.Complete()
            End Using

            Return New IntegerResult(bulletin.Reference)
        Catch ex As Exception
            ' The inserted identity was rolled back with the transaction, so the caller's object
            ' gets its original Reference back.
            bulletin.Reference = originalReference
            Return New IntegerResult(0, ex)
        End Try

    End Function


    ''' <summary>
    ''' Returns True after both deletes and the history record succeed, or the caught exception
    ''' otherwise. No transaction scope is created here.
    ''' </summary>
    Public Async Function DeleteBulletinAsync(reference As Integer) As Task(Of BooleanResult) Implements INewsDatabase.DeleteBulletinAsync
        Try

            Using conn As SqlConnection = Await GetNewDbConnectionAsync()
                Dim sb As New StringBuilder("")

                ' The child BulletinItems rows are removed before their parent Bulletins row,
                ' within one command that shares a single @Ref parameter.
                sb.AppendLine("DELETE FROM [BulletinItems] WHERE [BulletinReference] = @Ref;")
                sb.AppendLine("DELETE FROM [Bulletins] WHERE [Reference] = @Ref;")

                Using deCommand As New SqlCommand(sb.ToString, conn)
                    deCommand.Parameters.AddWithValue("@Ref", reference)
                    Await deCommand.ExecuteNonQueryRetryAsync(5, 250)
                End Using

                'Add a history record
                Await AddToEditHistoryAsync(conn, NewsItemTypeEnum.BULLETIN, reference, Date.UtcNow, "Bulletin Deleted")

            End Using

            ' The affected row count is not checked, so a reference with no matching rows also
            ' reaches this line.
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try

    End Function

End Class
End Namespace
