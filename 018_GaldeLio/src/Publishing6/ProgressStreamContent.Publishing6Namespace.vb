' Builds an HTTP request body that streams a file from disk in fixed-size chunks and reports
' upload percentage to an optional ProgressClass as each chunk is read. The HTTP stack calls
' TryComputeLength to fill in Content-Length and SerializeToStreamAsync to write the body. Each
' call opens the file separately, so the file should not change between them.
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports GaldeLio.Common6


Namespace Publishing6

    Public Class ProgressStreamContent
        Inherits HttpContent
        Dim _filePath As String
        Dim _bufferSize As Integer
        Dim _progress As ProgressClass
        Dim _description As String = ""

#Region "Constructors"

        Public Sub New(filePath As String, progress As ProgressClass, description As String)
            ' Defaults to 4096-byte chunks.
            Me.New(filePath, progress, 4096, description)
        End Sub

        Public Sub New(filePath As String, progress As ProgressClass, bufferSize As Integer, description As String)
            ' Only the path is checked, and progress may be Nothing. With a bufferSize of 0 the
            ' buffer is empty, so the first Read returns 0 and nothing is written.
            If (String.IsNullOrWhiteSpace(filePath)) Then
                Throw New ArgumentNullException("content")
            End If
            _filePath = filePath
            _progress = progress
            _bufferSize = bufferSize
            _description = description
        End Sub
#End Region

        Protected Overrides Function SerializeToStreamAsync(stream As Stream, context As TransportContext) As Task

            ' Runs the blocking copy on the thread pool, and the returned task completes once the
            ' whole file has been written or the copy fails.
            Return Task.Run(
                Sub()
                    Dim dt As DebugMode = ___BRDebug.DebugMode
                    Dim dbgArgs As String = String.Format("({0})", _description)
                    ___BRDebug.EnterMethod(dt, dbgArgs)
                    Try
                        Try
                            Using fileStream As New FileStream(_filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                                ' The upper bound is bufferSize - 1, so the array holds exactly
                                ' bufferSize bytes.
                                Dim buffer = New Byte(_bufferSize - 1) {}
                                Dim fSize = fileStream.Length

                                Dim totalRead = 0L
                                If (_progress IsNot Nothing) Then
                                    _progress.CurrentActionCaption = String.Format("Uploading {0}...", _description)
                                    _progress.CurrentActionProgress = 0
                                End If

                                Do
                                    Dim read = fileStream.Read(buffer, 0, buffer.Length)
                                    If read <= 0 Then Exit Do
                                    totalRead += read
                                    If (_progress IsNot Nothing) Then
                                        ' Progress is set before the chunk is written, so it can
                                        ' reach 100 just before the last write. For a 10000-byte
                                        ' file, the first 4096 bytes give 40.96. An empty file
                                        ' exits before this division.
                                        _progress.CurrentActionProgress = totalRead / fSize * 100
                                    End If
                                    stream.Write(buffer, 0, read)
                                Loop
                            End Using

                        Catch ex As Exception
                            ___BRDebug.AppendException2(ex)
                            ' Keeps the original error as the inner exception, and the Finally
                            ' block still logs the method exit.
                            Throw New Exception($"Failed to upload '{_description}'", ex)
                        End Try
                    Finally
                        ___BRDebug.ExitMethod()
                    End Try
                End Sub)

        End Function

        Protected Overrides Function TryComputeLength(ByRef length As Long) As Boolean
            Dim success As Boolean = False
            ' Any failure to open the file returns False, which leaves the content length unknown.
            Try
                Using fileStream As New FileStream(_filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                    length = fileStream.Length
                End Using
                success = True
            Catch ex As Exception
            End Try
            Return success
        End Function


    End Class
End Namespace
