Imports System.Runtime.CompilerServices

' The trace calls of the news files (DebugEnterMethod, DebugExitMethod, DebugAppend4,
' DebugAppendException), which stand nowhere else. Each hands on to ___BRDebug at the news
' level; DebugAppend4 is the finer detail under DebugAppend.

Namespace News

    Friend Module NewsCoreDebug

        Friend Sub DebugEnterMethod(Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing,
                                    <CallerFilePath> Optional sourceFilePath As String = Nothing)
            ___BRDebug.EnterMethod2(DebugMode.News, message, memberName, sourceFilePath)
        End Sub

        Friend Sub DebugExitMethod(Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing,
                                   <CallerFilePath> Optional sourceFilePath As String = Nothing)
            ___BRDebug.ExitMethod2(DebugMode.News, message, memberName, sourceFilePath)
        End Sub

        Friend Sub DebugAppend4(message As String)
            ___BRDebug.Append(message, DebugMode.High)
        End Sub

        Friend Sub DebugAppendException(ex As Exception)
            ___BRDebug.AppendException2(ex)
        End Sub

    End Module

End Namespace
