''' <summary>
''' Plain container for one loop's start and end times, iteration limit, reference and current
''' iteration.
''' </summary>
Public Class LoopItem
    Public StartTime As TimeSpan
    Public EndTime As TimeSpan
    Public MaxLoops As Integer
    Public Reference As Integer
    Public CurrentIteration As Integer
End Class
