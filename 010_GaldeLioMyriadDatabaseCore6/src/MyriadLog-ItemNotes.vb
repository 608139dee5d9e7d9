Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadLog

    ''' <summary>
    ''' Replaces the stored notes of a log item with its Notes: the old rows in this station's
    ''' LogNotes table are deleted, then one row is added a note.
    ''' </summary>
    Friend Function WriteItemNotes(logItem As LogItem, connection As SqlConnection, transaction As SqlTransaction, silentMode As Boolean) As Boolean
        If logItem Is Nothing OrElse logItem.Reference = 0 Then Return False
        Try
            Using cmd As New SqlCommand(ProcessSqlString("DELETE FROM [LogNotes] WHERE LogReference=@LogReference"), connection, transaction)
                cmd.Parameters.Add("@LogReference", SqlDbType.Int).Value = logItem.Reference
                DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 10)
            End Using
            If logItem.Notes Is Nothing OrElse logItem.Notes.Count = 0 Then Return True
            Using cmd As New SqlCommand(ProcessSqlString("INSERT INTO [LogNotes] (LogReference,NoteType,Notes) VALUES(@LogReference,@NoteType,@Notes)"), connection, transaction)
                cmd.Parameters.Add("@LogReference", SqlDbType.Int).Value = logItem.Reference
                cmd.Parameters.Add("@NoteType", SqlDbType.Int).Value = 0
                cmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = ""
                For Each note In logItem.Notes
                    cmd.Parameters("@NoteType").Value = CInt(note.NoteType)
                    cmd.Parameters("@Notes").Value = If(note.Notes, "")
                    DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 250)
                Next
            End Using
            Return True
        Catch ex As Exception
            ReportError(String.Format(DatabaseResources.WritingLogItem0ToLogText, logItem.ToString), ex, silentMode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the stored tested and rejected items of a log item with its RejectedItems.
    ''' </summary>
    Friend Function WriteItemTestedRejectedItems(logItem As LogItem, connection As SqlConnection, transaction As SqlTransaction, silentMode As Boolean) As Boolean
        If logItem Is Nothing OrElse logItem.Reference = 0 Then Return False
        Try
            Using cmd As New SqlCommand("DELETE FROM [ScheduledRejectedItems] WHERE LogReference=@LogReference", connection, transaction)
                cmd.Parameters.Add("@LogReference", SqlDbType.Int).Value = logItem.Reference
                DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 10)
            End Using
            If logItem.RejectedItems Is Nothing OrElse logItem.RejectedItems.Count = 0 Then Return True
            Dim result As BooleanResult = _MyriadDatabase.WriteRejectedItems(logItem.RejectedItems, connection, transaction, logItem, StationId)
            If result.Result Then Return True
            ReportError(String.Format(DatabaseResources.WritingLogItem0ToLogText, logItem.ToString), result.Exception, silentMode)
            Return False
        Catch ex As Exception
            ReportError(String.Format(DatabaseResources.WritingLogItem0ToLogText, logItem.ToString), ex, silentMode)
            Return False
        End Try
    End Function

End Class
