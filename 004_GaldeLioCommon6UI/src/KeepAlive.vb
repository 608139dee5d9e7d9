Imports System.Windows.Threading

''' <summary>
''' Keeps the user interface answering while a long job runs on its thread.
''' </summary>
Public NotInheritable Class KeepAlive

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Hands the thread back to its dispatcher once, so waiting input and drawing are done and
    ''' the window is not seen as hung.
    ''' </summary>
    Public Shared Async Function SendKeepAliveClientMessagesAsync() As Task
        Await Dispatcher.Yield(DispatcherPriority.Input)
    End Function

End Class
