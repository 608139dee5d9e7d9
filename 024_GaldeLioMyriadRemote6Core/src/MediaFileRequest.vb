' Carries a request for a media item's file part in a given format, along with its session and
' request ids.
Imports GaldeLio.MyriadCore6

Public Class MediaFileRequest

    Public Property MediaId As Integer

    Public Property FilePart As FilePartFlags

    Public Property Format As TransferFormatEnum

    Public Property SessionId As String

    Public Property RequestGuid As String

End Class
