Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.BPlayDirectoryEntryProvider6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.BroadcastChannel
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.RegularExpressionEditor5
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MyriadQaeResources
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports GaldeLio.IlmClient
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6

Partial Public Class MyriadLog
    Implements ILog

#Region "Get Sequences"
    ''' <summary>
    ''' Returns the previous item sequence that belongs to the specified item type. If the type is not specified then the previous item sequence is returned
    ''' </summary>
    ''' <param name="startReference">Item reference for the start sequence - previous item is returned</param>
    ''' <param name="itemType">Return item only if of this type</param>
    ''' <returns>Previous Log item sequence</returns>
    Public Function ReadPreviousItemSequence(startReference As Integer, itemType As MyriadItemTypes?) As LogItemSequence
        Try
            Using DbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)

                ' T2 holds the start item's position, and T1 keeps only rows strictly before
                ' it in log order: a lower index in the same hour, or any earlier hour. If
                ' startReference does not exist, T2 is empty, the cross join yields no rows,
                ' and Nothing is returned.
                Dim sqlString As String = "SELECT TOP 1 T1.Reference,T1.SequenceBase, T1.SequenceIndex " &
                                          " FROM [" & _TableName & "] AS T1, " &
                                          " (SELECT SequenceBase, SequenceIndex FROM [" & _TableName & "] WHERE Reference = @startReference) AS T2 " &
                                          " WHERE ((T1.SequenceBase = T2.SequenceBase And T1.SequenceIndex < T2.SequenceIndex) Or T1.SequenceBase < T2.SequenceBase)"
                ' The type filter applies only to T1, so non-matching items are skipped and
                ' the nearest earlier item of that type is returned, even if it is in an
                ' earlier hour.
                If itemType.HasValue Then sqlString &= " AND T1.ItemType=@ItemType"
                ' Descending order makes TOP 1 the closest earlier item.
                sqlString &= " ORDER BY T1.SequenceBase DESC, T1.SequenceIndex DESC"

                Using DbCommand As SqlCommand = New SqlCommand(sqlString, DbConnection)
                    DbCommand.Parameters.Add("@startReference", SqlDbType.Int).Value = startReference

                    If itemType.HasValue Then DbCommand.Parameters.Add("@ItemType", SqlDbType.Int).Value = itemType.Value

                    Try
                        Using Reader As SqlDataReader = ExecuteReaderRetry(DbCommand, 5, 250)
                            If Reader.Read Then
                                Return LogItemSequence.GetFromSqlReader(Reader)

                            Else
                                'No item found
                                Return Nothing
                            End If

                        End Using
                    Finally
                        DbConnection.Close()

                    End Try

                End Using

            End Using

        Catch ex As Exception
            ' A read failure and "no earlier item" both return Nothing, so callers
            ' cannot tell them apart.
            DebugOnly.ReportError(String.Format("Reading previous log item sequence from reference {0}", startReference), ex, True, False)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns a LogItemSequence with a value representing the sequence along the root sequence -
    ''' Positive offsets are read forwards from the specified SequenceBase/SequenceIndex
    ''' Negative offests reads backwards
    ''' </summary>
    ''' <param name="sequenceBase">Hour to start</param>
    ''' <param name="sequenceIndex">Index in hour to start</param>
    ''' <param name="offset">Position forwards or backmoves</param>
    ''' <param name="silentMode">Suppress error reporting</param>
    ''' <returns>LogItemSequence that matches the offset specified, if none found then a LogItemSequene consisting of zeroes is returned</returns>
    Public Function ReadItemSequenceByOffset(sequenceBase As Integer, sequenceIndex As Integer, offset As Integer, silentMode As Boolean) As LogItemSequence Implements ILog.ReadItemSequenceByOffset
        ' This wraps the hour and index into a LogItemSequence so both overloads share one
        ' query path.
        Return ReadItemSequenceByOffset(New LogItemSequence(sequenceBase, sequenceIndex), offset, silentMode)

    End Function

    ''' <summary>
    ''' Returns a LogItemSequence with a value representing the sequence along the root sequence -
    ''' Positive offsets are read forwards from the specified SequenceBase/SequenceIndex
    ''' Negative offests reads backwards
    ''' </summary>
    ''' <param name="sequence">Initial LogItemSequence</param>
    ''' <param name="offset">Position forwards or backmoves</param>
    ''' <param name="silentMode">Suppress error reporting</param>
    ''' <returns>LogItemSequence that matches the offset specified, if none found then a LogItemSequene consisting of zeroes is returned</returns>
    Public Function ReadItemSequenceByOffset(sequence As LogItemSequence, offset As Integer, silentMode As Boolean) _
        As LogItemSequence Implements ILog.ReadItemSequenceByOffset

        Dim SqlString As String

        If offset = 0 Then
            ' With offset 0 this reads the item at exactly this position. NumberRows counts
            ' every row at that position before TOP 1 is applied.
            SqlString = "SELECT TOP 1 SequenceBase,SequenceIndex,Reference,COUNT(reference) OVER() NumberRows" &
                        " FROM [Log]" &
                        " WHERE [SequenceBase]=@SequenceBase AND [SequenceIndex]=@SequenceIndex"
        ElseIf offset > 0 Then
            ' Forward read: the inner query takes the first N items after the start in log
            ' order, and the outer query reverses them so TOP 1 is the Nth item. COUNT()
            ' OVER() is worked out before the outer TOP, so NumberRows holds how many items
            ' the inner query found. For example, with offset 3 and only 2 items after the
            ' start, NumberRows is 2.
            SqlString = String.Format("SELECT TOP 1 res.SequenceBase,res.SequenceIndex,res.Reference,COUNT(res.reference) OVER() NumberRows" &
                                      " FROM (SELECT TOP {0} SequenceBase,SequenceIndex,Reference FROM [Log]" &
                                      " WHERE ((SequenceBase=@SequenceBase AND SequenceIndex>@SequenceIndex) OR (SequenceBase>@SequenceBase))" &
                                      " ORDER BY SequenceBase ASC,SequenceIndex ASC) res" &
                                      " ORDER BY res.SequenceBase DESC,res.SequenceIndex DESC", offset)
        Else
            ' Backward read mirrors the forward one: the inner query walks back N items and
            ' the outer ascending sort puts the Nth item back first. Math.Abs throws
            ' OverflowException for Integer.MinValue, and this line is outside the Try, so
            ' that exception reaches the caller.
            SqlString = String.Format("SELECT TOP 1 res.SequenceBase,res.SequenceIndex,res.Reference,COUNT(res.reference) OVER() NumberRows" &
                                      " FROM (SELECT TOP {0} SequenceBase,SequenceIndex,Reference FROM [Log]" &
                                      " WHERE ((SequenceBase=@SequenceBase AND SequenceIndex<@SequenceIndex) OR (SequenceBase<@SequenceBase))" &
                                      " ORDER BY SequenceBase DESC,SequenceIndex DESC) res" &
                                      " ORDER BY res.SequenceBase ASC,res.SequenceIndex ASC", Math.Abs(offset))
        End If

        'Do replacement for template stuff
        SqlString = ProcessSqlString(SqlString)

        Try
            Using DbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Using DbCommand As SqlCommand = New SqlCommand(SqlString, DbConnection)

                    DbCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequence.SequenceBase
                    DbCommand.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = sequence.SequenceIndex

                    Try
                        Using Reader As SqlDataReader = ExecuteReaderRetry(DbCommand, 5, 250)
                            If Reader.Read Then
                                ' NumberRows below the requested distance means the log ran
                                ' out before the offset was reached, so no item is returned
                                ' rather than the last one found. With offset 0 this test
                                ' never fails, so any item at the exact position is returned.
                                If SafeItem(Of Integer)(Reader, "NumberRows", 0) < Math.Abs(offset) Then
                                    Return Nothing
                                Else
                                    Return LogItemSequence.GetFromSqlReader(Reader)
                                End If
                            Else
                                'No item found
                                Return Nothing

                            End If

                        End Using

                    Finally
                        DbConnection.Close()

                    End Try

                End Using

            End Using

        Catch ex As Exception
            DebugOnly.ReportError(String.Format("Reading log item sequence at offset {0} from {1}:{2}", offset, sequence.SequenceBase, sequence.SequenceIndex), ex, silentMode, False)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns the sequence before the specified itemReference. If there are no gaps between the start of the hour and the previous reference then the 
    ''' itemReference sequence is returned
    ''' </summary>
    ''' <param name="itemSequence">LogItemSequence defining point to start reading from</param>
    ''' <param name="allowEmptyHourCreation"></param>
    ''' <param name="silentMode"></param>
    ''' <returns>Log item reference where insertions should take place before. Returns zero reference if none found
    ''' </returns>
    Public Function GetInsertSequenceBefore(itemSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence Implements ILog.GetInsertSequenceBefore
        ' A SequenceBase of 0 means there is no position to insert relative to.
        If itemSequence.SequenceBase = 0 Then
            'Returns zero reference if none found
            Return Nothing
        End If

        Dim currentDateTime As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.SequenceBase)
        ' Index 0 is the hour start, and nothing can be inserted before it within the same
        ' hour, so the search moves to the last index of the previous hour. From here
        ' currentDateTime refers to that previous hour.
        If itemSequence.SequenceIndex = 0 Then
            'Start of hour is selected switch to previous hour
            currentDateTime = currentDateTime.AddHours(-1)
            itemSequence = GetSequencesLastIndex(LogItemSequence.GetSequenceBaseFromUtcDateTime(currentDateTime))

        End If

        'Check log change status / if in silent mode then only read the hourMode from database and dont throw exceptions
        Dim logHourMode As DbCoreShared.QaeModeEnum
        ' When the hour has no readable mode, it is usable only if an empty hour can be added
        ' for currentDateTime.
        If Not Me.ReadHourMode(itemSequence.SequenceBase, logHourMode, silentMode) Then
            'No hour mode - item is not on air, no permissions or is not a broadcaster
            If Not allowEmptyHourCreation Then
                'Return zero reference if none found
                Return Nothing

            Else
                'Need to try to add hour
                If Not Me.AddEmptyHour(currentDateTime, silentMode) Then
                    'Return zero reference if none found
                    Return Nothing
                End If
            End If
        End If

        'Read the previous item (insert point)
        Dim prevItemSequence As LogItemSequence = ReadItemSequenceByOffset(itemSequence, -1, False)
        ' Callers detect "not found" by SequenceBase = 0. A previous item in a different hour
        ' cannot be split against, so the hour-start sequence of the currentDateTime
        ' hour is used instead.
        If prevItemSequence.SequenceBase = 0 Or prevItemSequence.SequenceBase <> itemSequence.SequenceBase Then
            'At the start of the hour so can't return the previous reference or previous hour is empty
            prevItemSequence = Me.GetSequenceWithHourStartIndex(currentDateTime)

        End If

        ' This returns Nothing if the two sequences still end up in different hours.
        Return GetSequenceBetween(prevItemSequence, itemSequence)

    End Function

    ''' <summary>
    ''' Returns the LogItemSequence between two other item sequences, or nothing if the sequence is full
    ''' </summary>
    ''' <param name="prevItemSequence"></param>
    ''' <param name="postItemSequence"></param>
    ''' <returns></returns>
    Public Function GetSequenceBetween(prevItemSequence As LogItemSequence, postItemSequence As LogItemSequence) As LogItemSequence Implements ILog.GetSequenceBetween

        ' Both sequences must be in the same hour, because the new index is worked out only
        ' from SequenceIndex values.
        If prevItemSequence.SequenceBase <> postItemSequence.SequenceBase Then
            'Do not support splitting sequences between two different hours
            Return Nothing
        End If

        ' VB "/" is floating-point division, so 1 / SequenceSplitFactor() keeps fractions. For
        ' example, with a factor of 2 between indexes 100 and 200 the result is 150. CInt
        ' rounds halves to even, so between 100 and 101 the value 100.5 becomes 100, which
        ' equals the previous index, and then Nothing is returned.
        Dim newSequenceIndex As Integer = CInt(prevItemSequence.SequenceIndex + (postItemSequence.SequenceIndex - prevItemSequence.SequenceIndex) * (1 / SequenceSplitFactor()))
        If newSequenceIndex <= prevItemSequence.SequenceIndex OrElse newSequenceIndex >= postItemSequence.SequenceIndex Then
            'Sequence is full
            Return Nothing
        End If
        Return New LogItemSequence(postItemSequence.SequenceBase, newSequenceIndex)

    End Function

    ''' <summary>
    ''' Returns the reference after the item where insert should place items after. Returns zero reference if none found.
    ''' </summary>
    ''' <param name="itemSequence"></param>
    ''' <param name="allowEmptyHourCreation"></param>
    ''' <param name="silentMode"></param>
    ''' <returns>LogItemSequence on success or empty LogItemSquence for failure</returns>

    Public Function GetInsertSequenceAfter(itemSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence Implements ILog.GetInsertSequenceAfter

        ' A SequenceBase of 0 means there is no position to insert relative to.
        If itemSequence.SequenceBase = 0 Then
            Return Nothing
        End If

        Dim currentDateTime As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.SequenceBase)
        ' The last index marks the end of the hour, so inserting after it moves to the start
        ' of the next hour.
        If itemSequence.SequenceIndex = Me.SequenceLastHourIndex Then
            'End of hour is selected switch to the start of the next hour
            currentDateTime = currentDateTime.AddHours(1)
            itemSequence = GetSequencesHourStartIndex(LogItemSequence.GetSequenceBaseFromUtcDateTime(currentDateTime))

        End If

        'Check log change status
        Dim logHourMode As DbCoreShared.QaeModeEnum
        If Not ReadHourMode(itemSequence.SequenceBase, logHourMode, silentMode) Then
            If Not allowEmptyHourCreation Then
                'No hour mode - item is not on air, no permissions or is not broadcaster
                Return Nothing
            Else
                'Need to try to add next hour
                If Not AddEmptyHour(currentDateTime, silentMode) Then
                    Return Nothing
                End If
            End If
        End If

        'Read the next item (insert point)
        Dim nextItemSequence As LogItemSequence = ReadItemSequenceByOffset(itemSequence, 1, False)
        ' When no next item exists in the same hour, the hour's last index is used as the
        ' upper bound, so the new item falls between the current item and the end of the hour.
        If nextItemSequence.SequenceBase = 0 Or nextItemSequence.SequenceBase <> itemSequence.SequenceBase Then
            'At the end of the hour so can't return the next reference or next hour is empty
            nextItemSequence = Me.GetSequencesLastIndex(itemSequence)

        End If

        Return GetSequenceBetween(itemSequence, nextItemSequence)

    End Function

#End Region

#Region "Read single items"
    ''' <summary>
    ''' Reads a single item from the database based on the reference
    ''' </summary>
    ''' <param name="startReference">log reference to start read from</param>
    ''' <param name="position">position to read log relative to the startReference</param>
    ''' <param name="additionalInfo"></param>
    ''' <returns></returns>
    Private Function ReadSingleItem(startReference As Integer, position As ReadSingleItemPositionEnum, additionalInfo As LogItemAdditionalInfoEnum) As LogItem
        Using DebugOnly.EnterMethod(DebugMode.UltraVerbose,
                                    $"Reference:{startReference},position:{position}, additionalInfo:{additionalInfo}",
                                    NameOf(ReadSingleItem))


            If startReference = 0 Then
                DebugOnly.Append("No Log Reference specified when calling ReadSingleItem")
                Return Nothing

            End If

            Try
                Using DbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                    Dim fieldSelection As String = "*"

                    'Prepare the query, starting with selection and join for optimal recording details and show mode
                    Dim sqlSelectString As New Text.StringBuilder(String.Format("SELECT TOP 1 T1.{0} ", fieldSelection))

                    ' This is a bit test, so NoteReferences can be combined with other
                    ' additional-info flags.
                    If (additionalInfo And LogItemAdditionalInfoEnum.NoteReferences) <> 0 Then
                        'Check is notes references required (most important) 
                        sqlSelectString.Append(",[LogNotes].Reference AS FirstNoteReference")
                    End If

                    sqlSelectString.Append(" FROM [Log] AS T1 ")

                    If (additionalInfo And LogItemAdditionalInfoEnum.NoteReferences) <> 0 Then
                        'Check is notes references required (most important) 
                        sqlSelectString.Append(" OUTER APPLY (SELECT TOP 1 Reference FROM [LogNotes] WHERE [LogNotes].LogReference=T1.Reference) [LogNotes]")
                    End If

                    Dim whereParameters As List(Of SqlParameter) = Nothing
                    Dim whereString As String = ""
                    Dim orderbyString As String = ""
                    Select Case position
                        Case ReadSingleItemPositionEnum.ExactItem
                            whereString = " WHERE (T1.Reference = @startReference)"
                            orderbyString = " ORDER BY T1.SequenceBase, T1.SequenceIndex"

                        Case ReadSingleItemPositionEnum.NextItem

                            ' The neighbour's position is found by a separate query first, and
                            ' its row is then fetched by reference.
                            Dim nextLogSequence As LogItemSequence = Me.ReadNextItemSequence(startReference)
                            If nextLogSequence.SequenceBase = 0 Then
                                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "Item not found")
                                    Return Nothing
                                End Using

                            Else
                                whereParameters = New List(Of SqlParameter) _
                                From {
                                    New SqlParameter("@NextItemReference", SqlDbType.Int) With {.Value = nextLogSequence.Reference}
                                }

                            End If

                            whereString = " WHERE (T1.Reference = @NextItemReference)"
                            orderbyString = " "

                        Case ReadSingleItemPositionEnum.PreviousItem
                            Dim previousLogSequence As LogItemSequence = ReadPreviousItemSequence(startReference)
                            If previousLogSequence.SequenceBase = 0 Then
                                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "Item not found")
                                    Return Nothing
                                End Using

                            Else
                                whereParameters = New List(Of SqlParameter) _
                                From {
                                    New SqlParameter("@previousItemReference", SqlDbType.Int) With {.Value = previousLogSequence.Reference}
                                }

                            End If

                            whereString = " WHERE (T1.Reference = @previousItemReference)"
                            orderbyString = " "

                    End Select

                    'Insert the template payload (if required)
                    Dim sqlString As String = sqlSelectString.ToString()
                    ' Each fragment is processed on its own before they are joined into one
                    ' command.
                    sqlString = ProcessSqlString(sqlString)
                    whereString = ProcessSqlString(whereString)
                    orderbyString = ProcessSqlString(orderbyString)

                    'Finally create the command ready to execute
                    Using DbCommand As SqlCommand = New SqlCommand(sqlString & whereString & orderbyString, DbConnection)

                        ' This parameter is always added, even though the next and previous
                        ' WHERE clauses do not use it. SQL Server accepts declared parameters
                        ' that the text does not reference.
                        DbCommand.Parameters.Add("@startReference", SqlDbType.Int).Value = startReference
                        If whereParameters IsNot Nothing Then DbCommand.Parameters.AddRange(whereParameters.ToArray)
                        Dim newLogItem As LogItem

                        Try
                            Using Reader As SqlDataReader = ExecuteReaderRetry(DbCommand, 5, 250)
                                newLogItem = New LogItem

                                ' A row that FillLogItemFromSqlReader rejects is treated the
                                ' same as a missing row.
                                If Reader.Read AndAlso FillLogItemFromSqlReader(newLogItem, Reader, additionalInfo, True) Then
                                    Using DebugOnly.ExitMethod(DebugMode.UltraVerbose)
                                        Return newLogItem
                                    End Using

                                Else
                                    Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "Failed")
                                        Return Nothing
                                    End Using
                                End If

                            End Using

                        Catch ex As Exception
                            ' Errors are reported and then turned into Nothing, so callers see
                            ' the same result as "not found".
                            DebugOnly.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFirstLogItemFrom0Text, startReference), ex, True, False)
                            Return Nothing

                        Finally
                            DbConnection.Close()

                        End Try

                    End Using

                End Using

            Catch ex As Exception
                DebugOnly.ReportError(
                    String.Format(My.Resources.DatabaseResources.OpeningConnectionCommandToReadFirstLogItemFromText,
                                  startReference), ex, True, False)
                Return Nothing

            End Try

        End Using

    End Function

    Public Function ReadItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem Implements ILog.ReadItem
        ' This repeats the zero check so the log message names ReadItem.
        If reference = 0 Then
            DebugOnly.Append("No Log Reference specifed when calling ReadItem")
            Return Nothing

        End If

        Return ReadSingleItem(reference, ReadSingleItemPositionEnum.ExactItem, additionalInfo)

    End Function

    ''' <summary>
    ''' Owing to limitations of the insert log item and update, each PLAY log item has a referenced advert inserted
    ''' into the database for reporting purposes. The insert/update algorithm does not know the time of the PLAY in 
    ''' order to update the log itself, so this is done here.
    ''' </summary>
    ''' <param name="logItemSequence">The LogItemSequence identifying the current PLAY item to update</param>
    Private Sub UpdateAdvertReferenceDateTimeFromAdjacentAdvert(logItemSequence As LogItemSequence)
        ' This stays Nothing unless an adjacent item is a PLAY, and in that case no update
        ' runs.
        Dim adjacentPlayReferenceDateTimeUtc As Date? = Nothing

        'Firstly, look for a PLAY item immediately preceding the current item
        Dim prevLogItemSequence As LogItemSequence = Me.ReadPreviousItemSequence(logItemSequence.Reference)

        ' One connection serves every lookup and the update. Each reader is disposed before
        ' the next command runs, because a SqlConnection without MARS allows only one open
        ' reader. There is no Try here, so failures reach the caller, unlike the read methods
        ' that return Nothing.
        Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
            Dim lookupSql As String = $"SELECT [ItemType], [ReferenceDateUtc] FROM {_TableName} WHERE [Reference] = @ItemRef"

            If prevLogItemSequence.Reference > 0 Then
                'Check for preceding adverts
                Using lookupCommand As SqlCommand = New SqlCommand(lookupSql, dbConnection)
                    lookupCommand.Parameters.AddWithValue("@ItemRef", prevLogItemSequence.Reference)

                    Using sqlReader As SqlDataReader = ExecuteReaderRetry(lookupCommand, 5, 250)
                        If sqlReader.Read AndAlso sqlReader("ItemType") = MyriadItemTypes.Play Then adjacentPlayReferenceDateTimeUtc = sqlReader("ReferenceDateUtc")
                    End Using

                End Using

            End If

            ' The preceding item takes priority. The following item is checked only when the
            ' preceding one is missing or is not a PLAY.
            If adjacentPlayReferenceDateTimeUtc Is Nothing Then
                'No preceding advert found - try next advert
                Dim nextLogItemSequence As LogItemSequence = Me.ReadNextItemSequence(logItemSequence.Reference)

                If nextLogItemSequence.Reference > 0 Then
                    'Check for next adverts
                    Using lookupCommand As SqlCommand = New SqlCommand(lookupSql, dbConnection)
                        lookupCommand.Parameters.AddWithValue("@ItemRef", nextLogItemSequence.Reference)

                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(lookupCommand, 5, 250)
                            If sqlReader.Read AndAlso sqlReader("ItemType") = MyriadItemTypes.Play Then adjacentPlayReferenceDateTimeUtc = sqlReader("ReferenceDateUtc")
                        End Using

                    End Using

                End If

            End If

            If adjacentPlayReferenceDateTimeUtc IsNot Nothing Then
                'Update the item
                Dim updateSql As String = $"UPDATE {_TableName} SET [ReferenceDateUtc] = @AdjacentReferenceDateTimeUtc WHERE [Reference] = @ItemReference"

                Using updateCommand As SqlCommand = New SqlCommand(updateSql, dbConnection)
                    ' CDate unwraps the nullable value, which the check above guarantees is
                    ' set.
                    updateCommand.Parameters.AddWithValue("@AdjacentReferenceDateTimeUtc", CDate(adjacentPlayReferenceDateTimeUtc))
                    updateCommand.Parameters.AddWithValue("@ItemReference", logItemSequence.Reference)
                    ExecuteNonQueryRetry(updateCommand, 5, 250)

                End Using

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Reads the next item from the log based on referencee provided in the reference parameter
    ''' </summary>
    ''' <param name="reference">Log reference for the current item</param>
    ''' <param name="additionalInfo"></param>
    ''' <returns>Next Log item or NULL if none found</returns>
    Public Function ReadNextItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem Implements ILog.ReadNextItem
        Using DebugOnly.EnterMethod(DebugMode.UltraVerbose,
                                    $"reference:{reference.ToString}")

            If reference = 0 Then
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "No log reference specified")
                    Return Nothing
                End Using

            End If
            Dim retLogItem As LogItem = ReadSingleItem(reference, ReadSingleItemPositionEnum.NextItem, additionalInfo)

            If retLogItem Is Nothing Then
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "No 'next' item found")
                    Return Nothing
                End Using

            Else
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "Returning " & retLogItem.Reference.ToString)
                    Return retLogItem
                End Using

            End If

        End Using

    End Function

    ''' <summary>
    ''' Reads the previous item from the log based on reference provided in the reference parameter
    ''' </summary>
    ''' <param name="reference">Log reference for the current item</param>
    ''' <param name="additionalInfo"></param>
    ''' <returns>Previous Log item or NULL if none found</returns>
    Public Function ReadPreviousItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem Implements ILog.ReadPreviousItem
        Using DebugOnly.EnterMethod(DebugMode.UltraVerbose,
                                    $"Reference={reference.ToString}")
            If reference = 0 Then
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "No log reference specified")
                    Return Nothing
                End Using

            End If

            Dim retLogItem As LogItem = ReadSingleItem(reference, ReadSingleItemPositionEnum.PreviousItem, additionalInfo)

            If retLogItem Is Nothing Then
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "No 'previous' item found")
                    Return Nothing
                End Using

            Else
                Using DebugOnly.ExitMethod(DebugMode.UltraVerbose, "Returning " & retLogItem.Reference.ToString)
                    Return retLogItem
                End Using

            End If

        End Using

    End Function
