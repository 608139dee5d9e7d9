' Represents one incoming file transfer registered to the uploading session, holding the stream,
' its length and the names of the staged and transcoded files, with Upload as its direction. The
' file-path constructor opens the stream and records its length at once. Disposing closes the
' stream and raises Disposed once, leaving the files themselves untouched.
Imports System.IO
Imports System.Runtime.Serialization

Public Class StagingFileUpload
    Implements IMediaFileTransfer

    ' Note that StagingFileUpload remains registered with the SessionId which uploaded the file.
    ' It is not registered to the Media ID being imported

    Public Event Disposed(sender As Object, e As EventArgs)

    Public Property Filename As String

    Public Property TranscodeFilename As String

    Public Property FileStreamLength As Long Implements IMediaFileTransfer.FileStreamLength

    Public Property SessionId As String Implements IMediaFileTransfer.SessionId

    ''' <summary>
    ''' The value is fixed, so it is kept out of serialisation.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property Direction As TransferDirectionEnum Implements IMediaFileTransfer.Direction
        Get
            Return TransferDirectionEnum.Upload
        End Get
    End Property

    Public Property FileStream As Stream Implements IMediaFileTransfer.FileStream

    ''' <summary>
    ''' Leaves FileStream as Nothing and FileStreamLength as zero.
    ''' </summary>
    Public Sub New()
        ' Serialiser
    End Sub

    Public Sub New(sourceFile As String)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "", ".ctor", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\StagingFileUpload.vb", 38)
        FileStream = New FileTransferProgressStream(sourceFile)
        ' The length is taken before any reading, so it is known up front.
        FileStreamLength = FileStream.Length
        ___BRDebug.ExitMethod2(DebugMode.Standard, "", ".ctor", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\StagingFileUpload.vb", 44)
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean) ' IDisposable
        If Not disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects).
                ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "Dispose", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\StagingFileUpload.vb", 55)
                If FileStream IsNot Nothing Then
                    ' Unlike the download class, this disposes any stream type without a cast.
                    FileStream.Dispose()
                End If

                RaiseEvent Disposed(Me, EventArgs.Empty)
                ___BRDebug.ExitMethod2(DebugMode.Standard, "", "Dispose", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\StagingFileUpload.vb", 59)
            End If

            ' dispose unmanaged state (unmanaged objects).
        End If

        ' Set on both paths, so Disposed can fire at most once.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
