''' <summary>
''' A named clock whose Items list starts as Nothing until assigned, each item held as raw Xml text.
''' </summary>
<DebuggerDisplay("{Name}")>
Public Class PlayItLiveClock
    Public Property GUID As String
    Public Property Name As String
    Public Property Color As String
    Public Property IsDefault As Boolean
    Public Property Items As List(Of PlayItLiveClockItem)
End Class

Public Class PlayItLiveClockItem
    Public Property Xml As String
End Class