#End Region

#Region "Read Hour Start"
    Public Function ReadHourStartItem(sequenceBase As Integer, silentMode As Boolean) As ILog.HourStartItem Implements ILog.ReadHourStartItem
        If sequenceBase.Equals(0) Then
            DebugOnly.Append("No SequenceBase specifed when calling ReadHourStartItem")
            Return Nothing
        End If

        Try
            Using DbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim fieldSelection As String = "Reference,SequenceBase,Information1,Information2,InformationString1,InformationString2,InformationString3,ItemFlags,ItemTitle,ItemReference,CreatedDateUtc,LastModifiedDateUtc"

                Dim sqlString As String = $"SELECT TOP 1 {fieldSelection} FROM [{_TableName}]"
                ' The hour header is the item at SequenceIndex 0 of that hour.
                sqlString &= " WHERE [SequenceBase]=@SequenceBase and SequenceIndex=0;"
                Using DbCommand As SqlCommand = New SqlCommand(sqlString, DbConnection)
                    DbCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase

                    Using reader As SqlDataReader = ExecuteReaderRetry(DbCommand, 5, 250)
                        ' An empty result and a failed Read both return Nothing.
                        If Not reader.HasRows Then
                            'No hour found
                            Return Nothing

                        End If
                        If Not reader.Read Then
                            'No items found
                            Return Nothing

                        End If

                        Dim retLogItem = New ILog.HourStartItem
                        FillHourStartItem(retLogItem, reader)
                        reader.Close()
                        Return retLogItem

                    End Using

                End Using

            End Using

        Catch ex As SqlException
            ' silentMode is passed on so the caller decides whether the error is shown.
            DebugOnly.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadHourStartItemForHour0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), ex, silentMode, False)
            Return Nothing

        Catch ex As Exception
            DebugOnly.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadHourStartItemForHour0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), ex, silentMode, False)
            Return Nothing

        End Try
    End Function

    Public Function ReadHourStartItem(hourDateTime As Date, silentMode As Boolean) As ILog.HourStartItem Implements ILog.ReadHourStartItem
        ' ToUniversalTime treats a Kind of Unspecified as local time before the hour base is
        ' computed.
        Return Me.ReadHourStartItem(LogItemSequence.GetSequenceBaseFromUtcDateTime(hourDateTime.ToUniversalTime), silentMode)
    End Function

    Private Function FillHourStartItem(hourStartItem As ILog.HourStartItem, reader As SqlDataReader) As Boolean
        If reader Is Nothing OrElse hourStartItem Is Nothing Then Return False

        With hourStartItem
            .Reference = SafeItem(Of Integer)(reader, "Reference", 0)
            .SequenceBase = SafeItem(Of Integer)(reader, "SequenceBase", 0)
            .HourStartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(.SequenceBase)
            ' Information1 is read as a Single and cast to the mode enum. CType rounds a
            ' fractional value to the nearest member value.
            Dim valueSingle As Single = SafeItem(Of Single)(reader, "Information1", 0)
            .HourMode = CType(valueSingle, DbCoreShared.QaeModeEnum)
            ' Only positive values set SelectedAskedYear. Zero or negative values leave it
            ' unchanged.
            valueSingle = SafeItem(Of Int16)(reader, "Information2", 0)
            If valueSingle > 0 Then .SelectedAskedYear = CType(valueSingle, Int16)
            .ShiftsString = SafeItem(Of String)(reader, "InformationString3", "")
            .HourFlags = SafeItem(Of LogItemFlagsEnum)(reader, "ItemFlags", 0)
            .ShowName = SafeItem(Of String)(reader, "ItemTitle", "")
            .ShowReference = SafeItem(Of String)(reader, "ItemReference", "")
            .ShowTitle = SafeItem(Of String)(reader, "InformationString1", "")
            .SetPresentersFromString(SafeItem(Of String)(reader, "InformationString2", ""))
            ' ToLocalTime treats a value whose Kind is not Local as UTC, which matches the Utc
            ' column. A missing value falls back to the default DateTime and is shifted as
            ' well.
            .CreatedDateTime = SafeItem(Of DateTime)(reader, "CreatedDateUtc", Nothing).ToLocalTime 'BugFix for 6.9.25131.1033 - added ToLocalTime (wrongly asigned utc date to local time)
            .LastModifiedDateTime = SafeItem(Of DateTime)(reader, "LastModifiedDateUtc", Nothing).ToLocalTime 'BugFix for 6.9.25131.1033 - added ToLocalTime (wrongly asigned utc date to local time)

        End With
        Return True

    End Function

#End Region
End Class
