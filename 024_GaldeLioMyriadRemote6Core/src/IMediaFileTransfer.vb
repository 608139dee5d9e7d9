' Describes a disposable file transfer that holds a session ID, a stream and its length, and a
' direction that data-contract serialization skips.
Imports System.Runtime.Serialization

Public Interface IMediaFileTransfer
    Inherits IDisposable

    Property SessionId As String

    Property FileStream As IO.Stream

    Property FileStreamLength As Long

    <IgnoreDataMember>
    ReadOnly Property Direction As TransferDirectionEnum
End Interface
