' Supplies an HTTP request body that is read from a file on disk and reports upload percentage to
' an optional progress object as each buffer is written. TryComputeLength opens the file once to
' report its size, and SerializeToStreamAsync reopens it on a background task and copies it in
' fixed-size chunks to the outgoing stream. Both methods open the file independently, so the path
' is only stored at construction and not checked until one of them runs. Copy failures are logged,
' then rethrown wrapped with the description.
Imports System.IO
Imports System.Net.Http
Imports System.Net
Namespace Publishing6
Public Class ProgressStreamContent
    Inherits HttpContent

    ''' <summary>
    ''' Uses a default chunk size of 4096 bytes.
    ''' </summary>
    Sub New(filePath As String, progress As GaldeLio.Common6.ProgressClass, description As String)
        Me.New(filePath, progress, 4096, description)
    End Sub

    Sub New(filePath As String, progress As GaldeLio.Common6.ProgressClass, bufferSize As Integer, description As String)
        ' Null, empty or whitespace paths are rejected here; a missing file only fails later when
        ' the file is opened.
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException("content")
        _filePath = filePath
        _progress = progress
        _bufferSize = bufferSize
        _description = description

    End Sub

    Protected Overrides Function SerializeToStreamAsync(stream As Stream, context As TransportContext) As Task
        Return Task.Run(Sub()
                            EnterMethod(___BRDebug.DebugMode, $"({_description})")
                            Try
                                Try
                                    ' FileShare.ReadWrite lets the file be read even while another
                                    ' handle still has it open for writing.
                                    Using file As New FileStream(_filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                                        Dim buffer As Byte() = New Byte(_bufferSize - 1) {}
                                        ' The total is taken once at open; an empty file exits the
                                        ' loop on the first read, so the division below never sees
                                        ' a zero total.
                                        Dim currentTotalBytes As Long = file.Length
                                        Dim pausableTotalBytes As Long = 0
                                        If Not _progress Is Nothing Then
                                            _progress.CurrentActionCaption = $"Uploading {_description}..."
                                            _progress.CurrentActionProgress = 0
                                        End If
                                        While True ' We will break out of while loop if file has been exhausted of data.
                                            Dim bytesRead As Integer = file.Read(buffer, 0, buffer.Length)
                                            If bytesRead <= 0 Then Exit While
                                            pausableTotalBytes += bytesRead
                                            If Not _progress Is Nothing Then
                                                ' The quotient is a Double, e.g. a 10000-byte file
                                                ' read in 4096-byte chunks reports 40.96, 81.92,
                                                ' then 100.
                                                _progress.CurrentActionProgress = (pausableTotalBytes / currentTotalBytes) * 100
                                            End If
                                            stream.Write(buffer, 0, bytesRead)
                                        End While
                                    End Using
                                Catch ex As Exception
                                    ' The exception is logged before being wrapped, so the
                                    ' original error is recorded even if the caller only sees the
                                    ' wrapper.
                                    AppendException2(ex)
                                    Throw New Exception($"Failed to upload '{_description}'", ex)
                                End Try
                            Finally
                                ' Sits in Finally so it always pairs with the EnterMethod call,
                                ' even when the copy throws.
                                ExitMethod()
                            End Try
                        End Sub)
    End Function

    ''' <summary>
    ''' Returns False on any exception, such as a missing or locked file, leaving the content length
    ''' unknown to the caller.
    ''' </summary>
    Protected Overrides Function TryComputeLength(ByRef length As Long) As Boolean
        Dim success As Boolean = False
        Try
            Using file As New FileStream(_filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                length = file.Length
            End Using
            success = True
        Catch ex As Exception
        End Try
        Return success
    End Function


    Private ReadOnly _progress As GaldeLio.Common6.ProgressClass
    Private ReadOnly _bufferSize As Integer
    Private ReadOnly _description As String = ""
    Private ReadOnly _filePath As String

End Class
End Namespace
