' Turns a stored task record into a ready-to-run task object. The record's task type name is
' matched, ignoring case, against a fixed list of names. Each match deserializes the record's JSON
' parameter string into that task's own parameter type, builds the task around the supplied
' database and directory, and attaches the parameters. Properties common to all tasks (creator
' reference, creator login name, titles and task reference) are then copied from the record.
' Problems come back as a failed ObjectResult rather than an exception, and every path ends with a
' DebugMode exit call.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports Newtonsoft.Json

Namespace MyriadTasks
''' <summary>
''' Creates a myriad task from the task information in a database
''' </summary>
Public Class MyriadTaskFactory

    ''' <summary>
    ''' Create a new task from the supplied task information
    ''' </summary>
    ''' <param name="taskInfo">The task information data to use to create the task</param>
    ''' <param name="database">The database on which the task may operate</param>
    ''' <param name="directory">The directory database containing useful entities</param>
    Public Shared Async Function CreateNewTaskAsync(ByVal taskInfo As MyriadTaskInfo, ByVal database As MyriadDatabase, ByVal directory As DirectoryDatabase) As Task(Of ObjectResult(Of MyriadTaskBase))

    ' The null-conditional operators let this entry log be written even when taskInfo is Nothing,
    ' which is only checked on the next line.
    DebugMode.EnterMethod($"{If(taskInfo?.TaskType, Nothing)}: {taskInfo?.Title} {taskInfo?.Summary}")

    ' This early return sits outside the Try, so the Finally block's ExitMethod will not run and
    ' the exit must be logged here.
    If taskInfo Is Nothing Then
        DebugMode.ExitMethod("No task info supplied")
        Return New ObjectResult(Of MyriadTaskBase) With {.FailMessage = My.Resources.DatabaseResources.NoTaskInformationSuppliedText}
    End If

    ' Every matching Case assigns this and Case Else returns, so it is always set by the time the
    ' shared properties are copied after the Select.
    Dim result As MyriadTaskBase

    ' Bad JSON, a failing constructor or a missing TaskType all land in the Catch below and become
    ' a failed result instead of propagating.
    Try

        ' Both the stored name and each Case literal are lowercased, so "importmediamyriadtask"
        ' and "ImportMediaMyriadTask" select the same branch. A TaskType of Nothing makes ToLower
        ' throw here, which the Catch reports.
        Select Case taskInfo.TaskType.ToLower

            ' This is the only branch that uses the parameterless constructor, so the example task
            ' receives neither the database nor the directory.
            Case "ExampleMyriadTask".ToLower
                ' Json.NET maps the JSON properties onto the nested parameter type; a string that
                ' is not valid JSON for that type throws and is reported by the Catch.
                Dim params = JsonConvert.DeserializeObject(Of ExampleMyriadTask.ExampleTasksParams)(taskInfo.ParamsString)
                Dim task As New ExampleMyriadTask With {.Params = params}
                result = task

            Case "ImportMediaMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ImportMediaMyriadTask.ImportMediaTaskParams)(taskInfo.ParamsString)
                ' The remaining branches all pass Nothing as the first constructor argument,
                ' followed by the database and directory passed to this method.
                Dim task As New ImportMediaMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLHousekeepingMyriadTask".ToLower
                ' Housekeeping takes the shared EmptyMyriadTaskParams type, so its parameter
                ' string carries no task-specific settings.
                Dim params = JsonConvert.DeserializeObject(Of EmptyMyriadTaskParams)(taskInfo.ParamsString)
                Dim task As New CLHousekeepingMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLDatabaseMaintenanceMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of CLDatabaseMaintenanceMyriadTask.DatabaseMaintenanceParameters)(taskInfo.ParamsString)
                Dim task As New CLDatabaseMaintenanceMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLAutoScheduleMyriadTask".ToLower
                ' The CL variant deserializes into AutoScheduleMyriadTask's parameter type, so the
                ' same JSON shape works for both branches. The same sharing applies to
                ' CLUnSchedule and CLGenerateAiVoiceLink below.
                Dim params = JsonConvert.DeserializeObject(Of AutoScheduleMyriadTask.AutoScheduleTaskParams)(taskInfo.ParamsString)
                Dim task As New CLAutoScheduleMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLUnScheduleMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of UnScheduleMyriadTask.UnScheduleTaskParams)(taskInfo.ParamsString)
                Dim task As New CLUnScheduleMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLReplicateMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of CLReplicateMyriadTask.ReplicationParameters)(taskInfo.ParamsString)

                ' ReplicationActions is treated as a set of flags: the bitwise And is non-zero,
                ' and therefore True, only when the MediaItems flag is among the requested
                ' actions.
                If params.ReplicationActions And CLReplicateMyriadTask.ReplicationAction.MediaItems Then
                    ' A ChangedSinceGroup supplied in the JSON is kept. Only an empty or blank
                    ' value is replaced by a name built from the record's Guid. That gives each
                    ' task record its own group name, so two records with different Guids never
                    ' share a group by default.
                    If String.IsNullOrWhiteSpace(params.ChangedSinceGroup) Then
                        params.ChangedSinceGroup = $"Media{taskInfo.Guid.ToString}"
                    End If
                End If

                ' The task is built only after the default group is filled in, so it always
                ' receives the completed parameters.
                Dim task As New CLReplicateMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLGenerateAiVoiceLinkMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)(taskInfo.ParamsString)
                Dim task As New CLGenerateAiVoiceLinkMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "AutoScheduleMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of AutoScheduleMyriadTask.AutoScheduleTaskParams)(taskInfo.ParamsString)
                Dim task As New AutoScheduleMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "UnScheduleMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of UnScheduleMyriadTask.UnScheduleTaskParams)(taskInfo.ParamsString)
                Dim task As New UnScheduleMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "ScheduleAdvertsMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ScheduleAdvertsMyriadTask.ScheduleAdvertsTaskParams)(taskInfo.ParamsString)
                Dim task As New ScheduleAdvertsMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "RemoveAdvertsFromLogMyriadTask".ToLower
                ' This branch uses RemoveAdvertsFromLogMyriadTask's own nested
                ' UnScheduleTaskParams, a different type from the one used by the
                ' UnScheduleMyriadTask branch.
                Dim params = JsonConvert.DeserializeObject(Of RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams)(taskInfo.ParamsString)
                Dim task As New RemoveAdvertsFromLogMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "MassChangeMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of MassChangeMyriadTask.MassChangeTaskParams)(taskInfo.ParamsString)
                Dim task As New MassChangeMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "InstallMediaPackMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of InstallMediaPackMyriadTask.InstallMediaPackTaskParams)(taskInfo.ParamsString)
                Dim task As New InstallMediaPackMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "ImporterGroupMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ImporterGroupMyriadTask.ImporterGroupTaskParams)(taskInfo.ParamsString)
                Dim task As New ImporterGroupMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "LogHourMixdownMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of LogHourMixdownMyriadTask.LogHourMixdownTaskParams)(taskInfo.ParamsString)
                Dim task As New LogHourMixdownMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "UpdateLogWithListenerRequestsMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of UpdateLogWithListenerRequestsMyriadTask.UpdateLogWithListenerRequestsTaskParams)(taskInfo.ParamsString)
                Dim task As New UpdateLogWithListenerRequestsMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "PublishLogHourToMixcloudMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams)(taskInfo.ParamsString)
                Dim task As New PublishLogHourToMixcloudMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "PublishItemToMixcloudMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of PublishItemToMixcloudMyriadTask.PublishItemToMixcloudTaskParams)(taskInfo.ParamsString)
                Dim task As New PublishItemToMixcloudMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "GenerateAiVoiceLinksMyriadTask".ToLower
                ' GenerateAiVoiceLinksMyriadTask and CLGenerateAiVoiceLinkMyriadTask above
                ' deserialize the same parameter type.
                Dim params = JsonConvert.DeserializeObject(Of GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)(taskInfo.ParamsString)
                Dim task As New GenerateAiVoiceLinksMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CLExportLogMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of CLExportLogMyriadTask.CLExportLogTaskParams)(taskInfo.ParamsString)
                Dim task As New CLExportLogMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "CopyLogHourMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of CopyLogHourMyriadTask.CopyLogHourTaskParams)(taskInfo.ParamsString)
                Dim task As New CopyLogHourMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "RunProcessMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of RunProcessMyriadTask.RunProcessMyriadTaskParams)(taskInfo.ParamsString)
                Dim task As New RunProcessMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "HttpRequestMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of HttpRequestMyriadTask.HttpRequestTaskParams)(taskInfo.ParamsString)
                Dim task As New HttpRequestMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "ExportPlayLogsMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ExportPlayLogsMyriadTask.ExportPlayLogsTaskParams)(taskInfo.ParamsString)
                Dim task As New ExportPlayLogsMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "DeleteMediaItemMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of DeleteMediaItemMyriadTask.DeleteMediaItemMyriadTaskParams)(taskInfo.ParamsString)
                Dim task As New DeleteMediaItemMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "ExportMediaItemMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ExportMediaItemMyriadTask.ExportMediaItemTaskParams)(taskInfo.ParamsString)
                Dim task As New ExportMediaItemMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "ProcessMediaItemMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of ProcessMediaItemMyriadTask.ProcessMediaItemTaskParams)(taskInfo.ParamsString)
                Dim task As New ProcessMediaItemMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            Case "WatchMediaMyriadTask".ToLower
                Dim params = JsonConvert.DeserializeObject(Of WatchMediaMyriadTask.WatchMediaTaskParams)(taskInfo.ParamsString)
                Dim task As New WatchMediaMyriadTask(Nothing, database, directory) With {.Params = params}
                result = task

            ' An unrecognised name is reported using the original, non-lowercased TaskType.
            ' Because this Return is inside the Try, the Finally block still logs the method exit.
            Case Else
                Return New ObjectResult(Of MyriadTaskBase) With {.FailMessage = String.Format(My.Resources.DatabaseResources.MyriadTaskTypeCouldNotBeFoundText, taskInfo.TaskType)}
        End Select

        ' The reference is copied even when it is zero or negative; only the login name lookup
        ' below needs a positive reference and a directory.
        result.CreatorContactReference = taskInfo.CreatorContactReference
        If taskInfo.CreatorContactReference > 0 AndAlso directory IsNot Nothing Then
            ' Given we are allowing the creator contact loginname to be used in decisions, be it to filter the UI
            ' or something else, we open looking up the name here in an attempt to keep logic as simple as possible
            Try
                ' Any failure of the lookup is swallowed so that the task is still returned, and
                ' CreatorLoginName is then left unset.
                result.CreatorLoginName = (Await directory?.ReadContactLoginNameAsync(taskInfo.CreatorContactReference))?.Result
            Catch ex As Exception
            End Try

        End If

        ' Titles are applied before the debug line below, so the logged Summary reflects the title
        ' and subtitle from the record.
        result.SetTitling(taskInfo.Title, taskInfo.SubTitle)
        result.TaskReference = taskInfo.Reference
        DebugMode.Append($"Returning '{result.Summary}'")
        ' On success, the result wraps the built task with no fail message.
        Return New ObjectResult(Of MyriadTaskBase)(result)
    Catch ex As Exception
        ' The returned result carries both the report text and the exception, so callers can show
        ' the message or inspect the cause.
        Dim report As String = DebugMode.ReportError($"creating a Myriad Task from the supplied information", ex, True)
        Return New ObjectResult(Of MyriadTaskBase)(report, ex)
    Finally
        ' This runs after the success return, the unknown-type return and the Catch alike, so each
        ' of those paths logs its exit exactly once.
        DebugMode.ExitMethod()
    End Try

    End Function

End Class
End Namespace
