''' <summary>
''' One line of the play engine's trace: the method it comes from, whether it marks the method's
''' entry, exit or a detail, and its text.
''' </summary>
Friend Class DebugMessage
    Public ReadOnly Mode As DebugMode
    Public ReadOnly Method As String
    Public ReadOnly MethodEntry As Boolean
    Public ReadOnly MethodExit As Boolean
    Public ReadOnly MethodDetails As Boolean
    Public ReadOnly Message As String

    Public Sub New(mode As DebugMode, method As String, Optional methodEntry As Boolean = False, Optional methodExit As Boolean = False,
                   Optional methodDetails As Boolean = False, Optional message As String = "")
        Me.Mode = mode
        Me.Method = method
        Me.MethodEntry = methodEntry
        Me.MethodExit = methodExit
        Me.MethodDetails = methodDetails
        Me.Message = message
    End Sub
End Class

''' <summary>
''' Writes a DebugMessage to the suite's debug log (___BRDebug): entry and exit lines indent the trace.
''' </summary>
Friend Module QaeDebug
    Friend Sub Write(msg As DebugMessage)
        If msg Is Nothing Then Return
        If msg.MethodEntry Then
            ___BRDebug.EnterMethod2(msg.Mode, msg.Message, msg.Method)
        ElseIf msg.MethodExit Then
            ___BRDebug.ExitMethod2(msg.Mode, msg.Message, msg.Method)
        Else
            ___BRDebug.Append(msg.Method & ": " & msg.Message, msg.Mode)
        End If
    End Sub
End Module
