' Describes one changed schedule element: its reference, name, last modification time in UTC,
' status flags, GUID and default marker, with IsDeleted reading the Deleted bit from the flags.
Imports GaldeLio.MyriadCore6

Namespace Schedule

    Public Class ScheduleItemsModifiedSinceResult

        Public Property ElementReference() As Integer

        ''' <summary>
        ''' The element's name, where the source gives one.
        ''' </summary>
        Public Property ElementName As String

        Public Property LastModifiedUtc As Date

        Public Property ItemStatus As ItemStatusFlags

        Public Property Guid As Guid

        Public Property IsDefault As Boolean

        Public Function IsDeleted() As Boolean

            ' True whenever the Deleted bit is set, whatever other status bits accompany it.
            Return (ItemStatus And ItemStatusFlags.Deleted) = ItemStatusFlags.Deleted

        End Function

    End Class

End Namespace
