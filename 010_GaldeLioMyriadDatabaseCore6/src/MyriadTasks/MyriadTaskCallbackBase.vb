' Abstract receiver for a task's notifications. Subclasses implement one handler for each kind of
' change a MyriadTaskBase reports: status changes, caption changes, added progress actions and
' property changes on those actions. CallbackId is a settable integer kept with each callback.
Imports GaldeLio.Common6
Imports System.ComponentModel

Namespace MyriadTasks
Public MustInherit Class MyriadTaskCallbackBase

    Public MustOverride Sub HandleStatusChange(sender As MyriadTaskBase, status As MyriadTaskBase.TaskStatusEnum)
    Public MustOverride Sub HandleCurrentActionCaptionChangedEvent(sender As MyriadTaskBase, progressClass As ProgressClass, s As String)
    Public MustOverride Sub HandleActionAdded(sender As MyriadTaskBase, progressClass As ProgressClass, action As ProgressItem)
    Public MustOverride Sub HandleProgressActionItemPropertyChanged(sender As MyriadTaskBase, progressClass As Object, action As ProgressItem, e As PropertyChangedEventArgs)

    Public Property CallbackId As Integer

End Class 'MyriadTaskCallbackBase
End Namespace
