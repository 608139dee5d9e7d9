' Downloads story attachments and audio files into local temp files and records each temp path on
' its attachment. The transfer method depends on the location: FTP/SFTP, HTTP(S), or a plain file
' copy. Failures are caught and logged per file, so one bad attachment does not stop the rest. FTP
' transfers use a client that EnsureFtpClientAsync creates, configures with credentials and
' connects. The audio path calls it first, while the attachment loop uses the FtpClient member
' directly. All transfers watch the shared CheckForNewStoriesCts token.
Option Explicit On
Option Strict On

Imports GaldeLio.Common6
Imports GaldeLio.Common6.___BRGeneral
Imports GaldeLio.Common6.NewsDbCoreShared
Imports GaldeLio.MyriadDatabaseCore6

Namespace MyriadNewsDatabaseCore6.Sources

	Partial Public Class NewsSource

#Region "Private Functions"

		Private Async Function DownloadStoryAttachmentFilesAsync(storyInfo As NewStoryInfo) As Task
			If storyInfo?.StoryObject IsNot Nothing Then
				Try
					For Each f In storyInfo.Attachments

						Dim ext As String = ".tmp"

						If String.IsNullOrWhiteSpace(f.MimeType) Then
							ext = IO.Path.GetExtension(f.RemoteLocation)
						Else
							ext = ExtensionFromMimeType(f.MimeType)
						End If

						If ext = "" Then ext = ".tmp"

						Dim tempFilename As String = GetTempFilename(ext)
						' The name is registered before the transfer starts, so it is tracked even
						' when the download fails.
						_TempFiles.Add(tempFilename)
						Dim location As String = f.RemoteLocation

						Try

							If location.StartsWith("ftp://", StringComparison.InvariantCultureIgnoreCase) OrElse location.StartsWith("sftp://", StringComparison.InvariantCultureIgnoreCase) Then

								Dim filename As String = IO.Path.GetFileName(location).Replace("  ", " ")

								' AbsolutePath keeps percent escapes, so it is unescaped first;
								' "%20" becomes a space and the server sees the real file name.
								Dim result As FluentFTP.FtpStatus = Await FtpClient.DownloadFile(tempFilename, Uri.UnescapeDataString(New Uri(location).AbsolutePath), token:=CheckForNewStoriesCts.Token)

								If result = FluentFTP.FtpStatus.Failed Then
									Throw New FluentFTP.Exceptions.FtpException(FtpClient.LastReply.ErrorMessage)
								End If

							ElseIf location.StartsWith("http://", StringComparison.InvariantCultureIgnoreCase) OrElse location.StartsWith("https://", StringComparison.InvariantCultureIgnoreCase) Then

								Using response As Net.Http.HttpResponseMessage = Await HttpController.Instance.GetAsync(location)
									response.EnsureSuccessStatusCode()
									Using fs As New IO.FileStream(tempFilename, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
										Await response.Content.CopyToAsync(fs)
									End Using
								End Using

							Else

								' Any location without an ftp, sftp, http or https prefix is
								' treated as a local or network path and copied.
								IO.File.Copy(f.RemoteLocation, tempFilename)

							End If

							' This is only reached after a successful transfer, so a failed
							' attachment keeps its previous LocalTempLocation.
							f.LocalTempLocation = tempFilename
						Catch ex As Exception
							Try
								' Failures on common image extensions are not logged. The inner
								' Try discards any error raised while building the log message,
								' such as from the DirectCast.
								Select Case IO.Path.GetExtension(location).ToLower
									Case ".jpg", ".bmp", ".png", ".gif"
										' We are not interested in these
									Case Else
										AddToLog($"An error occurred downloading attachment '{location}' for Story '{DirectCast(storyInfo.StoryObject, GaldeLio.MyriadDatabaseCore6.News.NewsItemBase).Title}': {ex.Message}")
								End Select
							Catch ex2 As Exception

							End Try
						End Try
					Next
				Finally

				End Try
			End If

		End Function

		Private Async Function DownloadAudioFileAsync(remoteFile As RemoteAttachment) As Task
			Dim tempFilename As String = GetTempFilename(IO.Path.GetExtension(remoteFile.RemoteLocation))
			___BRDebug.EnterMethod2(DebugMode.News, $"Download audio file: {remoteFile.RemoteLocation} to {tempFilename}")
			Try

				Dim uri As New Uri(remoteFile.RemoteLocation)
				If {"http", "https"}.Contains(uri.Scheme) Then
					Progress.MultiLineCaption = $"Downloading audio {IO.Path.GetFileName(remoteFile.RemoteLocation)}..."
					Using result As Net.Http.HttpResponseMessage = Await HttpController.Instance.GetAsync(remoteFile.RemoteLocation, CheckForNewStoriesCts.Token)
						result.EnsureSuccessStatusCode()
						Using fs As New IO.FileStream(tempFilename, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
							Await result.Content.CopyToAsync(fs)
						End Using
					End Using
				ElseIf {"ftp", "sftp"}.Contains(uri.Scheme) Then
					If Await EnsureFtpClientAsync() = False Then Throw New FluentFTP.Exceptions.FtpException($"Could not download file '{remoteFile.RemoteLocation}'")
					Progress.MultiLineCaption = $"Downloading audio {IO.Path.GetFileName(remoteFile.RemoteLocation)}..."
					' Passing Me as progress lets this class receive transfer progress reports.
					Dim res As FluentFTP.FtpStatus = Await _FtpClient.DownloadFile(tempFilename, uri.AbsolutePath, progress:=Me, token:=CheckForNewStoriesCts.Token)
					If res = FluentFTP.FtpStatus.Failed Then
						Throw New FluentFTP.Exceptions.FtpException(_FtpClient.LastReply.ErrorMessage)
					End If
				ElseIf uri.Scheme = "file" Then
					Progress.MultiLineCaption = $"Copying audio {remoteFile.RemoteLocation}..."
					IO.File.Copy(remoteFile.RemoteLocation, tempFilename)
				End If

				remoteFile.LocalTempLocation = tempFilename

			Catch ex As Exception
				' Cancelling makes the transfer throw, so errors are only logged when no
				' cancellation was requested.
				If CheckForNewStoriesCts.IsCancellationRequested = False Then
					AddToLog($"An error occurred downloading Story attachment file '{remoteFile.RemoteLocation}': {ex.Message}")
					___BRDebug.AppendException2(ex)
				End If
			End Try
			___BRDebug.ExitMethod2(DebugMode.News, "")
		End Function

		''' <summary>
		''' Returns True only if the client is already connected or a new connect succeeds. It
		''' returns False if cancellation was already requested or if Connect threw, in which case
		''' the error is logged. The client is created once with Configuration.BasePath, but
		''' credentials are reapplied on every call, so configuration changes take effect.
		''' </summary>
		Friend Async Function EnsureFtpClientAsync() As Task(Of Boolean)
			Dim result As Boolean

			If _FtpClient Is Nothing Then _FtpClient = New FluentFTP.AsyncFtpClient(Configuration.BasePath)
			If Configuration.RequireCredentials = True Then
				_FtpClient.Credentials = Configuration.Credentials
			Else
				_FtpClient.Credentials = Nothing
			End If
			If _FtpClient.IsConnected = False Then
				Progress.MultiLineCaption = "Connecting..."
				Try
					If CheckForNewStoriesCts.IsCancellationRequested = False Then
						Await _FtpClient.Connect(CheckForNewStoriesCts.Token)
						result = True
					End If
				Catch ex As Exception
					Progress.MultiLineCaption = Nothing
					AddToLog($"Could not connect to remote host '{_FtpClient.Host}': {ex.Message}")
				End Try
			Else
				result = True
			End If

			Return result

		End Function

#End Region

	End Class

End Namespace
