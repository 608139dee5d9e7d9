''' <summary>
''' Binds together the file path, Media ID and streams for uploading a file to the server
''' </summary>
Public Class MediaFileUpload
    Implements IMediaFileTransfer, IDisposable

#Region " Events "

    Public Event Disposed(sender As Object, e As EventArgs)

#End Region

#Region " Properties "

    ''' <summary>
    ''' Identifier of which slot the file is going to be stored in
    ''' </summary>
    Public Property MediaId As Integer

    ''' <summary>
    ''' The format of the file that is going to be uploaded
    ''' </summary>
    Public Property FileFormat As TransferFileFormatEnum

    ''' <summary>
    ''' The length of the data to be uploaded
    ''' </summary>
    Public Property FileStreamLength As Int64 Implements IMediaFileTransfer.FileStreamLength

    ''' <summary>
    ''' Guid that will identify all the related transfers when accessing the server
    ''' </summary>
    Public Property SessionId As String Implements IMediaFileTransfer.SessionId

    ''' <summary>
    ''' The Transfer direction
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property Direction As TransferDirectionEnum Implements IMediaFileTransfer.Direction
        Get
            Return TransferDirectionEnum.Upload
        End Get
    End Property

    ''' <summary>
    ''' The stream hold the data to be uploaded
    ''' </summary>
    Public Property FileStream As System.IO.Stream Implements IMediaFileTransfer.FileStream

#End Region

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="sourceFile">A fully-qualified path to a local file</param>
    Public Sub New(sourceFile As String)
        ' The wrapper opens the file read-only and reports progress as it is read. This object
        ' owns the wrapper and disposes it in Dispose.
        Me.FileStream = New FileTransferProgressStream(sourceFile)
        ' The length is captured once here, so later changes to the file's size are not reflected.
        Me.FileStreamLength = Me.FileStream.Length
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.FileStream IsNot Nothing Then Me.FileStream.Dispose()

                ' This is raised only on the first Dispose call, after the stream is released.
                ' Repeat calls raise nothing.
                RaiseEvent Disposed(Me, EventArgs.Empty)
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

End Class
