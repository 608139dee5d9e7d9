''' <summary>
''' Members of ___BRDebug (018's ___BRDebug.vb, compiled into this part) that the suite's callers use
''' beyond those of that file.
''' </summary>
Partial Class ___BRDebug

    ''' <summary>
    ''' Append an exception at the current debug level (the form most callers use)
    ''' </summary>
    Public Shared Sub AppendException(ByVal ex As Exception)
        AppendException2(ex)
    End Sub

    ''' <summary>
    ''' Appends the calling method's name, and the message where one is given, at the given level,
    ''' leaving the indent as it is.
    ''' </summary>
    Public Shared Sub WriteLine(ByVal mode As DebugMode, Optional ByVal message As String = Nothing)
        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = mInfo.ReflectedType.Name + "." + mInfo.Name + If(String.IsNullOrEmpty(message), "", " " + message)
            ___BRDebug.Append(strTitle, mode)
        End If
    End Sub

End Class
