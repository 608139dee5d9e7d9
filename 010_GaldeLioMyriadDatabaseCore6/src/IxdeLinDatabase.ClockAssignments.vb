' Loads the clock rotation sets stored in the HourSettings table and returns them as a list, where
' each set holds one item per weekday-hour whose cell names a known clock. A count query first
' sizes a lazily created dictionary, then one query reads each set's name, status and dates, then
' one query per set reads its day rows of 24 hour columns. Hour cells are matched by name against
' the supplied clocks, and blank or unmatched cells are skipped. Exceptions are logged and not
' rethrown, so the caller gets whatever sets were built, or Nothing when no set row was read.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadPublicData.Core6.Models.Schedule

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged

#Region "Read Clock Assignments"

    Public Async Function ReadClockAssignmentsAsync(stationId As Integer, nmClocks As List(Of NMClock), progress As ProgressClass) As Task(Of List(Of ClockAssignmentSet))
        'Gets a list of all the clock rotations for a radio

        Dim totalSets As Integer
        ' The dictionary is only built when the first set row arrives, so its capacity reads
        ' totalSets after the count query has filled it in.
        Dim clockAssignmentSetsLazyDict As New Lazy(Of Dictionary(Of String, ClockAssignmentSet))(
            Function() New Dictionary(Of String, ClockAssignmentSet)(totalSets))

        Try

            Dim attributes = Await ReadAttributesAsync(stationId)

            Using cn = Await GetConnectionAsync()

                'Initially get the set descriptions
                Using cmd As New SqlCommand("SELECT COUNT(DISTINCT [SettingName]) FROM [HourSettings] WHERE [SettingType] = 'Clocks'", cn)
                    ' The distinct-name count is used only as the dictionary's starting capacity.
                    totalSets = CInt(Await cmd.ExecuteScalarRetryAsync(5, 250))
                End Using

                Using cmd As New SqlCommand("SELECT DISTINCT [SettingName],[SettingStatus], [SettingStartDate],[SettingEndDate] FROM [HourSettings] WHERE [SettingType] = 'Clocks'", cn)
                    Using reader = Await cmd.ExecuteReaderRetryAsync(5, 250)
                        Do While Await reader.ReadAsync
                            Dim set1 As New ClockAssignmentSet
                            ' Appending an empty string turns a DBNull name into an empty string.
                            Dim setName As String = CStr(reader("SettingName") & "")
                            set1.SetName = setName
                            ' Stored dates are read as local time and converted to UTC, so on a
                            ' UTC+2 machine 08:00 becomes 06:00.
                            If Not IsDBNull(reader("SettingStartDate")) Then set1.StartDateTimeUtc = Date.SpecifyKind(CDate(reader("SettingStartDate")), DateTimeKind.Local).ToUniversalTime
                            If Not IsDBNull(reader("SettingEndDate")) Then set1.EndDateTimeUtc = Date.SpecifyKind(CDate(reader("SettingEndDate")), DateTimeKind.Local).ToUniversalTime
                            ' Default and Scheduled keep the plain name, while Inactive only
                            ' changes the display name and not the dictionary key.
                            Select Case reader("SettingStatus") & ""
                                Case "Default", "Scheduled"
                                Case "Inactive"
                                    set1.SetName &= " " & My.Resources.DatabaseResources.InactiveWithBracketsText
                            End Select
                            ' Add throws when a name repeats, which the Catch logs, ending the
                            ' load.
                            clockAssignmentSetsLazyDict.Value.Add(setName, set1)
                        Loop
                    End Using
                End Using

                ' No set rows means no dictionary was created and no detail queries run.
                If clockAssignmentSetsLazyDict.IsValueCreated Then
                    For Each assignmentSet In clockAssignmentSetsLazyDict.Value
                        Using cmd As New SqlCommand("SELECT [SettingName],[Day],H00,H01,H02,H03,H04,H05,H06,H07,H08,H09,H10,H11,H12,H13,H14,H15,H16,H17,H18,H19,H20,H21,H22,H23
 FROM [HourSettings] WHERE [SettingType] = 'Clocks' AND [SettingName] = @ClockSetName ORDER BY [Day]", cn)
                            cmd.Parameters.AddWithValue("@ClockSetName", assignmentSet.Key)
                            Using reader = Await cmd.ExecuteReaderRetryAsync(5, 250)
                                Dim clockAssignmentSet As ClockAssignmentSet = Nothing
                                Do While Await reader.ReadAsync
                                    Dim setName = reader("SettingName") & ""
                                    ' Every row here carries the same name, so the first row
                                    ' resolves the set for the whole reader.
                                    If clockAssignmentSet Is Nothing Then
                                        clockAssignmentSet = clockAssignmentSetsLazyDict.Value(CStr(setName))
                                    End If
                                    ' Val reads the leading number of Day, and rows outside 1 to
                                    ' 7, such as 0 or 8, are skipped.
                                    Dim weekday As Double = Val(reader("Day"))
                                    If weekday <= 0 OrElse weekday > 7 Then Continue Do

                                    For current24Hour = 0 To 23
                                        ' The D2 format builds column names, so hour 7 reads H07.
                                        Dim clockName = reader($"H{current24Hour:D2}")

                                        If Not String.IsNullOrWhiteSpace(CStr(clockName)) Then
                                            ' The first clock whose name matches the cell is used.
                                            Dim nmClock = nmClocks.Where(Function(c) c.ClockName = clockName).FirstOrDefault
                                            If nmClock IsNot Nothing Then
                                                Dim assignmentItem As New ClockAssignmentItem
                                                With assignmentItem
                                                    .ClockReference = nmClock.ClockReference
                                                    ' The hour is encoded as a January 1900 date whose
                                                    ' day is the weekday, so Day 3 at hour 14 gives 3
                                                    ' January 1900 14:00, with no UTC conversion.
                                                    .HourDateTimeUtc = New Date(1900, 1, CInt(weekday), current24Hour, 0, 0)
                                                End With
                                                clockAssignmentSet.ClockAssignmentItems.Add(assignmentItem)
                                            End If
                                        End If
                                    Next
                                Loop
                            End Using
                        End Using
                    Next
                End If

            End Using

        Catch ex As Exception
            ' The exception is logged and swallowed, so the sets built so far are still returned.
            ___BRDebug.AppendException2(ex)

        Finally
            ___BRDebug.ExitMethod2(DebugMode.VerboseLevel5)
        End Try

        ' Nothing is returned when no set row was read, instead of an empty list.
        If clockAssignmentSetsLazyDict.IsValueCreated Then
            Return clockAssignmentSetsLazyDict.Value.Select(Function(kvp) kvp.Value).ToList()
        Else
            Return Nothing
        End If
    End Function

#End Region

End Class
