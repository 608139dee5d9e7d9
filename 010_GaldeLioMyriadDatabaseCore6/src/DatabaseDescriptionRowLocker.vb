' Holds a SQL Server transaction that has changed the Version of one Descriptionv5 row and keeps
' that row locked until the caller commits, rolls back or disposes the object. The constructor
' opens the connection, begins the transaction and runs the update together with a locking select.
' The caller then calls CommitVersionChange or AbandonVersionChange once and always disposes the
' object, and Dispose rolls back any transaction still open before closing the connection. A
' separate shared function tests for write access by rewriting the row's SubType with its current
' value.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6

Public Class DatabaseDescriptionRowLocker : Implements IDisposable

    Private disposedValue As Boolean
    Private _LockCn As SqlConnection
    Private _LockTn As SqlTransaction
    Private _LockCmd As SqlCommand

    Public Sub New(connectionString As String, databaseTypeNumber As DatabaseDescription.DatabaseTypeEnum, newVersion As Single)

        _LockCn = New SqlConnection(connectionString)
        Try
            _LockCn.Open()

            _LockTn = _LockCn.BeginTransaction
            ' The UPDATE takes an exclusive lock on the matching row, held until commit or
            ' rollback. The select with ROWLOCK, UPDLOCK and READPAST asks for row-level update
            ' locks and skips rows locked elsewhere. ExecuteNonQuery runs both statements and
            ' discards the selected rows.
            Const lockSql As String = "UPDATE Descriptionv5 SET [Version] = @NewVersion WHERE Type = @TypeValue; SELECT * FROM Descriptionv5 WITH (ROWLOCK, UPDLOCK, READPAST) WHERE Type = @TypeValue;"
            _LockCmd = New SqlCommand(lockSql, _LockCn, _LockTn)
            _LockCmd.Parameters.AddWithValue("@TypeValue", CInt(databaseTypeNumber))
            _LockCmd.Parameters.AddWithValue("@NewVersion", newVersion)

            _LockCmd.ExecuteNonQuery()
        Catch
            ' The null checks are needed because Open or BeginTransaction may have thrown before
            ' the command or transaction existed. The bare Throw keeps the original exception.
            _LockCmd?.Dispose()
            _LockTn?.Dispose()
            _LockCn.Dispose()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Setting the transaction to Nothing stops Dispose from rolling it back later. A second call,
    ''' or a call after AbandonVersionChange, throws because the fields are already Nothing.
    ''' </summary>
    Public Sub CommitVersionChange()

        _LockCmd.Dispose()
        _LockCmd = Nothing

        _LockTn.Commit()
        _LockTn.Dispose()
        _LockTn = Nothing

    End Sub

    Public Sub AbandonVersionChange()

        _LockCmd.Dispose()
        _LockCmd = Nothing

        ' Undoes the version update and releases the row lock, but leaves the connection open
        ' until Dispose.
        _LockTn.Rollback()
        _LockTn.Dispose()
        _LockTn = Nothing

    End Sub

    ''' <summary>
    ''' A failed rollback is logged as a warning, and any other exception is swallowed. The Finally
    ''' block marks the object disposed, so later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not disposedValue Then
                If disposing Then

                    If _LockCmd IsNot Nothing Then
                        _LockCmd.Dispose()
                        _LockCmd = Nothing
                    End If

                    If _LockTn IsNot Nothing Then
                        Try
                            _LockTn.Rollback()
                        Catch ex As Exception
                            Append($"Rolling back the version change failed: {ex.Message}", DebugMode.Warning, DebugIndent.None)
                        End Try
                        _LockTn.Dispose()
                        _LockTn = Nothing
                    End If

                    ' The connection is closed here whether or not the change was committed.
                    _LockCn.Close()
                    _LockCn.Dispose()
                    _LockCn = Nothing

                End If

            End If
        Catch ex As Exception

        Finally
            disposedValue = True
        End Try

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Writing SubType back unchanged still needs a write lock on the row. If another session, such
    ''' as a held row locker, has the row locked, the UPDATE waits until the command timeout, and
    ''' that timeout surfaces as SqlException number -2.
    ''' </summary>
    Public Shared Function TestWriteAccessToDescriptionRow(connectionString As String, databaseTypeNumber As DatabaseDescription.DatabaseTypeEnum) As BooleanResult
        Dim testResult As BooleanResult

        Const sqlUpdateSubType As String = "UPDATE Descriptionv5 SET SubType = @SubTypeValue WHERE Type = @TypeValue;"

        Using connection As New SqlConnection(connectionString)

            connection.Open()

            Dim currentSubType As Integer

            Using readSubtypeCmd As New SqlCommand("SELECT SubType FROM Descriptionv5 WHERE Type = @TypeValue;", connection)
                readSubtypeCmd.Parameters.AddWithValue("@TypeValue", CInt(databaseTypeNumber))
                Try
                    ' ExecuteScalar returns Object, which is converted implicitly. If no row
                    ' matches, the Nothing result becomes 0. A DBNull value throws and is reported
                    ' through the Catch block.
                    currentSubType = readSubtypeCmd.ExecuteScalar
                Catch ex As Exception
                    Dim failMessage = ReportError("reading the SubType from the Description table in the database", ex, True, False)
                    Return New BooleanResult(failMessage, ex)
                End Try
            End Using


            Using writeSubtypeCmd As New SqlCommand(sqlUpdateSubType, connection)
                writeSubtypeCmd.Parameters.AddWithValue("@SubTypeValue", currentSubType)
                writeSubtypeCmd.Parameters.AddWithValue("@TypeValue", CInt(databaseTypeNumber))
                Try
                    writeSubtypeCmd.ExecuteNonQuery()
                    Return BooleanResult.TrueResult
                Catch ex As SqlException When ex.Number = -2
                    Append($"Timeout getting Write Access to database '{connection.Database}'", DebugMode.Warning, DebugIndent.None)
                    Return New BooleanResult(False) With {.FailMessage = My.Resources.GeneralResources.TimeoutCouldNotGetWriteAccessToDatabaseText}
                Catch ex As Exception
                    Dim failMessage = ReportError("reading the SubType from the Description table in the database", ex, True, False)
                    Return New BooleanResult(failMessage, ex)
                End Try
            End Using

        End Using

        Return testResult

    End Function

End Class
