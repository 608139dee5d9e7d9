' Uploads local files to Dropbox, downloads Dropbox files to disk and lists the files in a Dropbox
' folder, while reporting transfer progress through its own IProgress implementation. Each public
' transfer method picks one progress target, then calls a private worker that checks its paths,
' replaces the shared cancellation source and connects lazily through CheckConnectionAsync. The
' worker wraps the file stream in a ReadWriteProgressStream whose progress events are routed into
' Report. Because the progress targets, cancellation source and client are instance fields, each
' call overwrites what the previous call set.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports Dropbox.Api
Imports Dropbox.Api.Files

Public Class LogFilesDropboxHelper
    Implements IProgress(Of Double)
    Implements IDisposable

    ''' <summary>
    ''' Only one of _Progress and _ProgressItem is set at a time; each public transfer overload
    ''' assigns one and clears the other before the work starts.
    ''' </summary>
    Private _Progress As ProgressClass
    Private _ProgressItem As ProgressItem

    ''' <summary>
    ''' Created on first use by CheckConnectionAsync and reused by every later call until Dispose.
    ''' </summary>
    Private _DropboxClient As DropboxClient
    Private _DropboxSettings As IDropboxSettings
    ''' <summary>
    ''' Each upload, download or listing disposes the previous source and creates a fresh one, so a
    ''' token only applies to the operation that created it.
    ''' </summary>
    Private _Cts As CancellationTokenSource  ' Used for cancellation

    Sub New(settings As IDropboxSettings)
        _DropboxSettings = settings
    End Sub

    ''' <summary>
    ''' Clamps the percentage to 0..100 before storing it. _Progress wins when both are set, and the
    ''' value is dropped when neither is set.
    ''' </summary>
    Public Sub Report(value As Double) Implements IProgress(Of Double).Report
        If _Progress IsNot Nothing Then
            _Progress.CurrentActionProgress = ToRange(value, 0, 100)
        Else
            If _ProgressItem IsNot Nothing Then
                _ProgressItem.Progress = ToRange(value, 0, 100)
            End If
        End If
    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' Managed objects are released only on the first call with disposing True; later calls do
    ''' nothing beyond setting the flag again.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _DropboxClient?.Dispose()
                _Cts?.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "Local files"
    ''' <summary>
    ''' Routes progress to a ProgressClass; the ProgressItem overload further down shares the same
    ''' worker.
    ''' </summary>
    Public Async Function UploadFileAsync(localFile As String, remoteFile As String, progress As ProgressClass) As Task(Of BooleanResult)
        _ProgressItem = Nothing
        _Progress = progress
        Return Await UploadFileInternalAsync(localFile, remoteFile)
    End Function

    ''' <summary>
    ''' Returns a failed result rather than throwing for blank paths, connection failure or any
    ''' upload exception. Files above the size threshold go through an upload session in chunks;
    ''' smaller ones are sent in a single request.
    ''' </summary>
    Private Async Function UploadFileInternalAsync(localFile As String, remoteFile As String) As Task(Of BooleanResult)
        If String.IsNullOrWhiteSpace(remoteFile) Then
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
        End If

        If String.IsNullOrWhiteSpace(localFile) Then
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoLocalPathSpecifiedText)
        End If

        _Cts?.Dispose()
        _Cts = New CancellationTokenSource

        Try
            ' Any connection failure, including a failed user check, turns into a plain false
            ' result with no message.
            Await EnsureConnectedAsync(_Cts)
        Catch ex As Exception
            Return BooleanResult.FalseResult
        End Try

        Dim readWriteStream As ReadWriteProgressStream = Nothing
        ' Kept in a variable so the Finally block can detach exactly the same delegate it
        ' attached.
        Dim progressHandler = Sub(sender As Object, args As ProgressChangedEventArgs) Report(args.ProgressPercentage)

        Try
            Try
                Dim fileInfo = New IO.FileInfo(localFile)

                ' The threshold is 150 MiB, i.e. 157,286,400 bytes; a file of exactly that size
                ' still takes the single-request path.
                If fileInfo.Length > 150 * 1024 * 1024 Then
                    Dim commitInfo = New CommitInfo(remoteFile, WriteMode.Overwrite.Instance, False, fileInfo.LastWriteTimeUtc, True, Nothing, False)
                    ' The chunk size is 4 MiB (4,194,304 bytes), and the buffer is reused for
                    ' every chunk.
                    Dim progres As Integer = 4 * 1024 * 1024
                    Dim buffer = New Byte(progres - 1) {}
                    Dim numBytes As Integer
                    Dim chunkCount As Integer
                    Dim sessionId As String = ""
                    Await _DropboxClient.Files.UploadSessionStartAsync(False, Nothing, Nothing, Nothing)
                    Dim lastOffset As UploadSessionCursor = Nothing
                    Dim uploadResult As FileMetadata = Nothing
                    Dim sessionResult As BooleanResult

                    Using fileStream = fileInfo.OpenRead

                        ' The progress total is capped at Integer.MaxValue so that CInt cannot
                        ' overflow on very large files.
                        readWriteStream = New ReadWriteProgressStream(fileStream, False, CInt(Math.Min(fileInfo.Length, CLng(Integer.MaxValue))))
                        AddHandler readWriteStream.ReadProgress, progressHandler

                        numBytes = readWriteStream.Read(buffer, 0, buffer.Length)
                        Do While numBytes > 0
                            _Cts.Token.ThrowIfCancellationRequested()

                            Using chunkStream = New IO.MemoryStream(buffer, 0, numBytes)
                                ' The first chunk opens the session and supplies the session id
                                ' that every later cursor needs.
                                If chunkCount = 0 Then
                                    Dim result = Await _DropboxClient.Files.UploadSessionStartAsync(False, Nothing, Nothing, chunkStream)
                                    sessionId = result.SessionId
                                    chunkCount += 1
                                Else
                                    ' The cursor offset is the file position minus the bytes just
                                    ' read, i.e. the start of this chunk. For a 160 MiB file,
                                    ' chunk 1 starts the session and chunks 2 to 39 are appended.
                                    ' Chunk 40 ends at the file length, so it finishes the session
                                    ' at offset 156 MiB = 163,577,856 bytes.
                                    lastOffset = New UploadSessionCursor(sessionId, CULng(fileStream.Position - numBytes))

                                    ' The chunk that reaches the end of the file is sent with the
                                    ' finish call, which also commits the file with overwrite mode
                                    ' and the local last-write time.
                                    If fileStream.Position >= fileStream.Length Then
                                        ' We are done uploading
                                        Dim finishArg = New UploadSessionFinishArg(lastOffset, commitInfo, Nothing)
                                        Dim result = Await _DropboxClient.Files.UploadSessionFinishAsync(finishArg, chunkStream)
                                        uploadResult = result
                                        Exit Do
                                    Else
                                        Dim appendArg = New UploadSessionAppendArg(lastOffset, False, Nothing)
                                        Await _DropboxClient.Files.UploadSessionAppendV2Async(appendArg, chunkStream)
                                        chunkCount += 1
                                    End If
                                End If
                            End Using

                            _Cts.Token.ThrowIfCancellationRequested()

                            numBytes = readWriteStream.Read(buffer, 0, buffer.Length)
                        Loop
                    End Using

                    If uploadResult?.AsFile IsNot Nothing Then
                        sessionResult = BooleanResult.TrueResult()
                    Else
                        sessionResult = BooleanResult.FalseResult()
                    End If
                Else
                    ' Overwrites any existing remote file and carries the local last-write time as
                    ' the client-modified value.
                    Dim uploadArgs = New UploadArg(remoteFile, WriteMode.Overwrite.Instance, False, fileInfo.LastWriteTimeUtc, True, Nothing, False, Nothing)
                    Using fileStream = fileInfo.OpenRead
                        ' CInt is within range here because this branch only handles files up to
                        ' 150 MiB.
                        readWriteStream = New ReadWriteProgressStream(fileStream, False, CInt(fileInfo.Length))
                        AddHandler readWriteStream.ReadProgress, progressHandler
                        Await _DropboxClient.Files.UploadAsync(uploadArgs, readWriteStream)
                    End Using
                End If

                Return BooleanResult.TrueResult()
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)

                Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.ErrorUploadingValueToDropboxValueErrorText, remoteFile, _DropboxSettings.AccountEmail, ex.Message))
            End Try
        Finally
            ' Detaching before disposal stops the wrapper from calling Report once the transfer is
            ' over.
            If readWriteStream IsNot Nothing Then
                RemoveHandler readWriteStream.ReadProgress, progressHandler
                readWriteStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Collects only file entries, not folders, and follows the listing cursor while the server
    ''' reports more pages. Errors come back inside the ObjectResult rather than being thrown.
    ''' </summary>
    Public Async Function GetListingAsync(path As String) As Task(Of ObjectResult(Of List(Of Metadata)))
        ___BRDebug.EnterMethod2(DebugMode.Dropbox, "")

        If String.IsNullOrWhiteSpace(path) Then
            ___BRDebug.ExitMethod2(DebugMode.Dropbox, "No remote path specified.")
            Return New ObjectResult(Of List(Of Metadata))(Nothing, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
        End If

        _Cts?.Dispose()
        _Cts = New CancellationTokenSource

        Try
            Await EnsureConnectedAsync(_Cts)
        Catch ex As Exception
            ' Unlike the upload path, a connection failure here keeps the exception in the result.
            Return New ObjectResult(Of List(Of Metadata))(ex)
        End Try

        Dim fileList As New List(Of Metadata)

        Try
            ' Builds a non-recursive listing request for the given path.
            Dim listFolderarg = New ListFolderArg(path, False, False, False, False, True, Nothing, Nothing, Nothing, False)

            Dim result = Await _DropboxClient.Files.ListFolderAsync(listFolderarg)
            If HasItems(result.Entries) Then
                fileList.AddRange(result.Entries.Where(Function(it) it.IsFile))

                While result.HasMore
                    Dim listFolderContinuearg = New ListFolderContinueArg(result.Cursor)
                    result = Await _DropboxClient.Files.ListFolderContinueAsync(listFolderContinuearg)
                    If HasItems(result.Entries) Then
                        fileList.AddRange(result.Entries.Where(Function(it) it.IsFile))
                    End If
                End While
            End If

            Return New ObjectResult(Of List(Of Metadata))(fileList)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)

            Return New ObjectResult(Of List(Of Metadata))(Nothing, String.Format(My.Resources.DatabaseResources.ErrorReadingFileListFromDropboxValueValueText, _DropboxSettings.AccountEmail, ex.Message))
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Dropbox, "")
        End Try
    End Function

    ''' <summary>
    ''' Always performs the full connection check, including the user check.
    ''' </summary>
    Private Async Function EnsureConnectedAsync(cts As CancellationTokenSource) As Task
        Await CheckConnectionAsync(True)
    End Function

    ''' <summary>
    ''' Builds the client once, with a 30-second HTTP timeout and the stored access and refresh
    ''' tokens. With checkUser True, it sends a query string to the user-check endpoint. It throws
    ''' when the echoed result differs, so callers learn that the account does not respond as
    ''' expected.
    ''' </summary>
    Public Async Function CheckConnectionAsync(checkUser As Boolean) As Task
        If _DropboxClient Is Nothing Then

            Dim clientConfig = New DropboxClientConfig
            clientConfig.HttpClient = HttpController.GetCustomHttpClient(TimeSpan.FromSeconds(30))

            _DropboxClient = New DropboxClient(
                _DropboxSettings.AccessToken,
                _DropboxSettings.RefreshToken,
                "DROPBOX_APP_KEY", "DROPBOX_APP_SECRET",
                clientConfig)

        End If


        If checkUser Then
            Dim result = Await _DropboxClient.Check.UserAsync("zx")
            If result.Result <> "zx" Then
                Throw New Exception(String.Format(My.Resources.DatabaseResources.UserQueryToDropboxValueDidNotRespondInExpectedWayText, _DropboxSettings.AccountEmail))
            End If
        End If
    End Function

    ''' <summary>
    ''' Skips the user check but still creates the client if needed. It writes the account email and
    ''' display name into the settings object passed in, which need not be the one given to the
    ''' constructor.
    ''' </summary>
    Public Async Function GetAccountInfoAsync(settings As IDropboxSettings) As Task
        Await CheckConnectionAsync(False)

        Dim account = Await _DropboxClient.Users.GetCurrentAccountAsync
        settings.AccountEmail = account.Email
        settings.AccountName = account.Name.DisplayName
    End Function
#End Region

    ''' <summary>
    ''' Routes download progress to a ProgressItem; the next overload does the same for a
    ''' ProgressClass.
    ''' </summary>
    Public Async Function DownloadFileAsync(remotePath As String, localPath As String, progressItem As ProgressItem) As Task(Of BooleanResult)
        _ProgressItem = progressItem
        _Progress = Nothing
        Return Await DownloadFileInternalAsync(remotePath, localPath)
    End Function

    Public Async Function DownloadFileAsync(remotePath As String, localPath As String, progress As ProgressClass) As Task(Of BooleanResult)
        _ProgressItem = Nothing
        _Progress = progress
        Return Await DownloadFileInternalAsync(remotePath, localPath)
    End Function

    ''' <summary>
    ''' Streams the remote content straight into the local file and reports progress from bytes
    ''' written. Failures come back as a false result carrying the remote path, account email and
    ''' error message.
    ''' </summary>
    Private Async Function DownloadFileInternalAsync(remotePath As String, localPath As String) As Task(Of BooleanResult)
        If String.IsNullOrWhiteSpace(remotePath) Then
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoRemotePathSpecifiedText)
        End If

        If String.IsNullOrWhiteSpace(localPath) Then
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoLocalPathSpecifiedText)
        End If

        _Cts?.Dispose()
        _Cts = New CancellationTokenSource

        Try
            Await EnsureConnectedAsync(_Cts)
        Catch ex As Exception
            ' A connection failure keeps the exception in the result instead of returning a bare
            ' false.
            Return New BooleanResult(ex)
        End Try

        Dim readWriteStream As ReadWriteProgressStream = Nothing
        Dim progressHandler = Sub(sender As Object, args As ProgressChangedEventArgs) Report(args.ProgressPercentage)

        Try
            Try
                Using response = Await _DropboxClient.Files.DownloadAsync(remotePath, Nothing)
                    Using dboxStream = Await response.GetContentAsStreamAsync
                        ' FileMode.Create replaces any existing local file, and FileShare.None
                        ' blocks other readers until the copy finishes.
                        Using fileStream = New IO.FileStream(localPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)

                            ' The remote size from the response metadata is the progress total,
                            ' capped at Integer.MaxValue so the conversion to Integer cannot
                            ' overflow.
                            readWriteStream = New ReadWriteProgressStream(fileStream, True, CInt(Math.Min(response.Response.Size, CULng(Integer.MaxValue))))
                            AddHandler readWriteStream.WriteProgress, progressHandler

                            Await dboxStream.CopyToAsync(readWriteStream)
                        End Using
                    End Using
                End Using

                Return BooleanResult.TrueResult()
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)

                Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.ErrorDownloadingValueFromDropboxValueErrorText, remotePath, _DropboxSettings.AccountEmail, ex.Message))
            End Try
        Finally
            If readWriteStream IsNot Nothing Then
                RemoveHandler readWriteStream.WriteProgress, progressHandler
                readWriteStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same upload path as the ProgressClass overload, but progress goes to the ProgressItem.
    ''' </summary>
    Public Async Function UploadFileAsync(localFile As String, remoteFile As String, progressItem As ProgressItem) As Task(Of BooleanResult)
        _ProgressItem = progressItem
        _Progress = Nothing
        Return Await UploadFileInternalAsync(localFile, remoteFile)
    End Function
End Class
