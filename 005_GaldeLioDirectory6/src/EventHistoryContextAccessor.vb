' Holds one event history context per asynchronous flow in an AsyncLocal, so code in a task and
' the async work it starts later read the same context, while other flows keep their own.
' BeginScope installs a context and returns a disposable that puts back whatever was current
' before, so scopes nest when disposed innermost first.
Imports System.Threading

''' <summary>
''' Provides a mechanism for accessing or creating a process history container for the currently executing asynchronous task.
''' </summary>
Public NotInheritable Class EventHistoryContextAccessor

    Private Shared ReadOnly _Current As New AsyncLocal(Of EventHistoryContext)

    Public Shared Property Current() As EventHistoryContext
        Get
            Return _Current.Value
        End Get
        Set(value As EventHistoryContext)
            _Current.Value = value
        End Set
    End Property
    Public Shared Function HasCurrent() As Boolean
        Return _Current.Value IsNot Nothing
    End Function
    Public Shared Function GetCurrentTaskId() As Integer?
        ' Nothing when no context is installed, otherwise the context's own TaskId, which may
        ' itself be Nothing.
        Return If(_Current.Value Is Nothing, Nothing, _Current.Value.TaskId)
    End Function
    Public Shared Function GetCurrentRunId() As Integer?
        Return If(_Current.Value Is Nothing, Nothing, _Current.Value.RunId)
    End Function

    Public Shared Function BeginScope(ByVal taskId As Integer, ByVal taskName As String, Optional ByVal runId As Integer? = Nothing) As IDisposable
        Return New ScheduledTaskContextScope(New EventHistoryContext(taskId, taskName, runId))
    End Function
    Public Shared Function BeginScope(context As EventHistoryContext) As IDisposable
        Return New ScheduledTaskContextScope(context)
    End Function

    Private NotInheritable Class ScheduledTaskContextScope
        Implements IDisposable

        Private ReadOnly _Previous As EventHistoryContext
        Private _Disposed As Boolean

        Public Sub New(ByVal context As EventHistoryContext)
            ' The outer context is saved before replacing it so Dispose can restore it.
            _Previous = Current
            Current = context
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' A second Dispose returns early, so it cannot overwrite a context installed after the
            ' first one.
            If _Disposed Then Return
            Current = _Previous
            _Disposed = True
        End Sub
    End Class

End Class
