''' <summary>
''' Pairs a ProgressClass with why it was reported; the aliases reuse values 0 to 2, StatusChanged
''' becomes 3, and the private constructor makes callers supply both.
''' </summary>
Public Class ProgressReason
    Enum ReasonEnum
        Progress
        Started
        Finished
        ' Names callers use for the reasons above
        ProgressUpdated = Progress
        Begin = Started
        Finish = Finished
        Completed = Finished
        StatusChanged
    End Enum
    Public Property Reason As ReasonEnum = ReasonEnum.Progress
    Public Property Progress As ProgressClass
    Private Sub New()

    End Sub
    Public Sub New(progress As ProgressClass, reason As ReasonEnum)
        Me.Reason = reason
        Me.Progress = progress
    End Sub
End Class
