' Serialisable snapshot of a task's state, its progress and its result.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
<DataContract>
Public Class MyriadTaskStatus

    <DataMember>
    Public Property Status As MyriadTaskBase.TaskStatusEnum

    <DataMember>
    Public Property Progress As ProgressClass
    <DataMember>
    Public Property TaskResult As ResultBase
End Class
