Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The program's notifier hands each notification to every subscriber, as the program subscribes
    ''' its event subscriber to it.
    ''' </summary>
    Public Class EventNotifierTests

        Private Class Recorder
            Implements IObserver(Of EventNotificationStructure)

            Public ReadOnly Received As New List(Of String)
            Public Property OnNextAction As Action

            Public Sub OnNext(value As EventNotificationStructure) Implements IObserver(Of EventNotificationStructure).OnNext
                Received.Add(value.Source.ToString & ":" & CStr(value.Message))
                OnNextAction?.Invoke()
            End Sub

            Public Sub OnError([error] As Exception) Implements IObserver(Of EventNotificationStructure).OnError
                Received.Add("error:" & [error].GetType.Name)
            End Sub

            Public Sub OnCompleted() Implements IObserver(Of EventNotificationStructure).OnCompleted
                Received.Add("completed")
            End Sub
        End Class

        <Fact>
        Public Sub Notifications_ReachEverySubscriberUntilItUnsubscribes()
            Dim notifier As New EventNotifier
            Dim observable As IObservable(Of EventNotificationStructure) = notifier
            Dim first As New Recorder With {.OnNextAction = Sub() Throw New InvalidOperationException}
            Dim second As New Recorder

            Dim firstSubscription = observable.Subscribe(first)
            observable.Subscribe(second)
            ' A second subscription of the same observer delivers once.
            observable.Subscribe(second)

            notifier.SendNotification(New EventNotificationStructure(EventNotificationStructure.SourceEnum.Media, "42"))
            firstSubscription.Dispose()
            firstSubscription.Dispose()
            notifier.SendNotification(New EventNotificationStructure(EventNotificationStructure.SourceEnum.LogView, "7"))

            ' The first observer threw, and the second still got the notification.
            Assert.Equal({"Media:42"}, first.Received)
            Assert.Equal({"Media:42", "LogView:7"}, second.Received)
        End Sub

        <Fact>
        Public Sub UnknownNotificationIsAnError_AndShutdownCompletesEachObserverOnce()
            Dim notifier As New EventNotifier
            Dim observable As IObservable(Of EventNotificationStructure) = notifier
            Dim observer As New Recorder

            Assert.Null(observable.Subscribe(Nothing))
            observable.Subscribe(observer)
            notifier.SendNotification(Nothing)
            notifier.Shutdown()
            notifier.SendNotification(New EventNotificationStructure(EventNotificationStructure.SourceEnum.Other, "after"))

            Assert.Equal({"error:NotificationUnknownException", "completed"}, observer.Received)
        End Sub

    End Class

End Namespace
