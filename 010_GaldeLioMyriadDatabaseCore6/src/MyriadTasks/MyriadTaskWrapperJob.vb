Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports Quartz

Namespace MyriadTasks

    ''' <summary>
    ''' The Quartz job that MyriadTaskManager schedules for each Myriad task: each firing builds
    ''' the task from its "TaskInfo", hands it to the manager, prepares and starts it, and waits
    ''' for its work so that DisallowConcurrentExecution holds for the whole run.
    ''' </summary>
    Public Class MyriadTaskWrapperJob
        Implements IJob

        Public Async Function Execute(context As IJobExecutionContext) As Task Implements IJob.Execute
            Dim taskInfo = TryCast(context.MergedJobDataMap("TaskInfo"), MyriadTaskInfo)
            Dim manager = TryCast(context.Scheduler.Context("TaskManager"), MyriadTaskManager)
            Dim database = TryCast(context.Scheduler.Context("MyriadDatabase"), MyriadDatabase)
            Dim directory = TryCast(context.Scheduler.Context("DirectoryDatabase"), DirectoryDatabase)
            If taskInfo Is Nothing OrElse manager Is Nothing Then Exit Function

            Dim createResult = Await MyriadTaskFactory.CreateNewTaskAsync(taskInfo, database, directory)
            Dim myriadTask = createResult?.Result
            If myriadTask Is Nothing Then
                ReportError($"creating the Myriad Task {taskInfo.Reference}", If(createResult?.FailOrExceptionMessage, ""), True)
                Exit Function
            End If

            Await manager.AddNewTaskAsync(myriadTask)
            Dim prepareResult = Await myriadTask.PrepareTaskAsync(myriadTask.Params, manager)
            If prepareResult Is Nothing OrElse Not prepareResult.IsSuccess Then Exit Function
            Dim workload = myriadTask.GetTaskWorkload()
            If workload IsNot Nothing Then Await workload
            If myriadTask.StartTask().IsSuccess Then
                workload = myriadTask.GetTaskWorkload()
                If workload IsNot Nothing Then Await workload
            End If
        End Function

    End Class

End Namespace
