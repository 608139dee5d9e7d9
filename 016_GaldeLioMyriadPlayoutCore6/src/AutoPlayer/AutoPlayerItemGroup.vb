Namespace AutoPlayer

    ''' <summary>
    ''' A fixed-time item of the schedule and the items pinned after it, in play order (IndexInGroup).
    ''' </summary>
    Public Class AutoPlayerItemGroup

        Public Sub New(context As AutoPlayerContext)
            Me.Context = context
        End Sub

        Public ReadOnly Property Context As AutoPlayerContext

        ''' <summary>
        ''' The group's start as time into the week (from the week's first day at midnight).
        ''' </summary>
        Public Property StartTime As TimeSpan

        Public Property Items As New List(Of AutoPlayerItem)

        ''' <summary>
        ''' The sum of the items' durations.
        ''' </summary>
        Public ReadOnly Property Duration As TimeSpan
            Get
                Return Items.Aggregate(TimeSpan.Zero, Function(total, i) total + i.Duration)
            End Get
        End Property

    End Class

End Namespace
