' Wraps a FluentFTP asynchronous client so the program can download, upload, list and delete files
' on one host, returning the outcome as BooleanResult or ObjectResult values. EnsureConnectedAsync
' creates the client on the first operation, using the host URI and the stored credentials. The
' client is then reused, and reconnected when needed, until Dispose drops it. Each operation
' replaces the shared cancellation token source before connecting. The transfer overloads record
' either a ProgressItem or a ProgressClass and pass the class itself as the progress sink, so
' Report forwards percentages to whichever one was set.
Imports System.Net
Imports System.Threading
Imports FluentFTP
Imports FluentFTP.Client.BaseClient
Imports GaldeLio.Common6

Public Class FtpHelper
	Implements IProgress(Of FtpProgress)
	Implements IDisposable

	''' <summary>
	''' Progress targets. Each transfer entry point sets one of them and clears the other, so Report
	''' writes to a single sink.
	''' </summary>
	Private _progress As ProgressClass
	Private _progressItem As ProgressItem

	''' <summary>
	''' Must be an absolute URI, because EnsureConnectedAsync parses it with New Uri. Only its host
	''' and port are used.
	''' </summary>
	Private _Host As String
	Private _PassiveMode As Boolean
	Private _Username As String
	Private _Password As String

	''' <summary>
	''' Created on first use and kept across calls. Dispose sets it to Nothing.
	''' </summary>
	Private _FtpClient As AsyncFtpClient
	''' <summary>
	''' Replaced by every operation that passes its path checks, after the previous source is
	''' disposed.
	''' </summary>
	Private _Cts As CancellationTokenSource

	Public Sub New(host As String, passiveMode As Boolean)
		_Host = host
		_PassiveMode = passiveMode
	End Sub


	''' <summary>
	''' The credentials take effect only when username is not blank. Otherwise EnsureConnectedAsync
	''' builds a client without a NetworkCredential.
	''' </summary>
	Public Sub New(host As String, passiveMode As Boolean, username As String, password As String)
		Me.New(host, passiveMode)

		_Username = username
		_Password = password
	End Sub

	''' <summary>
	''' FluentFTP calls this during DownloadFile and UploadFile because the class passes Me as the
	''' progress argument. ProgressClass wins if both targets are set.
	''' </summary>
	Public Sub Report(value As FtpProgress) Implements IProgress(Of FtpProgress).Report
		If Not _progress Is Nothing Then
			_progress.CurrentActionProgress = value.Progress
		ElseIf Not _progressItem Is Nothing Then
			_progressItem.Progress = value.Progress
		End If

	End Sub

#Region "IDisposable Support"
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' The flag makes a second Dispose call do nothing.
		If Not Me.disposedValue Then
			If disposing Then
				' The client is disconnected and disposed and its reference dropped, so a later call
				' would create a new one.
				_FtpClient?.Dispose()
				_FtpClient = Nothing
				_Cts?.Dispose()
			End If

			Me.disposedValue = True
		End If
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

	Public Async Function DownloadFtpFileAsync(remotePath As String, localPath As String, progressItem As ProgressItem) As Task(Of BooleanResult)
		_progressItem = progressItem
		_progress = Nothing

		Return Await DownloadFileInternalAsync(remotePath, localPath)
	End Function

	Public Async Function DownloadFtpFileAsync(remotePath As String, localPath As String, progress As ProgressClass) As Task(Of BooleanResult)
		_progressItem = Nothing
		_progress = progress

		Return Await DownloadFileInternalAsync(remotePath, localPath)
	End Function

	Private Async Function DownloadFileInternalAsync(remotePath As String, localPath As String) As Task(Of BooleanResult)

		' Blank paths return here, before the token source or the client is touched.
		If String.IsNullOrWhiteSpace(remotePath) Then
			Return New BooleanResult(False, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
		End If

		If String.IsNullOrWhiteSpace(localPath) Then
			Return New BooleanResult(False, My.Resources.DatabaseResources.NoLocalPathSpecifiedText)
		End If

		_Cts?.Dispose()
		_Cts = New CancellationTokenSource()

		' Connection errors, including a host string that New Uri rejects, become a failed result
		' here instead of being thrown.
		Try
			Await EnsureConnectedAsync(_Cts)

		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try

		Dim status As FtpStatus

		' Any exception from the transfer is collapsed to Failed, so the returned message comes
		' from the server's last reply, not from the exception.
		Try
			' Download a file to the specified location. Overwrite the target file if it already exists
			status = Await _FtpClient.DownloadFile(localPath, remotePath, existsMode:=FtpLocalExists.Overwrite, verifyOptions:=FtpVerify.Retry, progress:=Me, token:=_Cts.Token)
		Catch
			status = FtpStatus.Failed
		End Try

		If status = FtpStatus.Success Then
			Return BooleanResult.TrueResult
		Else
			Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.ErrorValueValueText, _FtpClient.LastReply.Code, _FtpClient.LastReply.ErrorMessage))
		End If

	End Function


	Public Async Function UploadFileAsync(localFile As String, remoteFile As String, progressItem As ProgressItem) As Task(Of BooleanResult)

		_progressItem = progressItem
		_progress = Nothing

		Return Await UploadFileInternalAsync(localFile, remoteFile)
	End Function

	Public Async Function UploadFileAsync(localFile As String, remoteFile As String, progress As ProgressClass) As Task(Of BooleanResult)

		_progressItem = Nothing
		_progress = progress

		Return Await UploadFileInternalAsync(localFile, remoteFile)

	End Function

	Private Async Function UploadFileInternalAsync(localFile As String, remoteFile As String) As Task(Of BooleanResult)

		If String.IsNullOrWhiteSpace(remoteFile) Then
			Return New BooleanResult(False, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
		End If

		If String.IsNullOrWhiteSpace(localFile) Then
			Return New BooleanResult(False, My.Resources.DatabaseResources.NoLocalPathSpecifiedText)
		End If

		_Cts?.Dispose()
		_Cts = New CancellationTokenSource()

		' On the upload path, an exception from connecting is not caught and reaches the caller.
		Await EnsureConnectedAsync(_Cts)

		' Upload a file to the FTP Server
		Dim status As FtpStatus

		Try
			' Overwrite the target file if it already exists. Create remote directory if it does not exist
			status = Await _FtpClient.UploadFile(localFile, remoteFile, existsMode:=FtpRemoteExists.NoCheck, createRemoteDir:=True, verifyOptions:=FtpVerify.Retry, progress:=Me, token:=_Cts.Token)
		Catch
			status = FtpStatus.Failed
		End Try

		If status = FtpStatus.Success Then
			Return BooleanResult.TrueResult
		Else
			Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.ErrorValueValueText, _FtpClient.LastReply.Code, _FtpClient.LastReply.ErrorMessage))
		End If

	End Function

	Public Async Function GetListingAsync(path As String) As Task(Of ObjectResult(Of FtpListItem()))
		If String.IsNullOrWhiteSpace(path) Then
			Return New ObjectResult(Of FtpListItem())(Nothing, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
		End If


		_Cts?.Dispose()
		_Cts = New CancellationTokenSource()

		' As with upload, an exception from connecting propagates to the caller.
		Await EnsureConnectedAsync(_Cts)

		Dim listing As FtpListItem()

		Try
			' FtpListOption.Modify asks the server for each item's modification time.
			listing = Await _FtpClient.GetListing(path, options:=FtpListOption.Modify, token:=_Cts.Token)

			If Not listing Is Nothing Then
				For Each item As FtpListItem In listing
					' SpecifyKind keeps the clock value and only changes the label, so 10:00
					' Unspecified becomes 10:00 Utc. Later conversions then treat the value as
					' UTC, which matches the TimeConversion setting.
					If item.Created.Kind = DateTimeKind.Unspecified Then
						item.Created = DateTime.SpecifyKind(item.Created, DateTimeKind.Utc)
					End If

					If item.Modified.Kind = DateTimeKind.Unspecified Then
						item.Modified = DateTime.SpecifyKind(item.Modified, DateTimeKind.Utc)
					End If
				Next
			End If

			Return New ObjectResult(Of FtpListItem())(listing)
		Catch ex As Exception
			' The exception is dropped. The error text is built from the client's last reply code
			' and message.
			Return New ObjectResult(Of FtpListItem())(Nothing, String.Format(My.Resources.DatabaseResources.ErrorValueValueText, _FtpClient.LastReply.Code, _FtpClient.LastReply.ErrorMessage))
		End Try

	End Function

	Public Async Function DeleteFileAsync(remotePath As String) As Task(Of BooleanResult)
		If String.IsNullOrWhiteSpace(remotePath) Then
			Return New BooleanResult(False, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
		End If

		_Cts?.Dispose()
		_Cts = New CancellationTokenSource()

		' Connecting and deleting share one Try, so a failure in either becomes a result carrying
		' the exception.
		Try
			Await EnsureConnectedAsync(_Cts)
			Await _FtpClient.DeleteFile(remotePath, _Cts.Token)
			Return BooleanResult.TrueResult
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Private Async Function EnsureConnectedAsync(cts As CancellationTokenSource) As Task
		' Configuration happens only when the client is first built. Later calls only reconnect if
		' the client is not connected.
		If _FtpClient Is Nothing Then
			Dim u As Uri = New Uri(_Host)

			'basic authentication
			If String.IsNullOrWhiteSpace(_Username) Then
				_FtpClient = New AsyncFtpClient(u.Host, If(u.Port > 0, u.Port, 0), Nothing, Nothing)
			Else
				_FtpClient = New AsyncFtpClient(u.Host, New NetworkCredential(_Username, _Password), If(u.Port > 0, u.Port, 0), Nothing, Nothing)
			End If

			' Port 990 switches the client to implicit TLS, where encryption starts as soon as the
			' connection opens.
			If u.Port = 990 Then
				_FtpClient.Config.EncryptionMode = FtpEncryptionMode.Implicit
			End If

			' The constructor's passive flag picks PASVEX for passive transfers and AutoActive for
			' active ones.
			If _PassiveMode Then
				_FtpClient.Config.DataConnectionType = FtpDataConnectionType.PASVEX
			Else
				_FtpClient.Config.DataConnectionType = FtpDataConnectionType.AutoActive
			End If

			' Server timestamps are treated as UTC, which the listing code also assumes when it
			' labels dates.
			_FtpClient.Config.TimeConversion = FtpDate.UTC
			_FtpClient.Config.ValidateAnyCertificate = False
		End If

		' A client that has been disconnected is reconnected here with the operation's token, so
		' callers never connect explicitly.
		If Not _FtpClient.IsConnected Then
			Await _FtpClient.Connect(cts.Token)

		End If
	End Function

End Class
