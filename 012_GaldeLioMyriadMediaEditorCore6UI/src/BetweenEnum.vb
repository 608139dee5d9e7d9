Imports System.Runtime.CompilerServices

''' <summary>
''' Which end of a range counts as inside it when a time is tested against the range.
''' </summary>
<Flags>
Public Enum BetweenEnum
    MinInclusive = 1
    MaxInclusive = 2
End Enum

Public Module BetweenExtensions

    ''' <summary>
    ''' True when the time lies between min and max; each end is inside only when named in ends.
    ''' </summary>
    <Extension>
    Public Function IsBetween(value As TimeSpan, min As TimeSpan, max As TimeSpan, ends As BetweenEnum) As Boolean
        Dim aboveMin As Boolean = value > min OrElse ((ends And BetweenEnum.MinInclusive) <> 0 AndAlso value = min)
        Dim belowMax As Boolean = value < max OrElse ((ends And BetweenEnum.MaxInclusive) <> 0 AndAlso value = max)
        Return aboveMin AndAlso belowMax
    End Function

End Module
