''' <summary>
''' The name and summary of one parameter of a member, as read from an XML documentation file.
''' </summary>
<DebuggerDisplay("{Name}")> Public Class XmlParamInfo

    Public Property Name As String

    Public Property Summary As String

End Class
