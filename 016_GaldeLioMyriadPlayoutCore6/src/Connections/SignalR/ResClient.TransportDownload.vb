' Asks the remote Res server to build a transport file for a media item, then polls that
' conversion every half second, then streams the finished file to a local path. Each phase feeds
' the next: the conversion GUID returned by the first POST drives both the status polling and the
' download request. Progress reporting is optional throughout and is gated on params.Progress, and
' every failure ends as a BooleanResult rather than an exception.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Timers
Imports Newtonsoft.Json

Namespace Connections.SignalR

    ''' <summary>Local client connection interface. This is the local interface dealing with the connection between remote Res PC and Playout.</summary>
    Partial Public Class ResClient
        Inherits RemoteClientConnectionBase

        ''' <summary>Downloads a transport file for a media item to the specified destination file.</summary>
        ''' <returns>Returns failure state if the request failed.</returns>
        Public Async Function DownloadMediaItemTransportFileAsync(mediaId As Integer, params As MyriadMedia.ExportTransportFileParams, destFile As String) As Task(Of BooleanResult)
            ' Declared outside the Try so the Finally block can detach the handler and dispose the
            ' stream even after an exception.
            Dim stream As ReadWriteProgressStream = Nothing
            Dim writeProgressHandler As ReadWriteProgressStream.WriteProgressEventHandler = Nothing
            If params.Progress IsNot Nothing Then
                params.Progress.AddAction(My.Resources.PlayoutStringResources.RemoteCheckCreateTransportFileEllipsisText)
                ' The handler is only built when a progress sink exists, and it is attached later
                ' to the file-writing stream, so the download phase reports its percentage into
                ' the action started here.
                writeProgressHandler = Sub(sender, e) params.Progress.CurrentActionProgress = e.ProgressPercentage
            End If
            Try
                Dim r As ConversionProgress
                Using content As New MultipartFormDataContent()
                    Dim uri = New Uri(Me.ResolvedServerBasePath + $"/api/Media/CreateTransportFile?sessionId={Me._Connection.ConnectionId}&mediaId={mediaId}")

                    Using stringContent As New StringContent(JsonConvert.SerializeObject(params), System.Text.Encoding.UTF8, "application/json")
                        content.Add(stringContent, "params")

                        ' The serialized params are posted as the JSON request body. A non-success
                        ' status throws and is turned into a failed result by the Catch.
                        Using response As HttpResponseMessage = Await HttpController.Instance.PostAsync(uri, stringContent)
                            response.EnsureSuccessStatusCode()

                            Dim txt = Await response.Content.ReadAsStringAsync
                            r = JsonConvert.DeserializeObject(Of GaldeLio.Common6.ObjectResult(Of ConversionProgress))(txt).Result
                        End Using
                    End Using
                End Using

                ' A missing Result leaves no conversion GUID to poll, so the call stops here.
                If r Is Nothing Then
                    Return New GaldeLio.Common6.BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.CouldNotGetConversionStatusFromRemoteServerText}
                End If

                Dim statusUri = New Uri(Me.ResolvedServerBasePath + $"/api/Media/GetConversionProgress?conversionGuid={r.GUID.ToString()}")
                Dim sw As Stopwatch = Stopwatch.StartNew
                Do
                    Using response As HttpResponseMessage = Await HttpController.Instance.GetAsync(statusUri)
                        response.EnsureSuccessStatusCode()

                        Dim txt = Await response.Content.ReadAsStringAsync
                        r = JsonConvert.DeserializeObject(Of GaldeLio.Common6.ObjectResult(Of ConversionProgress))(txt).Result
                        ' Any status other than the three handled ones falls through, and the loop
                        ' waits and polls again.
                        Select Case r.Status
                            Case ConversionStatusEnum.InProgress
                                If params.Progress IsNot Nothing Then
                                    params.Progress.CurrentActionProgress = r.Progress
                                End If
                            Case ConversionStatusEnum.Complete
                                Exit Do
                            Case ConversionStatusEnum.Failed
                                Return New GaldeLio.Common6.BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.RemoteServerFailedToCreateTransportFileText}
                        End Select
                    End Using

                    ' Checked after each poll, so a conversion still running 30 minutes after
                    ' polling began ends with a timeout result instead of looping forever.
                    If sw.Elapsed > System.TimeSpan.FromMinutes(30) Then
                        Return New GaldeLio.Common6.BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.ConnectionToRemoteServerTimedOutText}
                    End If
                    Await Task.Delay(500)
                Loop

                If params.Progress IsNot Nothing Then
                    params.Progress.AddAction(My.Resources.PlayoutStringResources.DownloadingTransportFileEllipsisText)
                    ' Resets the bar for the new download action after it was driven by conversion
                    ' progress.
                    params.Progress.CurrentActionProgress = 1
                End If

                Dim downloadUri = New Uri(Me.ResolvedServerBasePath + $"/api/Media/DownloadTransportFile?sessionId={Me._Connection.ConnectionId}&guid={r.GUID.ToString()}")

                ' ResponseHeadersRead returns as soon as the headers arrive, so the body is
                ' streamed to disk instead of buffered in memory. The separate client uses
                ' DownloadTimeout rather than the shared instance's settings.
                Using response As HttpResponseMessage = Await HttpController.GetCustomHttpClient(Me.DownloadTimeout).GetAsync(downloadUri, HttpCompletionOption.ResponseHeadersRead)
                    response.EnsureSuccessStatusCode()
                    ' If the content is not a StreamContent, the cast throws and is reported
                    ' through the Catch.
                    Using httpStream = DirectCast(response.Content, StreamContent)

                        Using fileStream As New FileStream(destFile, FileMode.Create)
                            ' The Content-Length header gives the progress stream a total against
                            ' which written bytes become a percentage.
                            stream = New ReadWriteProgressStream(fileStream, True, httpStream.Headers.ContentLength)
                            If params.Progress IsNot Nothing Then
                                AddHandler stream.WriteProgress, writeProgressHandler
                            End If

                            Await httpStream.CopyToAsync(stream)
                        End Using
                    End Using
                End Using
                Return New BooleanResult(True)
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                ' The message includes the exception type, its HResult as eight hex digits, and
                ' the full exception text. For example, an HResult of -2146233088 is shown as
                ' 80131500.
                Return New BooleanResult(False, String.Format(My.Resources.PlayoutStringResources.AnErrorOccurredDownloadingFile00X1Text, ex.GetType().Name, ex.HResult.ToString("X8"), ex.ToString()))
            Finally
                ' The stream is only non-null once the download has started, so failures in the
                ' create or poll phases skip this cleanup.
                If stream IsNot Nothing Then
                    If params.Progress IsNot Nothing Then
                        RemoveHandler stream.WriteProgress, writeProgressHandler
                    End If
                    stream.Dispose()
                End If
            End Try
        End Function
    End Class
End Namespace
