''' <summary>
''' Provides status of the result of uploading a Media file to the server
''' </summary>
Public Class UploadMediaFileResult

    ''' <summary>
    ''' If true, the uploaded file has been converted and saved on the server and has been
    ''' added to its database
    ''' </summary>
    Public Success As Boolean

    ''' <summary>
    ''' The various types of files relating to the Media. See the MediaItemLevels enum for more information
    ''' </summary>
    Public MediaItemsLevel As MyriadMediaEngineCore6.MediaItemLevels

End Class
