' Event data that carries a list of tasks; the list starts empty and the second constructor copies
' the given tasks into it.
Imports System.Collections.Generic

Namespace MyriadTasks
    Public Class MyriadTaskEventArgs
        Inherits EventArgs

        Public Property Tasks As List(Of MyriadTaskBase) = New List(Of MyriadTaskBase)

        Public Sub New()

        End Sub

        Public Sub New(ByVal theTasks As IEnumerable(Of MyriadTaskBase))

            ' AddRange throws if theTasks is Nothing.
            Me.Tasks.AddRange(theTasks)

        End Sub

    End Class
End Namespace
