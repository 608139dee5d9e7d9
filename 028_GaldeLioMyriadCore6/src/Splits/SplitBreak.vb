' Describes one split break: its UTC start time and its shortest, longest and priority lengths.
' Each constructor first runs the parameterless one, which sets all three lengths to -1 second to
' mean not set. The duration constructor then overwrites all three with the same value.
Namespace Splits

    Public Class SplitBreak
        Sub New()
            ShortestLength = TimeSpan.FromSeconds(-1)
            LongestLength = TimeSpan.FromSeconds(-1)
            PriorityLength = TimeSpan.FromSeconds(-1)
        End Sub

        Public Sub New(ByVal d As DateTime)
            MyClass.New()
            BreakDateTimeUtc = d
        End Sub

        Public Sub New(ByVal d As DateTime, ByVal breakDuration As TimeSpan)
            MyClass.New()
            BreakDateTimeUtc = d
            ShortestLength = breakDuration
            LongestLength = breakDuration
            PriorityLength = breakDuration
        End Sub

        ''' <summary>
        ''' The break's id, which split items of the log carry as their SplitSequence.
        ''' </summary>
        Property SplitId As Integer
        Property BreakDateTimeUtc As DateTime
        Property ShortestLength As TimeSpan
        Property LongestLength As TimeSpan
        Property PriorityLength As TimeSpan

        Public ReadOnly Property EffectiveLength As TimeSpan
            Get
                ' The priority length wins when it is set (zero or more). Otherwise the longest
                ' length is used, and that may itself still be -1 s.
                Return If(PriorityLength >= TimeSpan.Zero, PriorityLength, LongestLength)
            End Get
        End Property

    End Class

End Namespace
