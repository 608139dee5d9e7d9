' Reads one bulletin and its items from the legacy news database into a single Bulletin object.
' One connection runs two queries in turn: first the Bulletins row for the reference, then the
' BulletinItems rows sorted by Position, each appended to that bulletin. Items whose type is
' NewsItem also get their story attached through ReadStoryInfoAsync. A reference with no Bulletins
' row gives a result carrying a message instead of a bulletin.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Events
Imports NewsItemStateEnum = GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemStateEnum
Imports NewsItemTypeEnum = GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemTypeEnum
Imports NewsItemStatus = GaldeLio.MyriadDatabaseCore6.News.NewsItemStatus

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
  Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase, INewsSr6, INotifyPropertyChanged

    ''' <summary>
    ''' Returns a result whose Result holds the filled bulletin, or a Nothing result with the text
    ''' "Bulletin not found" when no row matches.
    ''' </summary>
    Public Async Function ReadBulletinAsync(reference As Integer) As Task(Of ObjectResult(Of Bulletin)) Implements INewsDatabase.ReadBulletinAsync
      Dim mResult As ObjectResult(Of Bulletin)
      Using SqlConnection = Await GetNewDbConnectionAsync()
        Using Command As New SqlCommand("SELECT * FROM [Bulletins] WHERE [Reference] = @Ref", SqlConnection)
          Command.Parameters.AddWithValue("@Ref", reference)
          ' Only the first row is read, so if several rows share the reference, only the first one
          ' returned is used.
          Using BulletinReader = Await DatabaseMethods.ExecuteReaderRetryAsync(Command, 5, 250)
            If Await BulletinReader.ReadAsync Then
              mResult = New ObjectResult(Of Bulletin)
              ' Each column is read through SafeItem with a fallback as its third argument.
              ' RecordHDReference is read as a string and turned into a number by Val, which takes
              ' the leading digits, so "123" gives 123, "12abc" gives 12, and the fallback "0"
              ' gives 0.
              Dim Bulletin As New Bulletin() With {.Reference = reference, .Category = DatabaseMethods.SafeItem(Of Integer)(BulletinReader, "Category", 0), .Title = DatabaseMethods.SafeItem(Of String)(BulletinReader, "Title", Nothing),
                .BulletinType = DatabaseMethods.SafeItem(Of Bulletin.BulletinTypeEnum)(BulletinReader, "BulletinType", Bulletin.BulletinTypeEnum.Dynamic), .BulletinTime = DatabaseMethods.SafeItem(Of Integer)(BulletinReader, "BulletinTime", 0),
                .CreatedDateUtc = CDate(DatabaseMethods.SafeItem(Of String)(BulletinReader, "Created", Nothing)), .LastModifiedDateUtc = CDate(DatabaseMethods.SafeItem(Of String)(BulletinReader, "LastModified", Nothing)),
                .UsedCount = DatabaseMethods.SafeItem(Of Integer)(BulletinReader, "UsedCount", 0), .UsedHistory = DatabaseMethods.SafeItem(Of String)(BulletinReader, "UsedHistory", Nothing),
                .MaxRecordingLength = DatabaseMethods.SafeItem(Of Integer)(BulletinReader, "MaxRecordingLength", 0), .RecordingMediaId = CInt(Val(DatabaseMethods.SafeItem(Of String)(BulletinReader, "RecordHDReference", "0"))), .PadList = DatabaseMethods.SafeItem(Of String)(BulletinReader, "PadList", Nothing),
                .PostRecordingTasks = DatabaseMethods.SafeItem(Of String)(BulletinReader, "PostRecordingTasks", Nothing), .PadPauses = DatabaseMethods.SafeItem(Of Integer)(BulletinReader, "PadPauses", 0), .IsLocked = DatabaseMethods.SafeItem(Of Boolean)(BulletinReader, "Locked", False)}
              mResult.Result = Bulletin
            Else
              ' This early return skips the item query, so a missing bulletin never reads
              ' BulletinItems.
              Return New ObjectResult(Of Bulletin)(Nothing, "Bulletin not found")
            End If
          End Using
        End Using
        '   Loading the Bulletin Items
        Using BulletinItemCommand As New SqlCommand("SELECT * FROM [BulletinItems] WHERE [BulletinReference] = @Ref ORDER BY [Position]", SqlConnection)
          ' This command runs only after the bulletin reader's Using block has closed it, because
          ' a SqlConnection without multiple active result sets allows just one open reader at a
          ' time.
          BulletinItemCommand.Parameters.AddWithValue("@Ref", reference)
          Using BulletinItemReader = Await DatabaseMethods.ExecuteReaderRetryAsync(BulletinItemCommand, 5, 250)
            Do While Await BulletinItemReader.ReadAsync
              Dim BulletinItem As New BulletinItem() With {.Position = DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "Position", 0), .ReferenceTime = DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "ReferenceTime", 0),
                .AudioDuration = DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "AudioDuration", 0),
                .ItemType = CType(DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "ItemType", 0), NewsItemTypeEnum), .IsLocked = DatabaseMethods.SafeItem(Of Boolean)(BulletinItemReader, "Locked", False),
                .BulletinAmends = DatabaseMethods.SafeItem(Of String)(BulletinItemReader, "BulletinAmends", Nothing), .Reference = DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "ItemReference", 0)}
              ' Items are appended in the Position order set by the query's ORDER BY, so the
              ' bulletin keeps the stored running order.
              mResult.Result.AppendItem(BulletinItem)
              ' The case is chosen from the raw column value. Only NewsItem loads anything extra;
              ' NewsStart, PostRoll and any other type leave Item unset.
              Select Case BulletinItemReader("ItemType")
                Case NewsItemTypeEnum.NewsStart
                Case NewsItemTypeEnum.NewsItem
                  ' The story is fetched once for each news item while the item reader is still
                  ' open, so a bulletin with n stories makes n further reads.
                  Dim Story = Await ReadStoryInfoAsync(DatabaseMethods.SafeItem(Of Integer)(BulletinItemReader, "ItemReference", 0))
                  BulletinItem.Item = Story
                Case NewsItemTypeEnum.PostRoll
              End Select
            Loop
          End Using
        End Using
      End Using
      ' Reached only when the bulletin row was found, so mResult has always been assigned here.
      Return mResult
    End Function
  End Class
End Namespace
