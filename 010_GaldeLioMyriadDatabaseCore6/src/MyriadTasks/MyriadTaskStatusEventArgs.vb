' Event data that reports a task's status and an optional exception, marked for
' DataContractSerializer so that both public fields are serialized.
Imports System.Runtime.Serialization

Namespace MyriadTasks
    <DataContract>
    Public Class MyriadTaskStatusEventArgs
        Inherits EventArgs

        <DataMember> Public Status As MyriadTaskBase.TaskStatusEnum

        ''' <summary>
        ''' Because EmitDefaultValue is False, Exception is left out when it is Nothing.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)> Public Exception As Exception

        Public Sub New()

        End Sub

        Public Sub New(newStatus As MyriadTaskBase.TaskStatusEnum)

            Status = newStatus

        End Sub

    End Class

End Namespace
