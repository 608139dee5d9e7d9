Imports System.Windows
Imports System.Windows.Threading

Public Module DispatchService
  ''' <summary>
  ''' Functions in the same way as Dispatcher.Invoke - whether the calling thread is the GUI thread or not.
  ''' </summary>
  ''' <param name="action">The calling method in action format</param>
  Public Sub Invoke(action As System.Action)
    ' With no WPF Application, such as in a Windows Forms host, the action runs on the calling
    ' thread.
    Dim dispatchObject As Dispatcher = Application.Current?.Dispatcher

    If dispatchObject Is Nothing OrElse dispatchObject.CheckAccess() Then
      action.Invoke()
    Else
      dispatchObject.Invoke(action)
    End If
  End Sub

  ''' <summary>
  ''' Functions in the same way as Dispatcher.Invoke - whether the calling thread is the GUI thread or not.
  ''' </summary>
  ''' <param name="action">The action to perform.</param>
  ''' <remarks>Existing code exists for Dispatcher to implement this feature, e.g. 
  ''' <code>Dispatcher.Run(Dispatcher.CurrentDispatcher)</code>
  ''' This appears to start up a layer (which seems like the source of a throw we see in investigation of a fault mail).
  ''' Should not be called from non-GUI thread - is not Task based
  ''' </remarks>
  Public Sub InvokeAsync(action As System.Action)
    ' Unlike Invoke, the action is dropped without running when there is no WPF Application.
    If IsNothing(Application.Current) Then Return
    Dim dispatchObject As Dispatcher = Application.Current.Dispatcher


    ' On the UI thread the action runs at once instead of being queued.
    If dispatchObject Is Nothing OrElse dispatchObject.CheckAccess() Then
      action.Invoke()
    Else
      ' Queues the action and returns before it runs.
      dispatchObject.InvokeAsync(action)
    End If
  End Sub

  Public Async Function InvokeAsyncFn(action As System.Action) As Task
    ' Without a WPF Application the returned task completes and the action never runs.
    If IsNothing(Application.Current) Then Return
    Dim dispatchObject As Dispatcher = Application.Current.Dispatcher
    If dispatchObject Is Nothing OrElse dispatchObject.CheckAccess() Then
      action.Invoke()
    Else
      ' Completes only after the UI thread has run the action.
      Await dispatchObject.InvokeAsync(action)
    End If
  End Function

End Module
