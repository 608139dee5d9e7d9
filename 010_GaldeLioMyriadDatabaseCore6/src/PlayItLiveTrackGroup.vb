''' <summary>
''' Describes a named track group as settable properties. Its member GUID list starts empty rather
''' than Nothing, and the debugger labels each group by its name.
''' </summary>
<DebuggerDisplay("{Name}")>
Public Class PlayItLiveTrackGroup
    Public Property GUID As String
    Public Property Invert As Boolean
    Public Property SerialisationVersion As Integer
    Public Property Name As String
    Public Property Hidden As Boolean
    Public Property IconKey As String
    Public Property Priority As Integer
    Public Property Color As String
    Public Property Type As TypeEnum
    Public Property MemberGuids As New List(Of String)

    Public Enum TypeEnum
        Unknown
        Listed
        Filtered
        Grouped
    End Enum
End Class
