' Loads daypart hour-restriction presets from the Dayparts table into NMDayPartInfo objects.
' ReadHourRestrictionsPresetsAsync opens a connection through GetConnectionAsync and counts
' dayparts. It then creates one entry per distinct DaypartID and name, and walks every row ordered
' by DaypartID and Day. For each row it packs the hour columns H00 to H23 into a bit array passed
' through BitArrayToInt.
#If ABS_NMD Then
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged


    Public Async Function ReadHourRestrictionsPresetsAsync() As Task(Of List(Of NMDayPartInfo))
        ' Lazy, so the dictionary is only created once a daypart row is read; the return statement
        ' uses IsValueCreated to choose between a list and Nothing.
        Dim dictDayparts As New Lazy(Of Dictionary(Of String, NMDayPartInfo))(Function() New Dictionary(Of String, NMDayPartInfo))

        Try
            Using cn As SqlConnection = Await GetConnectionAsync()

                'check to see if we have dayparts
                Dim iCount As Integer = 0
                Using cmd As New SqlCommand("SELECT DISTINCT COUNT([DaypartID]) FROM [Dayparts] WHERE LEN([DaypartID]) > 0", cn)
                    iCount = CType(Await cmd.ExecuteScalarRetryAsync(5, 250), Integer)
                End Using
                ' With no dayparts the function returns Nothing right away.
                If iCount = 0 Then Exit Function

                Using cmd As New SqlCommand("SELECT DISTINCT [DaypartID],[DaypartName] FROM [Dayparts] WHERE LEN([DaypartID]) > 0", cn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderRetryAsync(5, 250)
                        Do While Await rdr.ReadAsync()
                            ' A DaypartID that comes with two different names reaches Add twice,
                            ' and the exception goes to the catch below.
                            dictDayparts.Value.Add(CType(rdr.Item("DaypartID") & "", String), New NMDayPartInfo With {.DaypartID = CType(rdr.Item("DaypartID") & "", String), .DaypartName = CType(rdr.Item("DaypartName") & "", String), .Restrictions = New Dictionary(Of Integer, DayHourRestriction)(7)})
                        Loop
                    End Using
                End Using


                Using cmd As New SqlCommand("SELECT * FROM [Dayparts] WHERE LEN([DaypartID]) > 0 ORDER BY [DaypartID], [Day]", cn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' Four bytes give 32 bits, enough for the 24 hours; the same array is
                        ' reused and cleared for each row.
                        Dim arr As New BitArray(New Byte(3) {})

                        Do While Await rdr.ReadAsync()
                            Dim key = rdr.Item("DaypartID") & ""
                            If dictDayparts.Value.ContainsKey(key) Then
                                Dim dp As NMDayPartInfo = dictDayparts.Value.Item(key)
                                Dim day = Val(rdr.Item("Day"))
                                If Not dp.Restrictions.ContainsKey(day) Then
                                    dp.Restrictions.Add(day, New DayHourRestriction With {.DayOfWeek = day})
                                End If

                                arr.SetAll(False)

                                Dim hour As Integer
                                Dim value As String
                                For hour = 0 To 23
                                    ' Any non-empty hour cell sets its bit, so a row with only H00
                                    ' and H05 filled sets bits 0 and 5.
                                    value = rdr.Item(String.Format("H{0:D2}", hour)) & ""
                                    arr.Set(hour, value.Length > 0)
                                Next

                                dp.Restrictions(day).SetDayHourRestrictionValue(BitArrayToInt(arr))
                            End If
                        Loop
                    End Using
                End Using


            End Using
        Catch ex As Exception
            ' Errors are logged and not rethrown, so whatever was loaded before the failure is
            ' still returned.
            ___BRDebug.AppendException(ex)
        End Try

        Return If(dictDayparts.IsValueCreated, dictDayparts.Value.Values.ToList, Nothing)
    End Function

    Private Async Function GetConnectionAsync() As Task(Of SqlConnection)
        ' The connection is returned open, and the caller disposes it.
        Dim cn As New SqlConnection(_ConnectionStr)
        Await cn.OpenAsync()
        Return cn
    End Function

End Class
#End If
