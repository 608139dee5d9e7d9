' Reads scheduling deck data for a station from the MediaDeck and MediaDeckShifts tables through
' the _MyriadDatabase connection factory. The highest deck position for an item type and
' media-type category is read asynchronously, with a blocking wrapper for synchronous callers.
' Deck shifts are read with optional filters and folded into one CategoryDeckShifts per item type,
' category and shift type, each holding a day-by-hour grid of values. Both readers report failures
' through ReportError, passing silentMode, and return -1 or Nothing instead of throwing.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Directory6
Imports Newtonsoft.Json

Namespace Schedule
''' <summary>Class Storage.
''' </summary>
Partial Public Class Storage
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' ReadLastDeckPositionAsync for callers that can't await (inside a write transaction).
    ''' </summary>
    Public Function ReadLastDeckPosition(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, silentMode As Boolean) As Integer
        ' Task.Run runs the async work on the thread pool so blocking on Result does not wait on
        ' the caller's own context; the async method catches its own exceptions, so a failure
        ' comes back here as -1.
        Return Task.Run(Function() ReadLastDeckPositionAsync(stationId, itemType, categoryNumber, silentMode)).Result
    End Function

    ''' <summary>
    ''' Returns the highest deck position for a station, item type and media-type category, or -1
    ''' when the database is missing, cannot be opened or cannot be read.
    ''' </summary>
    Public Async Function ReadLastDeckPositionAsync(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, silentMode As Boolean) As Task(Of Integer)

        ' -1 is the same value the catch block returns, so callers cannot tell a missing database
        ' from a read error.
        If _MyriadDatabase Is Nothing Then Return -1

        Try
            Using db = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sSql = "SELECT TOP 1 Position FROM MediaDeck
WHERE MediaDeck.StationId=@StationId AND MediaDeck.ItemType=@ItemType and AttributeType=@attributeType and AttributeNumber=@categoryNumber
ORDER BY Position DESC"
                Using myCommand As SqlCommand = New SqlCommand(sSql, db)
                    myCommand.Parameters.AddWithValue("@stationid", stationId)
                    myCommand.Parameters.AddWithValue("@itemType", CInt(itemType))
                    ' The attribute type is fixed to MediaType, so categoryNumber is only matched
                    ' as a media-type attribute number.
                    myCommand.Parameters.AddWithValue("@attributeType", AttributeTypeInfo.AttributesTypeEnum.MediaType)
                    myCommand.Parameters.AddWithValue("@categoryNumber", categoryNumber)
                    Dim maxPositionNo = Await myCommand.ExecuteScalarRetryAsync(5, 250)
                    Return CInt(maxPositionNo)
                End Using
            End Using

        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSchedulingDecksText, ex, silentMode, False)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Reads shift values for a station, narrowed by each non-null filter, grouped per item type,
    ''' category and shift type; returns Nothing when there is no database object or reading fails,
    ''' and an empty list when no rows match.
    ''' </summary>
    Public Async Function ReadDeckShiftsAsync(stationId As Integer, itemType As MediaItemTypes?, categoryNumber As Integer?, shiftType As ShiftTypeEnum?, silentMode As Boolean) As Task(Of List(Of CategoryDeckShifts))

        EnterMethod2(DebugMode.Database, "")
        If _MyriadDatabase Is Nothing Then
            ExitMethod2(DebugMode.Database, "No DB Object")
            Return Nothing
        End If
        Try
            Using db = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sSql As String = "SELECT [ItemType],[CategoryNumber],[ShiftType],[DayNumber],[HourNumber],[ShiftValue] 
FROM [MediaDeckShifts] 
WHERE StationId=@StationId"
                ' Each clause is appended only when its argument has a value, and its parameter is
                ' added below under the same test, keeping the SQL and the parameters in step.
                If itemType IsNot Nothing Then sSql &= " AND ItemType=@itemType"
                If categoryNumber IsNot Nothing Then sSql &= " AND CategoryNumber=@categoryNumber"
                If shiftType IsNot Nothing Then sSql &= " AND ShiftType=@shiftType"
                ' The grouping below depends on this order: rows with the same item type, category
                ' and shift type arrive together, so each key gets one group instead of being
                ' split into several.
                sSql &= " ORDER BY ItemType,CategoryNumber,ShiftType,DayNumber,HourNumber"

                Dim shifts = New List(Of CategoryDeckShifts)
                Using myCommand As New SqlCommand(sSql, db)
                    myCommand.Parameters.AddWithValue("@stationid", stationId)
                    If itemType IsNot Nothing Then myCommand.Parameters.AddWithValue("@itemType", CInt(itemType.Value))
                    If categoryNumber IsNot Nothing Then myCommand.Parameters.AddWithValue("@categoryNumber", categoryNumber.Value)
                    If shiftType IsNot Nothing Then myCommand.Parameters.AddWithValue("@shiftType", CInt(shiftType.Value))
                    Using myData = Await myCommand.ExecuteReaderRetryAsync(5, 250)
                        Dim currentGroup As CategoryDeckShifts = Nothing
                        Do While Await myData.ReadAsync()
                            Dim itemTypeDB As MediaItemTypes = myData.SafeItem("ItemType", MediaItemTypes.Advertisements)
                            Dim categoryNumberDB As Integer = myData.SafeItem("CategoryNumber", 0)
                            Dim shiftTypeDb As ShiftTypeEnum = myData.SafeItem("ShiftType", ShiftTypeEnum.Kick)
                            ' A new group starts whenever any key column differs from the previous
                            ' row; rows keyed (A,3,K), (A,3,K), (A,4,K) produce two groups.
                            If currentGroup Is Nothing OrElse currentGroup.ItemType <> itemTypeDB OrElse currentGroup.CategoryNumber <> categoryNumberDB OrElse currentGroup.ShiftType <> shiftTypeDb Then
                                currentGroup = New CategoryDeckShifts With {.StationId = stationId, .ItemType = itemTypeDB, .ShiftType = shiftTypeDb, .CategoryNumber = categoryNumberDB}
                                shifts.Add(currentGroup)
                            End If
                            With currentGroup
                                Dim dayNumber As Integer = myData.SafeItem("DayNumber", 0)
                                Dim hourNumber As Integer = myData.SafeItem("HourNumber", 0)
                                ' Days 1 to 14 map to DayShifts indexes 0 to 13, and hours index
                                ' ItemCount directly; DayNumber 3, HourNumber 7, ShiftValue 4 sets
                                ' DayShifts(2).ItemCount(7) to 4. Out-of-range rows are skipped,
                                ' but a group they started is still kept.
                                If IsInRange(dayNumber, 1, 14) AndAlso IsInRange(hourNumber, 0, 23) Then
                                    .DayShifts(dayNumber - 1).ItemCount(hourNumber) = myData.SafeItem("ShiftValue", 0)
                                End If
                            End With
                        Loop
                    End Using
                End Using
                ExitMethod2(DebugMode.Database, "Returning " & shifts.Count)
                Return shifts
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadDeckShiftsText, ex, silentMode, False)
            ExitMethod2(DebugMode.Database, "")
            Return Nothing
        End Try

    End Function

End Class

End Namespace
