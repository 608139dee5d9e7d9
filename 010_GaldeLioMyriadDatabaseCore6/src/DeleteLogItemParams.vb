''' <summary>
''' Bundles the reference of a log item and a soft-delete choice, both set by the constructor, with
''' two further flags that start False and are set afterwards.
''' </summary>
Public Class DeleteLogItemParams

    Public Sub New(ByVal reference As Integer, ByVal softDelete As Boolean)
        Me.Reference = reference
        Me.SoftDelete = softDelete
    End Sub

    Public Property Reference As Integer

    Public Property SoftDelete As Boolean

    Public Property DeleteVoiceLinkMediaItem As Boolean

    Public Property ResetVoiceTrackPlaceHolder As Boolean

End Class
