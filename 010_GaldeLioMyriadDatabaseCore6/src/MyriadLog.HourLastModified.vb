Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

    'Sets the LastModifiedDateUtc value for the given hour
    Public Async Function SetHourLastModifiedAsync(sequenceBase As Integer, lastModifiedUtc As DateTime) As Task(Of BooleanResult)

        ___BRDebug.EnterMethod(DebugMode.EnterExit)

        ' This check runs before the Try, so the Finally will not log the exit and it must be
        ' logged here.
        If sequenceBase <= 0 Then
            Const errMsg As String = "No SequenceBase supplied"
            ___BRDebug.ExitMethod(DebugMode.EnterExit, errMsg)
            Return New BooleanResult With {.FailMessage = errMsg}
        End If

        Try  'generic catch
            Dim msg As String = "Get new DB Connection"
            ___BRDebug.Append(msg, DebugMode.EnterExit, DebugIndent.None)
            Using dbConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False) 'use auxiliary connection

                Dim sql As String = ""
                sql = "UPDATE [" & _TableName & "] SET LastModifiedDateUtc=@LastModifiedDateUtc"
                ' Only the row with SequenceIndex 0 for the given hour is changed.
                sql += " WHERE SequenceBase=@SequenceBase AND SequenceIndex=0"

                'sql is the UPDATE string, sequenceBase is integer to select the row, DB connection is used to build the SQL command, ExecuteNonQueryRetryAsync() does the update

                Using sqlCommand As New SqlCommand(sql, dbConnection)

                    'store the time (in UTC) to the DB
                    sqlCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    ' ToUniversalTime leaves a Utc-kind value unchanged but treats an Unspecified
                    ' value as local and converts it, so callers should pass a Utc-kind time.
                    sqlCommand.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = lastModifiedUtc.ToUniversalTime

                    Dim numRowsUpdated As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlCommand, 5, 10)

                    If numRowsUpdated = 0 Then
                    End If

                End Using
            End Using

            ' Success is returned whatever the updated row count is.
            Return BooleanResult.TrueResult()

        Catch ex As Exception
            ' The hour in the error text is shown in local time.
            Dim failMsg As String = ___BRDebug.ReportError(String.Format("updating the Last modified information for the hour {0}", LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = failMsg}

        Finally
            ___BRDebug.ExitMethod(DebugMode.EnterExit)
        End Try

    End Function


End Class
