' Reads one clock by reference or Guid, then its schedule rules, and for advanced clocks its
' ordered lines, returning Nothing whenever the clock row is missing or any step fails. A single
' connection is opened and shared by the clock query, ReadClockScheduleRulesFromConnection and the
' line query. A line that references another clock is either expanded, by recursing into
' ReadClockAsync (which opens its own connection) and splicing in the child's lines, or kept as
' one line whose Guid is filled in through ReadClockGuid. Failures are reported through
' ___BRDebug.ReportError, passing silentMode along.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Schedule


    Partial Public Class Storage
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Reads a clock and returns the clock object, or Nothing if the clock does not exist
        ''' </summary>
        ''' <param name="clockReference">The clock reference to be read</param>
        ''' <param name="clockGuid">The Guid to be read</param>
        ''' <param name="attributesStationId">The station whose attributes must be read for the clock</param>
        ''' <param name="expandClockInClock">True to expand clocks into their component lines, False to just get the clock reference</param>
        Public Async Function ReadClockAsync(clockReference As Integer, clockGuid As String, attributesStationId As Integer, expandClockInClock As Boolean, silentMode As Boolean) As Task(Of Clock)

            ' Without a database object there is nothing to query, so callers get the same Nothing
            ' as for a missing clock.
            If _MyriadDatabase Is Nothing Then Return Nothing
            ' A lookup needs either a positive reference or a non-blank Guid; with neither, no
            ' query is built.
            If clockReference <= 0 AndAlso String.IsNullOrWhiteSpace(clockGuid) Then
                Return Nothing
            End If
            Try
                Using WorkingConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim newClock As Clock = Nothing
                    ' get the clock itself
                    Dim commandText = "SELECT * FROM Clocks WHERE "
                    ' The reference takes precedence: when it is positive, the Guid is ignored
                    ' even if supplied.
                    If clockReference > 0 Then
                        commandText &= "ClockReference=@clockReference"
                    Else
                        commandText &= "Guid=@Guid"
                    End If
                    Using ReadClocksCommand As New SqlCommand(commandText, WorkingConnection)
                        If clockReference > 0 Then
                            ReadClocksCommand.Parameters.AddWithValue("@clockReference", clockReference)
                        Else
                            ReadClocksCommand.Parameters.AddWithValue("@Guid", clockGuid)
                        End If
                        Try
                            ' The query runs through the retry helper rather than calling
                            ' ExecuteReader directly.
                            Using ClocksReader = Await DatabaseMethods.ExecuteReaderRetryAsync(ReadClocksCommand, 5, 250)
                                ' Only the first matching row is used; if there is no row,
                                ' newClock stays Nothing and the check after the reader block
                                ' returns Nothing.
                                If Await ClocksReader.ReadAsync() Then
                                    newClock = FillClockFromReader(ClocksReader, attributesStationId)
                                    If newClock Is Nothing Then Return Nothing
                                End If
                            End Using
                        Catch ex As Exception
                            ' A failed clock read abandons the whole call, so a half-read clock is
                            ' never returned.
                            GaldeLio.Common6.___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingClock0Text, clockReference), ex, silentMode, False)
                            Return Nothing
                        End Try
                    End Using
                    If newClock Is Nothing Then Return Nothing

                    ' fill schedule rules
                    ReadClockScheduleRulesFromConnection(WorkingConnection, newClock, silentMode)

                    ' Only advanced clocks have rows in ClockItems; other clock types are returned
                    ' with just their fields and schedule rules.
                    If newClock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then
                        ' fill lines
                        Using ReadLinesCommand As New SqlCommand("Select * FROM ClockItems WHERE ClockReference=@ClockReference ORDER BY LineNumber", WorkingConnection)
                            ' The line query uses the reference from the row that was read, so a
                            ' clock found by Guid still gets its lines.
                            ReadLinesCommand.Parameters.AddWithValue("@ClockReference", newClock.ClockReference)
                            Try
                                Using LinesReader = Await DatabaseMethods.ExecuteReaderRetryAsync(ReadLinesCommand, 5, 250)
                                    Dim lineItem As LogItem
                                    Do While Await LinesReader.ReadAsync()
                                        lineItem = FillClockLineFromReader(LinesReader, silentMode)
                                        If lineItem IsNot Nothing Then
                                            ' we have a line, add it to the list
                                            If expandClockInClock AndAlso lineItem.ItemType = MyriadItemTypes.ClockReference Then
                                                ' we have a clock in a clock. Recurse through the command
                                                Dim subClock = Await ReadClockAsync(CInt(lineItem.Information(1)), lineItem.ItemReference, attributesStationId, True, silentMode)
                                                ' set up the guid if not set (for print lists and so on, mainly)
                                                If subClock IsNot Nothing AndAlso String.IsNullOrWhiteSpace(lineItem.ItemReference) Then
                                                    ' When the stored line has no Guid, it is copied
                                                    ' from the child clock that was just read.
                                                    lineItem.ItemReference = subClock.Guid.ToString()
                                                End If
                                                ' The child's lines replace the reference line
                                                ' itself, which is never added. For example, parent
                                                ' lines A, [clock X holding B and C], D become A, B,
                                                ' C, D. A missing child adds nothing.
                                                If subClock IsNot Nothing Then
                                                    For Each item In subClock.ClockItems
                                                        newClock.ClockItems.Add(item)
                                                    Next
                                                End If
                                            Else
                                                ' When not expanding, the reference line is kept as
                                                ' a single item, and only a blank Guid triggers a
                                                ' lookup.
                                                If lineItem.ItemType = MyriadItemTypes.ClockReference AndAlso String.IsNullOrWhiteSpace(lineItem.ItemReference) Then
                                                    ' need to go find its guid
                                                    Dim subClockGuid = ReadClockGuid(CInt(lineItem.Information(1)), silentMode)
                                                    ' Guid.Empty means the referenced clock's Guid was
                                                    ' not found, and the line is added with its
                                                    ' reference still blank.
                                                    If subClockGuid <> Guid.Empty Then
                                                        lineItem.ItemReference = subClockGuid.ToString()
                                                    End If
                                                End If
                                                newClock.ClockItems.Add(lineItem)
                                            End If
                                        End If
                                    Loop
                                End Using
                            Catch ex As Exception
                                ' Any error while reading or processing lines discards the whole
                                ' clock instead of returning a partial line list.
                                GaldeLio.Common6.___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingLinesForClock0Text, newClock.ClockName), ex, silentMode, False)
                                Return Nothing
                            End Try
                        End Using
                    End If

                    Return newClock

                End Using

            Catch ex As Exception
                ' This outer handler catches connection failures and any exception not handled
                ' inside, such as one raised while reading schedule rules.
                GaldeLio.Common6.___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingAnAsynchronousConnectionToDatabaseToReadClockText, clockReference), ex, silentMode, False)
                Return Nothing
            End Try

        End Function


    End Class

End Namespace
