''' <summary>
''' Options of the <see cref="SelectDatabaseWindow"/>: the database first selected, and whether a
''' new database may be created from it.
''' </summary>
Public Class SelectDatabaseParams
    Public Property AllowEditing As Boolean = False
    Public Property SelectedDatabase As String = ""
End Class
