' Declares the service contract for Myriad tasks on two levels. Live tasks are created, cancelled,
' removed and queried by Guid as MyriadTaskBase. Stored task records are read, written and deleted
' by integer reference or by Guid as MyriadTaskInfo. Results come wrapped in GuidResult,
' BooleanResult, IntegerResult or ObjectResult.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.MyriadTaskStorage
Imports GaldeLio.MyriadCore6.CoreClasses

Namespace MyriadTasks
Public Interface ITasksSr
    ''' <summary>
    ''' Both test-task calls return a GuidResult, which carries the kind of Guid that CancelTask,
    ''' RemoveTask, GetTaskByGuid and GetTaskStatus take.
    ''' </summary>
    Function CreateTestTask() As Task(Of GuidResult)
    Function CreateAutoRemovingTestTask() As Task(Of GuidResult)
    Function CancelTask(ByVal taskGuid As Guid) As Task(Of BooleanResult)
    Function RemoveTask(ByVal taskGuid As Guid) As Task(Of BooleanResult)
    Function GetTaskByGuid(ByVal taskGuid As Guid) As Task(Of ObjectResult(Of MyriadTaskBase))
    Function GetTaskStatus(ByVal taskGuid As Guid) As Task(Of ObjectResult(Of MyriadTaskStatus))

    ''' <summary>
    ''' Listing comes in three scopes: the caller's own tasks, the tasks for one contact reference,
    ''' and all tasks.
    ''' </summary>
    Function GetMyTasks() As Task(Of ObjectResult(Of List(Of MyriadTaskBase)))
    Function GetTasksByContactReference(contactReference As Integer) As Task(Of ObjectResult(Of List(Of MyriadTaskBase)))
    Function GetAllTasks() As Task(Of ObjectResult(Of List(Of MyriadTaskBase)))
    Function RemoveAllFinishedTasks() As Task(Of BooleanResult)

    Function ReadAllMyriadTasks(
                                  ByVal params As ReadAllTaskParams
                                 ) As Task(Of ObjectResult(Of List(Of MyriadTaskInfo)))

    Function WriteMyriadTask(ByVal taskInfo As MyriadTaskInfo) As Task(Of IntegerResult)

    Function ReadMyriadTaskByReference(
                                    ByVal reference As Integer
                                   ) As Task(Of ObjectResult(Of MyriadTaskInfo))

    Function ReadMyriadTaskByGuid(
                                    ByVal guid As Guid
                                   ) As Task(Of ObjectResult(Of MyriadTaskInfo))

    Function DeleteMyriadTask(
                                     ByVal reference As Integer
                                    ) As Task(Of BooleanResult)

    ''' <summary>
    ''' This call is synchronous, unlike the rest, and the tags it returns depend on the params
    ''' supplied.
    ''' </summary>
    Function GetMyriadTaskStringReplacementTags(
                             ByVal params As GetTaskStringReplacementsParams
                            ) As ObjectResult(Of List(Of HeaderWithReference))
End Interface
End Namespace
