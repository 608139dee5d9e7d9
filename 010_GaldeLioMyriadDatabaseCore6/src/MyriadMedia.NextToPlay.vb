Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.MyriadMediaEngineCore6

' The media list (rotator) position that plays next, as the media player moves on through a list.
Partial Public Class MyriadMedia

    ''' <summary>
    ''' Marks the related item at nextIndex as the one that plays next in the media list, and clears
    ''' the mark from the others. False when the write fails.
    ''' </summary>
    Public Async Function WriteMediaListItemNextToPlayAsync(mediaId As Integer, nextIndex As Integer) As Task(Of Boolean)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                If connection Is Nothing Then Return False
                Using command As New SqlCommand("UPDATE MediaInfos SET InfoState = CASE WHEN InfoIndex=@InfoIndex THEN (ISNULL(InfoState,0) | @Selected) ELSE (ISNULL(InfoState,0) & ~@Selected) END WHERE MediaId=@MediaId AND InfoType=@InfoType", connection)
                    command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    command.Parameters.Add("@InfoType", SqlDbType.Int).Value = MediaItemInfo.InfoTypeEnum.MediaItemId
                    command.Parameters.Add("@InfoIndex", SqlDbType.Int).Value = nextIndex
                    command.Parameters.Add("@Selected", SqlDbType.Int).Value = MediaItemInfo.BitMapEnum.Selected
                    Await command.ExecuteNonQueryAsync()
                End Using
            End Using
            RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.RotatingItemNextToPlayChanged) With {.ParamValue = nextIndex})
            Return True
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToUpdateRotatingItemNextToPlayInfoText, ex, True, False)
            Return False
        End Try
    End Function

End Class
