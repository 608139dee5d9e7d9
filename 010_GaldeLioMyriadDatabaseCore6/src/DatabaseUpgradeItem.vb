''' <summary>
''' Bundles a resource file string, an SQL statement string and a per-station flag into one record
''' whose public fields the constructor fills and callers may still change.
''' </summary>
Friend Class DatabaseUpgradeItem
    Public ResourceFile As String

    Public SqlStatement As String

    Public PerStation As Boolean

    Public Sub New(ByVal resourceFile As String, ByVal sqlStatement As String, ByVal perStation As Boolean)
        Me.ResourceFile = resourceFile
        Me.SqlStatement = sqlStatement
        Me.PerStation = perStation
    End Sub
End Class
