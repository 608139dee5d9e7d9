Namespace Splits

    ''' <summary>
    ''' One split group or advert break loaded in a split player, and how far it has got. Status
    ''' values follow the media players' (MediaDeviceBase.StatusBaseEnum), so the two compare; every
    ''' state above Loaded counts as loaded.
    ''' </summary>
    Public Class SplitPlayerState

        Public Enum StatusEnum
            Closed = 0
            Loaded = 16
            Cued = 32
            Paused = 48
            Playing = 4096
        End Enum

        Public Property Status As StatusEnum
        Public Property SplitGroupId As Integer
        Public Property Reference As Integer
        ''' <summary>
        ''' The advert break's date, Date.MinValue for a split group.
        ''' </summary>
        Public Property BreakDateUtc As Date
        ''' <summary>
        ''' Set once playback has passed the item's extro point.
        ''' </summary>
        Public Property HasReachedExtro As Boolean

        Public Function HasSplitGroup(groupId As Integer, reference As Integer) As Boolean
            Return groupId <> 0 AndAlso SplitGroupId = groupId AndAlso Me.Reference = reference
        End Function

        Public Function HasAdvertBreak(breakDateUtc As Date) As Boolean
            Return breakDateUtc <> Date.MinValue AndAlso Me.BreakDateUtc = breakDateUtc
        End Function

    End Class

End Namespace
