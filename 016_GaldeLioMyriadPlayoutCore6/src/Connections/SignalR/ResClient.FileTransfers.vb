' Downloads a media item's files from the server into a local folder, waits for a new connection
' to become ready, and uploads a local file to the server's staging area. The download path first
' reads the item's file list through ReadMediaItemFiles. It then fetches each file over HTTP,
' using the connection id as the session. Each transfer wraps a FileStream in a
' ReadWriteProgressStream so byte counts reach the optional ProgressClass, with the handler
' attached per stream and detached in a Finally block. IsPathInsideFolder keeps downloaded names
' from resolving outside the destination folder.
Imports System.IO
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ReadWriteProgressStream
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UtilityMethods
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

Namespace Connections.SignalR
Partial Public Class ResClient
	Inherits RemoteClientConnectionBase

	''' <summary>
	''' Downloads all files of the specified type of media content (audio, video or image) from the Myriad main server to the specified folder of the current 
	''' PC. Returns a list of downloaded file names, including any relative path (but excluding the path of the specified destination folder).
	''' </summary>
	''' <param name="mediaId">The mediaId whose files are to be downloaded</param>
	''' <param name="progress">An optional ProgressClass object to which progress events may be posted</param>
	''' <param name="destFolder">The full path of the folder where the files are to be stored.</param>
	Public Async Function DownloadMediaItemFilesAsync(ByVal mediaId As Integer, ByVal progress As ProgressClass, ByVal destFolder As String) _
	As Task(Of ObjectResult(Of List(Of String)))
		___BRDebug.EnterMethod2(DebugMode.Trace, $"{mediaId}, '{destFolder}'", "DownloadMediaItemFilesAsync")

		'Read the MediaItemFile rows of this media item, then download each of the listed files.

		Dim doGetUpdates = False

		Dim readResult = Await ReadMediaItemFiles(mediaId, doGetUpdates)
		' A non-empty failure message, or an empty file list, returns the read result unchanged,
		' so the caller sees the original failure and no request is made.
		If readResult?.FailOrExceptionMessage > "" Then
			___BRDebug.ExitMethod2(DebugMode.Warning, $"Failed to ReadMediaItemFiles {readResult.ToString}", "DownloadMediaItemFilesAsync")
			Return readResult
		ElseIf readResult IsNot Nothing AndAlso readResult.Result.Count = 0 Then
			___BRDebug.ExitMethod2(DebugMode.Warning, $"No files to download", "DownloadMediaItemFilesAsync")
			Return readResult
		End If

		' One delegate is created here and attached to, then removed from, each file's stream in
		' turn.
		Dim eventHandler As WriteProgressEventHandler = Nothing
		If progress IsNot Nothing Then
			eventHandler = AddressOf progress.AddFileProgress
		End If

		For Each fileName As String In readResult.Result
			Dim destFilename As String = IO.Path.Combine(destFolder, fileName)

			' Names containing "Thumbs\" in any case are skipped silently. So are names that
			' resolve outside destFolder (for example "..\a.wav") and names whose directory cannot
			' be created. Skipped names still appear in the returned list.
			If fileName.IndexOf("Thumbs\", StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse
			 Not IsPathInsideFolder(destFolder, destFilename) OrElse
			 Not SharedMethods.CreateDirectory(IO.Path.GetDirectoryName(destFilename), True) Then
				Continue For
			End If

			Dim readStream As ReadWriteProgressStream = Nothing
			Try
				Dim url = $"{ResolvedServerBasePath}/api/Media/DownloadMediaFileItem?"
				url &= $"sessionId={GetConnectionId()}"
				url &= $"&mediaId={mediaId}"
				' The name is escaped so that backslashes, spaces and ampersands in relative paths
				' survive as a single query value.
				url &= $"&filename={Uri.EscapeDataString(fileName)}"

				progress?.AddAction(String.Format(My.Resources.PlayoutStringResources.DownloadingFile0EllipsisText, fileName))

				' ResponseHeadersRead lets the body be streamed straight into the file rather than
				' buffered in memory first.
				Using httpResponseMessage = Await HttpController.GetCustomHttpClient(DownloadTimeout).GetAsync(New Uri(url), HttpCompletionOption.ResponseHeadersRead)

					' A non-success status throws here, and the Catch turns it into a failed
					' result for the whole call.
					httpResponseMessage.EnsureSuccessStatusCode()

					Using sourceStream = DirectCast(httpResponseMessage.Content, StreamContent),
					 destStream = New FileStream(destFilename, FileMode.Create)

						readStream = New ReadWriteProgressStream(destStream, True, CInt(sourceStream.Headers.ContentLength))
						If progress IsNot Nothing Then
							AddHandler readStream.WriteProgress, eventHandler
						End If

						Await sourceStream.CopyToAsync(readStream)
					End Using
				End Using

				If progress IsNot Nothing Then
					progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
				End If

			Catch ex As Exception
				' One failing file stops the loop, so later files are not attempted, while files
				' already written stay on disk.
				___BRDebug.AppendException2(ex)
				Dim failResult As New ObjectResult(Of List(Of String)) With
				 {
				  .FailMessage = String.Format(My.Resources.PlayoutStringResources.AnErrorOccurredDownloadingFile00X1Text, ex.GetType().Name, ex.HResult.ToString("X8"), ex.ToString)
				 }
				___BRDebug.ExitMethod2(DebugMode.Warning, $"Exception: {failResult.ToString}", "DownloadMediaItemFilesAsync")
				Return failResult
			Finally
				' This also runs when the Catch returns; readStream is still Nothing if the
				' failure happened before the stream was built.
				If readStream IsNot Nothing Then
					If progress IsNot Nothing Then
						RemoveHandler readStream.WriteProgress, eventHandler
					End If
					readStream.Dispose()
				End If
			End Try
		Next

		___BRDebug.ExitMethod2(DebugMode.Warning, $"Success: {readResult.ToString}", "DownloadMediaItemFilesAsync")
		Return readResult
	End Function

	''' <summary>
	''' Both paths go through GetFullPath, which resolves "." and ".." segments; an empty folder
	''' means the current directory. The base gets exactly one trailing separator, so "C:\Out" does
	''' not match "C:\Out2\a.wav". The length test rejects the folder itself. For example,
	''' "C:\Out\..\x.wav" becomes "C:\x.wav", which does not start with "C:\Out\", so the result is
	''' False.
	''' </summary>
	Private Shared Function IsPathInsideFolder(ByVal folder As String, ByVal filePath As String) As Boolean
		Dim baseFull = IO.Path.GetFullPath(If(folder > "", folder, "."))
		baseFull = baseFull.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
		Dim fileFull = IO.Path.GetFullPath(filePath)
		Return fileFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) AndAlso fileFull.Length > baseFull.Length
	End Function

	''' <summary>
	''' After the other ConnectAsync overload succeeds, this polls ConnectionState every 50 ms.
	''' Ready maps to Connected, Disconnected to UnknownError, and Connected to an immediate
	''' TimeoutError. Any non-success result from the first step is returned as is.
	''' </summary>
	Public Async Function ConnectAsync(ByVal serverAddress As String, ByVal timeout As TimeSpan, ByVal ct As Threading.CancellationToken, ByVal silentMode As Boolean) _
	 As Task(Of EnumResult(Of ConnectResultEnum))
		Dim connectResult = Await ConnectAsync(serverAddress, silentMode)
		Select Case connectResult.Result
			Case ConnectResultEnum.Success
				Dim dtTimeout = Date.UtcNow.Add(timeout)
				Do Until ct.IsCancellationRequested
					Select Case ConnectionState
						Case ConnectionStateEnum.Disconnected
							'Timeout or named pipe error.
							Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.UnknownError)
						Case ConnectionStateEnum.Connected
							Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.TimeoutError)
						Case ConnectionStateEnum.Ready
							Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.Connected)
						Case Else
							Await Task.Delay(50)
					End Select
					' The deadline is checked only after a delay, so polling can run up to about
					' 50 ms past the timeout.
					If Date.UtcNow > dtTimeout Then
						Exit Do
					End If
				Loop
				' Both cancellation and reaching the deadline end here, carrying the messages and
				' exception from the first connect step.
				Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.TimeoutError) With
				 {
				  .FailMessage = connectResult.FailMessage,
				  .Exception = connectResult.Exception,
				  .ExceptionMessage = connectResult.ExceptionMessage
				 }
			Case Else
				Return connectResult
		End Select
	End Function

	Public Async Function UploadFileToStagingAreaAsync(ByVal sourceFile As String, ByVal name As String, ByVal transcodeFilename As String, ByVal progress As ProgressClass) _
	   As Task(Of BooleanResult)
		' Null name or transcodeFilename values are sent as empty query values.
		Dim url = ResolvedServerBasePath & $"/api/Media/UploadFileToStaging?sessionId={_Connection.ConnectionId}"
		url &= $"&filename={Uri.EscapeDataString(If(name, ""))}"
		url &= $"&transcodeFilename={Uri.EscapeDataString(If(transcodeFilename, ""))}"

		Dim readStream As ReadWriteProgressStream = Nothing
		Dim eventHandler As ReadWriteProgressStream.ReadProgressEventHandler = Nothing

		If progress IsNot Nothing Then
			eventHandler = AddressOf progress.AddFileProgress
		End If

		Try
			Using sourceStream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
				' Wrapping the read side makes ReadProgress fire as HttpClient pulls bytes during
				' the POST.
				readStream = New ReadWriteProgressStream(sourceStream, False, CInt(sourceStream.Length))
				If progress IsNot Nothing Then
					AddHandler readStream.ReadProgress, eventHandler
				End If

				' The send buffer size comes from a registry value and defaults to 1048576 bytes
				' (1 MiB) when that value is absent.
				Dim sendBufferSize As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, SharedSettings.SharedHkcuRegistryKeyBase, "ResClientSendStreamBufferSize", 1048576L)

				Using httpContent As New StreamContent(readStream, sendBufferSize),
				 httpResponseMessage = Await HttpController.GetCustomHttpClient(UploadTimeout).PostAsync(url, httpContent)

					' On success the body is expected to be a JSON BooleanResult from the server.
					' Otherwise the status code and reason phrase are formatted into a local
					' failure.
					If httpResponseMessage.IsSuccessStatusCode Then
						Dim responseString = Await httpResponseMessage.Content.ReadAsStringAsync()
						Return JsonConvert.DeserializeObject(Of BooleanResult)(responseString)
					Else
						Return New BooleanResult(False, String.Format(My.Resources.PlayoutStringResources.AnErrorOccurredUploadingFileHttp0Colon1Text, httpResponseMessage.StatusCode, httpResponseMessage.ReasonPhrase))
					End If
				End Using
			End Using

		Catch ex As Exception
			___BRDebug.AppendException2(ex)
			' The failure message holds only the exception type name and its HResult as eight hex
			' digits; the full exception goes to the debug log.
			Return New BooleanResult(False, $"({ex.GetType().Name}): 0x{ex.HResult:X8}")
		Finally
			If readStream IsNot Nothing Then
				readStream.Dispose()
				If progress IsNot Nothing Then
					RemoveHandler readStream.ReadProgress, eventHandler
				End If
			End If
		End Try
	End Function

End Class
End Namespace
