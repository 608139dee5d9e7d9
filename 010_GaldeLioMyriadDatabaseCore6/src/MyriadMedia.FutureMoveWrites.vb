' Saves a media item's future move to the database and reports the outcome as a BooleanResult. A
' move whose Reference is 0 is passed to the insert routine, which supplies the new reference. Any
' other move is rewritten in place by a parameterised UPDATE keyed on Reference. If asked, the
' media item's last-updated time is refreshed afterwards. Exceptions become a failed result
' carrying a wrapped message.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Windows
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports CsvHelper
Imports Microsoft.Identity.Client
Imports Newtonsoft.Json

Partial Public Class MyriadMedia
Implements IMedia, INotifyPropertyChanged
Public Async Function WriteMediaItemFutureMoveAsync(futureMove As FutureMoves.MediaItemFutureMove, updateLastModifiedDate As Boolean) As Task(Of BooleanResult)

    ___BRDebug.EnterMethod()

    Try

        If futureMove Is Nothing Then
            Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.InvalidMediaItemFutureMoveText}
        End If

        ' A Reference of 0 marks a move that has not been stored yet. This branch always returns,
        ' so the UPDATE below only ever runs for existing rows.
        If futureMove.Reference = 0 Then

            Dim writeResult = Await WriteNewMediaItemFutureMoveAsync(futureMove, updateLastModifiedDate)

            ' A Nothing result makes the comparison Nothing, which is treated as False, so a
            ' missing insert result takes the failure branch.
            If writeResult?.Result > 0 Then

                If writeResult.Result > 0 Then

                    ' Copying the new reference back means a later call on the same object updates
                    ' the row instead of inserting a duplicate.
                    futureMove.Reference = writeResult.Result

                End If

                ___BRDebug.Append($"Inserted new future move")
                Return BooleanResult.TrueResult


            Else

                ___BRDebug.Append($"{writeResult?.FailAndExceptionMessage}")
                Return New BooleanResult(writeResult)

            End If


        End If




        Using sqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False), sqlCommand As New SqlCommand("UPDATE [MediaFutureMoves] SET [MediaId]=@MediaId, [StationId]=@StationId, [Description]=@Description, [Settings]=@Settings, [MoveDateTimeUtc]=@MoveDateTimeUtc, [MovePlays]=@MovePlays, [Status]=@Status WHERE [Reference]=@Reference", sqlConnection)

            With sqlCommand.Parameters

                .Add("@Reference", SqlDbType.Int).Value = futureMove.Reference
                .Add("@MediaId", SqlDbType.Int).Value = futureMove.MediaId
                .Add("@StationId", SqlDbType.Int).Value = futureMove.StationId
                ' A null description is stored as an empty string, not NULL.
                .Add("@Description", SqlDbType.NVarChar, 255).Value = If(futureMove.Description, String.Empty)


                Dim serialisedSettings As String = String.Empty

                If futureMove.Settings IsNot Nothing Then

                    ' If serialisation throws, the string stays empty and becomes NULL below, so
                    ' the settings are cleared rather than the whole write failing.
                    Try

                        serialisedSettings = JsonConvert.SerializeObject(futureMove.Settings)

                    Catch

                        serialisedSettings = String.Empty

                    End Try

                End If

                .Add("@Settings", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(serialisedSettings), CObj(serialisedSettings), DBNull.Value)

                If futureMove.MoveDateTimeUtc IsNot Nothing Then

                    ' A value of Unspecified kind is treated as local time by ToUniversalTime. A
                    ' value already marked Utc passes through unchanged.
                    .Add("@MoveDateTimeUtc", SqlDbType.DateTime).Value = futureMove.MoveDateTimeUtc.Value.ToUniversalTime

                Else

                    .Add("@MoveDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value

                End If

                ' A missing MovePlays and a MovePlays of 0 are both stored as NULL.
                If futureMove.MovePlays IsNot Nothing AndAlso futureMove.MovePlays.Value <> 0 Then

                    .Add("@MovePlays", SqlDbType.Int).Value = futureMove.MovePlays.Value

                Else

                    .Add("@MovePlays", SqlDbType.Int).Value = DBNull.Value

                End If

                .Add("@Status", SqlDbType.Int).Value = CInt(futureMove.Status)

            End With

            Dim numberOfRowsAffected = Await sqlCommand.ExecuteNonQueryAsync
            ' Zero affected rows means no row has this Reference, and that is reported as a
            ' failure.
            Dim success As Boolean = numberOfRowsAffected > 0

            If success = False Then
                ___BRDebug.Append($"No rows updated for Reference {futureMove.Reference}")
            End If

            ___BRDebug.Append(If(success, "OK", "Failed"))

            _MyriadDatabase.MetricsWatcher.TrackEvent("WriteMediaItemFutureMoveAsync")

            ' This runs even when no row was updated.
            If updateLastModifiedDate Then

                Await WriteItemLastUpdatedAsync(futureMove.MediaId, DateTime.UtcNow, True)

            End If

            Return New BooleanResult(success) With {.FailMessage = If(Not success, My.Resources.DatabaseResources.NoRowsWereUpdatedText, Nothing)}

        End Using

    Catch ex As Exception

        ' The Finally block still calls ExitMethod on every path, including this one.
        Dim wrappingMessage As String = ___BRDebug.ReportError("writing a media item future move to the Database", ex, True, False)

        Return New BooleanResult(ex) With {.FailMessage = wrappingMessage}

    Finally

        ___BRDebug.ExitMethod()

    End Try

End Function


End Class
