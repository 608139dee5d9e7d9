' Writes a station's split groups to the SplitGroups table inside one ReadCommitted transaction
' scope, optionally deleting that station's existing rows first and then upserting each group with
' a single IF NOT EXISTS insert-or-update statement. WriteSplitGroupsAsync owns the connection and
' the scope, and passes that connection to WriteSplitGroupInternalAsync for every group. Any
' failure returns False before scope.Complete, so nothing written in that call is committed. The
' _WritingSplitGroupsInProgress flag makes a second call return False while one is running, and it
' is cleared before every later return. The two media sync overrides do no database work and only
' yield or delay.
#If NETFRAMEWORK Then
Imports System.Data.SqlClient
#Else
Imports Microsoft.Data.SqlClient
#End If

Imports System.Transactions
Imports System.Xml.Linq
Imports System.Data.Common
Imports CsvHelper.Configuration

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6.Directory.Station
Imports GaldeLio.Directory6.Directory.Shows
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MediaItems
Imports GaldeLio.MyriadCore6.ProgrammingItems
Imports GaldeLio.MyriadCore6.EnumExtensions
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Licensing6

Partial Public Class MyriadDatabase
  Inherits MyriadDatabaseBase


#Region "split groups"
  ''' <summary>
  ''' A negative stationId or a Nothing list returns False before the in-progress flag is touched.
  ''' An empty list writes nothing and still commits, so with replaceAllExisting set it leaves the
  ''' station with no split groups.
  ''' </summary>
  Public Async Function WriteSplitGroupsAsync(stationId As Integer, items As List(Of SplitGroup), replaceAllExisting As Boolean, silentMode As Boolean) As Task(Of Boolean)
    If stationId < 0 Then
      Return False
    End If
    If items Is Nothing Then
      Return False
    End If
    ' An overlapping call is refused rather than queued, so callers must check the result and
    ' retry themselves.
    If _WritingSplitGroupsInProgress Then
      Return False
    End If
    _WritingSplitGroupsInProgress = True

    Try
      ' scope.Complete is reached only after every group has been written, so any early Return
      ' disposes the scope uncompleted and the transaction is not committed.
      Using scope = DatabaseMethods.CreateTransactionScope(IsolationLevel.ReadCommitted)
        Using cn = Await GetNewDbConnectionAsync(False)
          If replaceAllExisting Then
            Try
              'remove the old items
              Dim cm As New SqlCommand("DELETE FROM SplitGroups WHERE StationId=@stationId", cn)
              cm.Parameters.AddWithValue("@stationId", stationId)
              Await DatabaseMethods.ExecuteNonQueryRetryAsync(cm)
            Catch ex As Exception
              ReportError(My.Resources.DatabaseResources.RemovingOldSplitGroupsFromDatabaseText, ex, silentMode)
              _WritingSplitGroupsInProgress = False
              Return False
            End Try
          End If
          ' Groups are written in list order, and the first failure stops the rest from being
          ' attempted.
          For Each item In items
            If Await WriteSplitGroupInternalAsync(cn, stationId, item, silentMode) = False Then
              'failed to write one
              _WritingSplitGroupsInProgress = False
              Return False
            End If
          Next
          scope.Complete()
          _WritingSplitGroupsInProgress = False
          Return True
        End Using
      End Using
    Catch ex As Exception
      ' This catch covers failures in creating the scope or the connection, plus any exception
      ' that escapes the delete or upsert handling inside.
      ReportError(My.Resources.DatabaseResources.GettingDatabaseConnectionToWriteSplitGroupsText, ex, silentMode, False)
      _WritingSplitGroupsInProgress = False
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Upserts one row keyed by StationId and GroupId on the caller's connection. It returns True
  ''' when the statement reports at least one affected row, and it reports the group id through
  ''' ReportError on failure.
  ''' </summary>
  Friend Async Function WriteSplitGroupInternalAsync(cn As SqlConnection, stationId As Integer, splitGroup As SplitGroup, silentMode As Boolean) As Task(Of Boolean)
    Dim s As XElement = <sql>
                          IF NOT EXISTS(SELECT TOP 1 1 FROM [SplitGroups] 
                          WHERE StationId=@StationId AND GroupId=@groupId)
                            BEGIN 
                              INSERT INTO [SplitGroups] (StationId, GroupId, GroupTitle, IsSweeper, MediaId, PriorityLength, ShortestLength, LongestLength)
                              VALUES                    (@StationId,@GroupId,@GroupTitle,@IsSweeper,@MediaId,@PriorityLength,@ShortestLength,@LongestLength)
                            END
                          ELSE
                            BEGIN
                              UPDATE [SplitGroups]
                                  SET [StationId] = @StationId
                                      ,[GroupTitle] = @GroupTitle
                                      ,[IsSweeper] = @IsSweeper
                                      ,[MediaId] = @MediaId
                                      ,[PriorityLength] = @PriorityLength
                                      ,[ShortestLength] = @ShortestLength
                                      ,[LongestLength]=@LongestLength
                                  WHERE StationId=@StationId AND GroupId=@GroupId 
                            END
                        </sql>
    Dim splitItem = splitGroup
    DbCoreDebug.Debug("Trying to update SplitGroup '{0}'", splitItem.ToString)
    Using cm2 As New SqlCommand(s.Value, cn)
      With cm2.Parameters
        .Add("@StationId", SqlDbType.Int).Value = stationId
        .Add("@GroupId", SqlDbType.Int).Value = splitItem.GroupId
        .Add("@GroupTitle", SqlDbType.NVarChar).Value = splitItem.GroupTitle
        .Add("@IsSweeper", SqlDbType.Bit).Value = splitItem.IsSweeper
        ' A MediaId of 0 is stored as NULL rather than 0, so a group without media keeps the
        ' column empty.
        .Add("@MediaId", SqlDbType.Int).Value = If(splitItem.MediaId = 0, DBNull.Value, splitItem.MediaId)
        ' The lengths are stored as seconds in Real columns. For example, a PriorityLength of 1
        ' minute 30 seconds is written as 90.
        .Add("@PriorityLength", SqlDbType.Real).Value = splitItem.PriorityLength.TotalSeconds
        .Add("@ShortestLength", SqlDbType.Real).Value = splitItem.ShortestLength.TotalSeconds
        .Add("@LongestLength", SqlDbType.Real).Value = splitItem.LongestLength.TotalSeconds
      End With
      Try
        Dim numRows = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cm2, , 10)
        ' A count of zero means neither the insert branch nor the update branch affected a row,
        ' and that is treated as a failure just like an exception.
        If numRows = 0 Then
          DbCoreDebug.Debug("failed to update/insert split group somehow")
          ReportError(String.Format(My.Resources.DatabaseResources.AddingNewSplitGroup0ToDatabaseText, splitItem.GroupId), Nothing, silentMode)
          Return False
        Else
          Return True
        End If
      Catch ex As Exception
        ReportError(String.Format(My.Resources.DatabaseResources.AddingNewSplitGroup0ToDatabaseText, splitItem.GroupId), ex, silentMode)
        Return False
      End Try
    End Using
  End Function


  ''' <summary>
  ''' Reports every item as synced without examining items or checkType.
  ''' </summary>
  Public Overrides Async Function CheckMediaItemsSyncedAsync(items As List(Of SyncMediaItemsStruct), checkType As CheckItemsSyncTypeEnum) As Task(Of Boolean)
    'to see if this is going to stop the deadlock
    Await Task.Yield
    Return True
  End Function

  ''' <summary>
  ''' Waits only one millisecond and does not read or check mediaId.
  ''' </summary>
  Public Overrides Async Function CheckMediaItemFileLastModifiedDateAsync(mediaId As Integer) As Task
    'for some reason if we don't wait here we get a deadlock with the DigitsClockDB stuff which we've no idea about
    Await Task.Delay(1)
  End Function

#End Region


End Class
