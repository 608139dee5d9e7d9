' Stores or clears one external-info string for an artist in the ArtistsExternalInfo table, where
' a row is identified by artist id plus info type. Blank info deletes the row. Otherwise the
' method tries an UPDATE and falls through to an INSERT when no row was changed. All commands
' share one connection opened for the call. Errors are reported through ___BRDebug and returned
' inside a BooleanResult rather than thrown.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia : Implements IMedia, System.ComponentModel.INotifyPropertyChanged
  ''' <summary>
  ''' Write The given external info to the given artis
  ''' </summary>
  ''' <param name="artistId"></param>
  ''' <param name="infoType"></param>
  ''' <param name="info"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Async Function WriteArtistExternalInfoAsync(artistId As Integer, infoType As ArtistExternalInfo.ExternalInfoTypesEnum, info As String) As Task(Of BooleanResult)
    Const methodName As String = "WriteArtistExternalInfoAsync"
    Const dbgMode = DebugMode.Database
    ___BRDebug.EnterMethod2(dbgMode, $"Artistid {artistId}, infoType {infoType.EnumDescription}, info: {info}", methodName)
    ' Only an id of zero is rejected here, before any connection is opened; negative ids still
    ' reach the database.
    If artistId = 0 Then
      ___BRDebug.ExitMethod2(dbgMode, "no artist id/info", methodName)
      Return New BooleanResult With {.FailMessage = My.Resources.DatabaseResources.NoArtistInformationWasSuppliedText}
    End If

    Try
      Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

        Try
          'If it's blank, then we'll just delete it
          If String.IsNullOrWhiteSpace(info) Then
            Const deleteSql = "DELETE FROM [ArtistsExternalInfo] WHERE [ArtistId]=@ArtistId AND [ExternalInfoType]=@ExternalInfoType"
            Using cm As New SqlClient.SqlCommand(deleteSql, cn)
              With cm.Parameters
                .Add("@ArtistId", SqlDbType.Int).Value = artistId
                ' The enum is sent as an Int parameter, so rows are matched on the enum's numeric
                ' value.
                .Add("@ExternalInfoType", SqlDbType.Int).Value = infoType
              End With
              ' Deleting counts as success even when zero rows matched, so clearing info that was
              ' never stored still returns TrueResult.
              Dim result = Await cm.ExecuteNonQueryAsync
              ___BRDebug.ExitMethod2(dbgMode, $"Success: Updated: {result} rows", methodName)
              Return BooleanResult.TrueResult
            End Using
          End If

          'If it's not blank, we'll try to UPDATE it (because the record might already exist)
          Const updateSql =
                "UPDATE [ArtistsExternalInfo] SET [Information]=@Information " &
                "WHERE [ArtistId]=@ArtistId AND [ExternalInfoType]=@ExternalInfoType"
          Using cm As New SqlClient.SqlCommand(updateSql, cn)
            With cm.Parameters
              .Add("@ArtistId", SqlDbType.Int).Value = artistId
              .Add("@ExternalInfoType", SqlDbType.Int).Value = infoType
              ' Whitespace-only strings never reach this point because they took the delete
              ' branch; other text is stored as given, without trimming.
              .Add("@Information", SqlDbType.NVarChar).Value = info
            End With

            Dim recordsAffected = Await cm.ExecuteNonQueryAsync
            ' A count of zero means no row exists yet for this artist and type. Control then
            ' leaves the Try and continues to the INSERT below.
            If recordsAffected > 0 Then
              ___BRDebug.ExitMethod2(dbgMode, $"Success: Updated", methodName)
              Return BooleanResult.TrueResult
            End If

          End Using
        Catch ex As Exception
          ' This handler covers failures of both the delete and the update, and returns the
          ' reported message together with the exception.
          Dim msg = ___BRDebug.ReportError($"updating the {infoType.EnumDescription} details '{info}' (for artist ID {artistId}) in the database", ex)
          ___BRDebug.ExitMethod2(dbgMode, $"Failed to insert", methodName)
          Return New BooleanResult(msg, ex)
        End Try

        ' Reached only when the UPDATE affected no rows, for example the first time a given info
        ' type is written for an artist.
        Dim msgText = "No UPDATE, so INSERTing"
        ___BRDebug.Append(msgText, dbgMode)
        Using cm As New SqlClient.SqlCommand("INSERT INTO [ArtistsExternalInfo] ([ArtistId],[ExternalInfoType],[Information]) VALUES (@ArtistId,@ExternalInfoType,@Information)", cn)
          With cm.Parameters
            .Add("@ArtistId", SqlDbType.Int).Value = artistId
            .Add("@ExternalInfoType", SqlDbType.Int).Value = infoType
            .Add("@Information", SqlDbType.NVarChar).Value = info
          End With
          Try
            Dim recordsAffected = Await cm.ExecuteNonQueryAsync
            If recordsAffected > 0 Then
              ___BRDebug.ExitMethod2(dbgMode, $"Success: Inserted", methodName)
              Return BooleanResult.TrueResult
            Else
              ___BRDebug.ExitMethod2(dbgMode, $"failed, didn't insert", methodName)
              ' A zero insert count gives FalseResult with no message, unlike the exception paths.
              Return BooleanResult.FalseResult
            End If
          Catch ex As Exception
            Dim msg = ___BRDebug.ReportError($"adding the {infoType.EnumDescription} details '{info}' (for artist ID {artistId}) to the database", ex)
            ___BRDebug.ExitMethod2(dbgMode, $"Failed to insert", methodName)
            Return New BooleanResult(msg, ex)
          End Try
        End Using
      End Using
    Catch ex As Exception
      ' Catches anything the inner handlers did not, such as a failure to obtain the connection.
      ' No ExitMethod2 call is made on this path.
      Dim msg = ___BRDebug.ReportError($"getting a connection to the database to store {infoType.EnumDescription} '{info}' (for artist ID {artistId}) ", ex)
      Return New BooleanResult(msg, ex)
    End Try
  End Function
End Class
