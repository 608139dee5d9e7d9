Imports System.Diagnostics

' The tracing names the playout views' files call (Debug.EnterMethod/ExitMethod/Print and the
' DebugMode level). Each hands on to ___BRDebug, which writes the trace.

''' <summary>
''' ___BRDebug under the name the files call; Print goes to the framework's Debug.
''' </summary>
Friend NotInheritable Class Debug
    Inherits ___BRDebug

    <Conditional("DEBUG")>
    Public Shared Sub Print(message As String)
        System.Diagnostics.Debug.Print(message)
    End Sub

End Class

Friend Module PlayoutUiDebug

    ''' <summary>
    ''' The current tracing level, under the name the files trace at and set.
    ''' </summary>
    Friend Property DebugMode As Global.GaldeLio.Common6.DebugMode
        Get
            Return ___BRDebug.DebugMode
        End Get
        Set(value As Global.GaldeLio.Common6.DebugMode)
            ___BRDebug.DebugMode = value
        End Set
    End Property

End Module
