' Identifies a smart info provider by a reference string and a long caption.
Namespace SmartInfo
    Public Interface ISmartInfoProviderBase
        ReadOnly Property ProviderReference As String
        ReadOnly Property ProviderLongCaption As String
    End Interface
End Namespace
