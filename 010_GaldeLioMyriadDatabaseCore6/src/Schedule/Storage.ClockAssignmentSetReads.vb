' Reads clock assignment sets from the ClockAssignmentSets and ClockAssignmentSetItems tables,
' either as a listing of set headers or as one full set with its hourly items. Each function opens
' its own connection and builds parameterized SQL. Rows are turned into objects by
' FillClockAssignmentInfoFromReader and FillClockAssignmentItemFromReader. Nested Try blocks pass
' each failure to ReportError with text naming the stage that failed. A failed connection or
' command returns Nothing, while a failed read still returns what was gathered so far.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
Partial Public Class Storage
    Implements INotifyPropertyChanged

#Region "-CLOCK - Reading CLOCK ASSIGNMENT SET(s)"
    ''' This is used to populate the clock assignment listing.
    Public Async Function ReadClockAssignmentSetInfosAsync(stationId As Integer, includeDeleted As Boolean, silentMode As Boolean) As Task(Of List(Of ClockAssignmentSetInfo))
        ' This outer Try catches failures while opening the connection and returns Nothing after
        ' reporting them.
        Try
            Using conn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' A missing connection returns Nothing here without any error report.
                If conn Is Nothing Then Return Nothing
                Try
                    Dim clockAssignmentSetInfos As New List(Of ClockAssignmentSetInfo)
                    ' The SetReference>0 condition leaves out rows whose reference is zero or
                    ' negative.
                    Dim sbCommand As New StringBuilder("SELECT * FROM ClockAssignmentSets WHERE SetReference>0")
                    ' A NULL ItemStatus still counts as a match, so only rows whose status equals
                    ' the value bound to @NotItemStatus are dropped.
                    If Not includeDeleted Then sbCommand.Append(" AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)")
                    ' A stationId of -1 skips the station filter and lists the sets of every
                    ' station.
                    If stationId <> -1 Then sbCommand.Append(" And StationId=@stationId")
                    sbCommand.Append(" ORDER BY StationId,SetName")

                    Using command = New SqlCommand(sbCommand.ToString, conn)
                        ' Each parameter is added under the same condition that appended its
                        ' placeholder, so the SQL and its parameters stay in step.
                        If stationId <> -1 Then command.Parameters.AddWithValue("@stationid", stationId)
                        If Not includeDeleted Then command.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768
                        ' If a read fails partway, the error is reported and the rows read so far
                        ' are still returned. For example, a failure on the fourth row returns a
                        ' list of three.
                        Try
                            Using reader = Await command.ExecuteReaderAsync()
                                Do While Await reader.ReadAsync
                                    Dim clockAssignmentSetInfo = New ClockAssignmentSetInfo
                                    FillClockAssignmentInfoFromReader(clockAssignmentSetInfo, reader)
                                    clockAssignmentSetInfos.Add(clockAssignmentSetInfo)
                                Loop
                            End Using
                        Catch Ex As Exception
                            ReportError(My.Resources.DatabaseResources.ReadingClockAssignmentInfosFromDatabaseText, Ex, silentMode, False)
                        End Try
                    End Using
                    ' When no rows match, an empty list comes back, which callers can tell apart
                    ' from Nothing on failure.
                    Return clockAssignmentSetInfos
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockAssignmentInfosFromDatabaseText, ex, silentMode)
                    Return Nothing
                End Try
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockAssignmentInfosText, ex, silentMode, False)
            Return Nothing
        End Try
    End Function

#End Region

#Region "CLOCK - Clock Assignment SET operations"
    ''' Read the clock assignment set (including any clock assignment items) for the given set reference of the set id
    ''' The items are read in order of their hour.
    Public Async Function ReadClockAssignmentSetAsync(setReference As Integer, stationId As Integer, silentMode As Boolean) As Task(Of ClockAssignmentSet)
        Try
            Using conn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                If conn Is Nothing Then Return Nothing
                Dim clockAssignmentSet As ClockAssignmentSet
                Try
                    ' StationId is set before the read, so if no row matches, the returned set
                    ' still carries the requested station.
                    clockAssignmentSet = New ClockAssignmentSet With {.StationId = stationId}
                    With clockAssignmentSet
                        Dim sbCommand As String = "SELECT * FROM ClockAssignmentSets"
                        ' A setReference of 0 switches to a lookup of the station's default set.
                        ' For example, (0, 3) finds the row with StationId 3 and IsDefault true.
                        If setReference <> 0 Then sbCommand += " WHERE SetReference=@SetReference" Else sbCommand += " WHERE StationId=@StationId AND IsDefault=@IsDefault"
                        Using command = New SqlCommand(sbCommand, conn)
                            If setReference <> 0 Then command.Parameters.AddWithValue("@SetReference", setReference) Else command.Parameters.AddWithValue("@StationId", stationId) : command.Parameters.AddWithValue("@IsDefault", True)
                            Try
                                Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                                    ' Only the first matching row is used. If there is none, the
                                    ' set is returned unfilled.
                                    If Await reader.ReadAsync Then FillClockAssignmentInfoFromReader(clockAssignmentSet, reader)
                                End Using
                            Catch ex As Exception
                                ReportError(String.Format(My.Resources.DatabaseResources.ReadingClockAssignmentSet0FromDatabaseText, setReference), ex, silentMode, False)
                            End Try
                        End Using
                        ' The items are queried with the SetReference taken from the header row,
                        ' so a default-set lookup loads the items of the set it resolved to.
                        If .SetReference > 0 Then
                            ' Ordering by HourDateTimeUtc adds the items in hour order.
                            sbCommand = "SELECT * FROM ClockAssignmentSetItems WHERE SetReference=@SetReference ORDER BY HourDateTimeUtc"
                            Using command = New SqlCommand(sbCommand, conn)
                                command.Parameters.AddWithValue("@SetReference", .SetReference)
                                Try
                                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                                        Do While Await reader.ReadAsync = True
                                            .ClockAssignmentItems.Add(FillClockAssignmentItemFromReader(reader))
                                        Loop
                                    End Using
                                Catch ex As Exception
                                    ' An item read failure is reported, and the set is still
                                    ' returned with the items read before it.
                                    ReportError(String.Format(My.Resources.DatabaseResources.ReadingClockAssignmentItemsFor0FromDatabaseText, .SetName), ex, silentMode, False)
                                End Try
                            End Using
                        End If
                    End With
                    ' IsEdited is cleared only after the header and all items are filled, so a
                    ' freshly loaded set starts unedited.
                    clockAssignmentSet.IsEdited = False
                    Return clockAssignmentSet
                Catch ex As Exception
                    ' A failure while building either command returns Nothing instead of a partly
                    ' built set.
                    ReportError(String.Format(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockAssignmentSet0FromDatabaseText, setReference), ex, silentMode)
                    Return Nothing
                End Try
            End Using
        Catch ex As Exception
            ' Connection failures are reported with the requested setReference and yield Nothing.
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockAssignmentSet0Text, setReference), ex, silentMode, False)
            Return Nothing
        End Try
    End Function


#End Region

End Class
End Namespace
