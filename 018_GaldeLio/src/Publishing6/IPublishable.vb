Imports GaldeLio.Common6

Namespace Publishing6
''' <summary>
''' An item that a publisher can upload: it checks its own details before the upload and
''' releases what it made for it (temporary files) afterwards.
''' </summary>
Public Interface IPublishable
    Function Validate() As BooleanResult
    Sub Close()
End Interface
End Namespace
