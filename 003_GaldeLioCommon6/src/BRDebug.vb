''' <summary>
''' The short name under which part of the suite calls the debug log: the same shared members as
''' ___BRDebug.
''' </summary>
Public Class BRDebug
    Inherits ___BRDebug

    ''' <summary>
    ''' Appends a message tagged with the name of the process or engine part it comes from.
    ''' </summary>
    Public Shared Sub Debug(source As String, message As String,
                            Optional mode As DebugMode = DebugMode.User,
                            Optional indent As DebugIndent = DebugIndent.DefaultIndent)
        Append(source & ": " & message, mode, indent)
    End Sub
End Class
