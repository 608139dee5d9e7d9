''' <summary>
''' Writes the debug log lines of one named method: its messages, and its exit with the reason.
''' </summary>
Public Class DebugClass

    Private ReadOnly _MethodName As String

    Public Sub New(methodName As String)
        _MethodName = methodName
    End Sub

    Public Sub Append(message As String)
        ___BRDebug.Append(_MethodName & ": " & message, DebugMode.User)
    End Sub

    Public Sub [Exit](message As String)
        ___BRDebug.Append(___BRDebug.EXIT_PREFIX & _MethodName & " " & message, DebugMode.User)
    End Sub
End Class
