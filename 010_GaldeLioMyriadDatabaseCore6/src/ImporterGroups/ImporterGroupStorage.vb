' Where an importer group keeps what outlives a run: its list of downloaded files, and the times
' of its last check and last import, in the ImporterGroups table.
Imports System.Data.SqlClient
Imports System.IO
Imports GaldeLio.Common6

Namespace ImporterGroups

    Public Class ImporterGroupStorage

        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
        End Sub

        ''' <summary>
        ''' The group's downloaded-audio list: in the media folder, named by the database and the
        ''' group's reference.
        ''' </summary>
        Public Function GetDownloadedAudioListFilename(reference As Integer) As String
            Return Path.Combine(If(_MyriadDatabase.FileLocations?.Media, ""), $"IG-{_MyriadDatabase.DatabaseName}-{reference:D2}.dal")
        End Function

        Public Function WriteImporterLastCheckedAsync(reference As Integer, lastCheckedUtc As DateTime, silentMode As Boolean) As Task(Of Boolean)
            Return WriteAsync("UPDATE [ImporterGroups] SET LastCheckedDateUtc=@LastCheckedDateUtc WHERE Reference=@Reference",
                              Sub(p)
                                  p.Add("@Reference", SqlDbType.Int).Value = reference
                                  p.Add("@LastCheckedDateUtc", SqlDbType.DateTime).Value = lastCheckedUtc
                              End Sub, silentMode)
        End Function

        Public Function WriteImporterLastSuccessfulImportAsync(reference As Integer, lastImportUtc As DateTime, lastMediaId As Integer, silentMode As Boolean) As Task(Of Boolean)
            Return WriteAsync("UPDATE [ImporterGroups] SET LastImportDateUtc=@LastImportDateUtc, LastImportedMediaId=@LastImportedMediaId WHERE Reference=@Reference",
                              Sub(p)
                                  p.Add("@Reference", SqlDbType.Int).Value = reference
                                  p.Add("@LastImportDateUtc", SqlDbType.DateTime).Value = lastImportUtc
                                  p.Add("@LastImportedMediaId", SqlDbType.Int).Value = lastMediaId
                              End Sub, silentMode)
        End Function

        Private Async Function WriteAsync(sql As String, addParameters As Action(Of SqlParameterCollection), silentMode As Boolean) As Task(Of Boolean)
            Try
                Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Using command As New SqlCommand(sql, connection)
                        addParameters(command.Parameters)
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.ImporterGroupResources.AnErrorOccurredProcessingNewFilesColon0Text, ex.Message), ex, silentMode)
                Return False
            End Try
        End Function

    End Class

End Namespace
