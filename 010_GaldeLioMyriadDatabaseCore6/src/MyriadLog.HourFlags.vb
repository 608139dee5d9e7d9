' Writing to the log: flags set on an hour's start entry (beside ClearHourEditFlagsAsync), and
' the UPDATE of a log row.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class MyriadLog

    ''' <summary>
    ''' Adds the flags to the hour's start entry (SequenceIndex 0), keeping its other flags. False
    ''' when the hour has no start entry or the update fails.
    ''' </summary>
    Public Function SetHourEditFlags(sequenceBase As Integer, flagsToSet As LogItemFlagsEnum, Optional silentMode As Boolean = True) As Boolean
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim sql As String = "UPDATE [" & _TableName & "] SET ItemFlags=ISNULL(ItemFlags,0) | @FlagsToSet, LastEditLocationId=@LastEditLocationId, LastModifiedDateUtc=GETUTCDATE() WHERE SequenceBase=@SequenceBase AND SequenceIndex=0"
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    command.Parameters.Add("@FlagsToSet", SqlDbType.Int).Value = CInt(flagsToSet)
                    command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    Return DatabaseMethods.ExecuteNonQueryRetry(command, 5, 10) > 0
                End Using
            End Using
        Catch ex As Exception
            _BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.UpdatingHourFlagsFor0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime.ToString("g")), ex, silentMode, False)
            Return False
        End Try
    End Function

End Class

Partial Public Class MyriadLog

    ''' <summary>
    ''' The play details a write leaves as the database has them unless it includes them.
    ''' </summary>
    Private Shared ReadOnly PlayInfoColumns As String() = {"PlayingLocation", "PlayingState", "PlayedDateUtc", "PlayedLength", "PlayedLocation"}

    ''' <summary>
    ''' The UPDATE of a log row by its @Reference: every column the log command's parameters name
    ''' (the shorter set for a display-only item), but the station, and the play details only when
    ''' asked for.
    ''' </summary>
    Private Function GetUpdateCommand(connection As SqlConnection, transaction As SqlTransaction, isDisplayItemOnly As Boolean, includePlayInfo As Boolean) As SqlCommand
        If connection Is Nothing Then Return Nothing
        Dim command As New SqlCommand With {.Connection = connection, .Transaction = transaction}
        AddParamsToLogCommand(command, isDisplayItemOnly)
        Dim columns = command.Parameters.Cast(Of SqlParameter).Select(Function(p) p.ParameterName.TrimStart("@"c)).
            Where(Function(c) c <> "StationId" AndAlso (includePlayInfo OrElse Not PlayInfoColumns.Contains(c))).
            Select(Function(c) $"[{c}]=@{c}")
        command.Parameters.Add("@Reference", SqlDbType.Int).Value = 0
        command.CommandText = ProcessSqlString($"UPDATE [Log] SET {String.Join(",", columns)} WHERE [Reference]=@Reference")
        Return command
    End Function

End Class
