''' <summary>
''' Provides the client a status for when uploading a Media file to the server
''' </summary>
Public Class PrepareMediaFileStatus

    ''' <summary>
    ''' If true, the uploaded file requires converting before the upload can proceed
    ''' </summary>
    Public Property RequiresConversion As Boolean

    ''' <summary>
    ''' The identifier under which the state is identified on the server
    ''' </summary>
    Public Property RequestGuid As String

End Class
