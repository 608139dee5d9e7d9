''' <summary>
''' Provides the client a status for when creating a Media file preview on the server
''' </summary>
Public Class CreateMediaFilePreviewStatus

    ''' <summary>
    ''' If true, the uploaded file requires converting before the upload can proceed
    ''' </summary>
    Public Property RequiresConversion As Boolean

    ''' <summary>
    ''' The identifier under which the state is identified on the server
    ''' </summary>
    Public Property ConversionGuid As String

End Class
