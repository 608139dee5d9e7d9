' Saves scheduling progress for a batch of media packets in two phases inside one transaction
' scope. The first phase writes each changed packet's next-item index. The second phase writes
' play counters for each packet item whose count or times-played value changed. The first failing
' statement returns an error result, and the scope is disposed without Complete. The caller learns
' of success or failure only through the returned BooleanResult, never through an exception.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Scheduler
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.Imaging6
Imports System.Transactions
Imports System.Data


Namespace Schedule



    Partial Public Class Storage
        Implements INotifyPropertyChanged


#Region "Scheduling Media Packet"

        ''' <summary>
        ''' Only packets and items flagged as changed are written, so unchanged data costs no round
        ''' trip. For example, three packets with one changed index send one first-phase UPDATE.
        ''' </summary>
        Friend Async Function WriteMediaPacketSchedulingChangesAsync(
                                      packets As List(Of SchedulableMediaPacket)) As Task(Of BooleanResult)


            Const cProcedure As String = "WriteMediaPacketSchedulingChangesAsync"

            ___BRDebug.EnterMethod2(DebugMode.Database, "", cProcedure, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\Storage.vb", 6633)

            ' These guard exits log their own exit because they return before the Try whose
            ' Finally logs the exit for every later path.
            If Me._MyriadDatabase Is Nothing Then

                ___BRDebug.ExitMethod2(DebugMode.Database, "No DB Object", cProcedure, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\Storage.vb", 6635)
                Return New BooleanResult(My.Resources.DatabaseResources.NoDatabaseObjectText, Nothing)

            End If

            If packets Is Nothing Then

                ___BRDebug.ExitMethod2(DebugMode.Database, "No packets specified", cProcedure, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\Storage.vb", 6639)
                Return New BooleanResult(My.Resources.DatabaseResources.NoPacketsSpecifiedText, Nothing)

            ElseIf packets.Count = 0 Then

                ___BRDebug.ExitMethod2(DebugMode.Database, "No packets to write", cProcedure, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\Storage.vb", 6643)
                Return New BooleanResult(True)
            End If

            Try

                ' The scope wraps both phases, so Complete is reached only after every UPDATE has
                ' succeeded. Any Return before it disposes the scope uncompleted, so nothing is
                ' committed.
                Using scope As TransactionScope = GaldeLio.Common6.DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)

                    Using dbConn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                        Using command As New SqlClient.SqlCommand("UPDATE [MediaPackets] SET [NextItemToScheduleIndex] = @NextItemToScheduleIndex WHERE PacketReference=@PacketReference",
                                                                  dbConn)

                            ' Parameters are created once and only their values are reassigned per
                            ' packet, so one command object serves the whole loop.
                            command.Parameters.Add("@PacketReference", SqlDbType.Int)
                            command.Parameters.Add("@NextItemToScheduleIndex", SqlDbType.Int)

                            For Each itm In packets

                                If itm.NextItemToScheduleIndexChanged Then

                                    With itm

                                        command.Parameters("@PacketReference").Value = .PacketReference
                                        ' A packet whose index has no value stores NULL rather
                                        ' than a number.
                                        command.Parameters("@NextItemToScheduleIndex").Value = If(.NextItemToScheduleIndex.HasValue, .NextItemToScheduleIndex.Value, DBNull.Value)

                                    End With

                                    Try

                                        ' The affected row count is not checked, so a
                                        ' PacketReference that matches no row is not treated as an
                                        ' error.
                                        Dim rows As Integer = Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)

                                    Catch ex As Exception
                                        Dim message As String = ___BRDebug.ReportError("writing packet item changes to the category deck", ex, True, False)
                                        Return New BooleanResult(message, ex)
                                    End Try

                                End If

                            Next

                        End Using

                        ' Both PacketReference and MediaId are needed to identify one item row,
                        ' because the same media can sit in several packets.
                        Dim sSql As String = "UPDATE MediaPacketItems " & vbCrLf &
                                         "SET PlayTarget=@PlayTarget, PlayTargetCount=@PlayTargetCount, CurTimesPlayed=@CurTimesPlayed " & vbCrLf &
                                         "WHERE PacketReference=@PacketReference AND MediaId=@MediaId;"

                        Using command As New SqlClient.SqlCommand(sSql, dbConn)

                            ' The zero values only make AddWithValue infer Int parameters. Each
                            ' one is overwritten before the command runs.
                            command.Parameters.AddWithValue("@PacketReference", 0)
                            command.Parameters.AddWithValue("@MediaId", 0)
                            command.Parameters.AddWithValue("@PlayTarget", 0)
                            command.Parameters.AddWithValue("@PlayTargetCount", 0)
                            command.Parameters.AddWithValue("@CurTimesPlayed", 0)

                            For Each itm In packets

                                ' Packets that HasItems rejects skip the second phase entirely.
                                ' Their first-phase index write still stands.
                                If HasItems(itm.Items) Then

                                    ' The packet reference is set once per packet and shared by
                                    ' all of that packet's item updates.
                                    command.Parameters("@packetReference").Value = itm.PacketReference

                                    ' An item is selected when either counter changed, and then
                                    ' all three columns are written. PlayTarget is written even
                                    ' though it plays no part in the filter. ToList takes a
                                    ' snapshot before the loop starts.
                                    For Each pitm In itm.Items.Where(Function(i) i.MediaPacketItem.PlayTargetCountChanged OrElse i.MediaPacketItem.CurTimesPlayedChanged).ToList

                                        command.Parameters("@MediaId").Value = pitm.MediaPacketItem.MediaId
                                        command.Parameters("@PlayTarget").Value = pitm.MediaPacketItem.PlayTarget
                                        command.Parameters("@PlayTargetCount").Value = pitm.MediaPacketItem.PlayTargetCount
                                        command.Parameters("@CurTimesPlayed").Value = pitm.MediaPacketItem.CurTimesPlayed

                                        Try

                                            Dim rows As Integer = Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)

                                        Catch ex As Exception
                                            Dim message As String = ___BRDebug.ReportError("writing packet item changes to the Media Packet", ex, True, False)
                                            Return New BooleanResult(message, ex)
                                        End Try

                                    Next

                                End If

                            Next

                        End Using

                    End Using

                    ' commit
                    Try
                        ' Complete runs after both commands and the connection have been disposed.
                        ' It marks the scope for commit when the outer Using ends.
                        scope.Complete()

                        Return New BooleanResult(True)

                    Catch ex As Exception
                        Dim message As String = ___BRDebug.ReportError("saving the media packet changes to the category", ex, True, False)
                        Return New BooleanResult(message, ex)
                    End Try

                End Using

            Catch ex As Exception
                ' This outer catch covers failures that happen outside the per-row handlers, such
                ' as creating the scope, obtaining the connection, or disposing them.
                Dim message As String = ___BRDebug.ReportError("opening a connection to the database to write the changes to the Packets", ex, True, False)
                Return New BooleanResult(message, ex)
            Finally
                ' The Finally runs on every return inside the Try, including the per-row error
                ' returns.
                ___BRDebug.ExitMethod2(DebugMode.Database, "", cProcedure, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\Storage.vb", 6742)
            End Try

        End Function

#End Region


    End Class


End Namespace
