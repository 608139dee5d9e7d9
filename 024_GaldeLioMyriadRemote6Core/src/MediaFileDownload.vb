' Represents one outgoing file transfer, holding the stream sent to the client along with its
' length, session, file part and format, and reporting Download as its direction. Disposing closes
' the stream and raises Disposed once, and the file behind the stream is left in place.
Imports System.IO
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6

Public Class MediaFileDownload
    Implements IMediaFileTransfer

    Public Event Disposed(sender As Object, e As EventArgs)

    Public Property FileStreamLength As Long Implements IMediaFileTransfer.FileStreamLength

    Public Property SessionId As String Implements IMediaFileTransfer.SessionId

    Public Property FilePart As FilePartFlags

    Public Property Format As TransferFormatEnum

    ''' <summary>
    ''' The value is fixed, so it is left out of serialisation.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property Direction As TransferDirectionEnum Implements IMediaFileTransfer.Direction
        Get
            Return TransferDirectionEnum.Download
        End Get
    End Property

    Public Property FileStream As Stream Implements IMediaFileTransfer.FileStream

    ''' <summary>
    ''' Leaves FileStream unset, so the caller must assign it.
    ''' </summary>
    Public Sub New()
        ' Serialiser
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean) ' IDisposable
        If Not disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects).
                ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "Dispose", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\MediaFileDownload.vb", 46)

                ' downloads come from our local cache in all cases, so do not delete the file
                ' in fact, that's the whole point of this cache!
                If FileStream IsNot Nothing Then
                    ' FileStream must be a FileTransferProgressStream here, because any other
                    ' stream type fails the cast.
                    CType(FileStream, FileTransferProgressStream).Dispose()
                End If

                ' Raised only on the first managed dispose, because disposedValue blocks repeats.
                RaiseEvent Disposed(Me, EventArgs.Empty)

                ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "Dispose", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\FileTransfer\MediaFileDownload.vb", 52)
            End If

            ' dispose unmanaged state (unmanaged objects).
        End If

        ' Set on both paths, so a later Dispose(True) after Dispose(False) skips the event.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
