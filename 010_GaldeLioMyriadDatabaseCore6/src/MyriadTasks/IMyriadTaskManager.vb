Namespace MyriadTasks
''' <summary>
''' This is a basic interface outlining the functions required by plugins
''' </summary>
''' <remarks></remarks>
Public Interface IMyriadTaskManager

    ''' <summary>
    ''' TaskProgress uses the framework ProgressChangedEventArgs, whose ProgressPercentage and
    ''' UserState carry the progress.
    ''' </summary>
    Event TaskAdded(sender As Object, e As MyriadTaskEventArgs)
    Event TasksRemoved(sender As Object, e As MyriadTaskEventArgs)
    Event TaskProgress(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)

    ''' <summary>
    ''' How many tasks are currently running?
    ''' </summary>
    Function GetRunningTasksCount() As Integer
    ''' <summary>
    ''' These two are called into the manager rather than raised by it; the sender is typed as
    ''' MyriadTaskBase, so the manager knows which task reported.
    ''' </summary>
    Sub TaskStatusChanged(sender As MyriadTaskBase, e As MyriadTaskStatusEventArgs)
    Sub TaskProgressChanged(sender As MyriadTaskBase, e As System.ComponentModel.ProgressChangedEventArgs)
    Sub Shutdown()
    ''' <summary>
    ''' The outcome of adding comes back as a BooleanResult rather than a plain Boolean.
    ''' </summary>
    Function AddNewTaskAsync(myriadTask As MyriadTaskBase) As Task(Of Common6.BooleanResult)

    ''' <summary>
    ''' Cancels a task. Does not remove it
    ''' </summary>
    ''' <returns></returns>
    Function CancelTaskAsync(taskGuid As Guid) As Task(Of Common6.BooleanResult)

    ''' <summary>
    ''' Tries to remove a task. This will only succeed if the task has completed or returned an error.
    ''' </summary>
    ''' <returns></returns>
    Function RemoveTaskAsync(taskGuid As Guid) As Task(Of Common6.BooleanResult)

    ''' <summary>
    ''' Get the a specific task based on its GUID
    ''' </summary>
    ''' <param name="taskGuid"></param>
    ''' <returns></returns>
    Function GetTaskByGuid(taskGuid As Guid) As MyriadTaskBase

    ''' <summary>
    ''' Returns a list of all tasks in which there's a ContactReference matching the ID. Added for backwards compatibility
    ''' </summary>
    Function GetTasksByContactReference(contactReference As Integer) As List(Of MyriadTaskBase)
    Function GetAllTasks() As List(Of MyriadTaskBase)

    ''' <summary>
    ''' Get all tasks of a certain type. The type is needed as a type parameter.
    ''' </summary>
    Function GetAllTasksOfType(Of T As MyriadTaskBase)() As List(Of T)

    ''' <summary>
    ''' Removes all the tasks in the queue that have completed. Return true if it's remove at least one, false if it has removed zero tasks.
    ''' </summary>
    Function RemoveAllFinishedTasks() As Boolean
    ''' <summary>
    ''' SweepUp is separate from RemoveAllFinishedTasks and returns nothing.
    ''' </summary>
    Sub SweepUp()
End Interface
End Namespace
