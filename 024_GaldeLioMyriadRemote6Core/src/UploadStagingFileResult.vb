''' <summary>
''' Provides status of the result of uploading a Media file to the server
''' </summary>
Public Class UploadStagingFileResult

    ''' <summary>
    ''' If true, the uploaded file has been saved on the server
    ''' </summary>
    Public Success As Boolean

End Class
