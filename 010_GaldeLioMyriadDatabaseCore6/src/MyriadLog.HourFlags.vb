' Marking an hour of the log: flags set on the hour's start entry, beside ClearHourEditFlagsAsync.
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
