' Carries notifications between parts of the program in a publish/subscribe pattern. EventNotifier
' pushes EventNotificationStructure values to IObserver subscribers; each value pairs a SourceEnum
' tag with an untyped Message, and the message structures in this file are payloads that can go
' into Message. A subscriber such as EventSubscriber registers through Subscribe and gets an
' Unsubscriber back. The notifier and every Unsubscriber share the same observer list, so
' disposing an Unsubscriber removes its observer directly from the notifier. EventSubscriber turns
' the OnNext, OnError and OnCompleted callbacks into .NET events, and Shutdown completes the
' observers that are still registered and then empties the list.
Imports System.Collections.Concurrent

''' <summary>
''' Struct that holds the various types of notifications that can be sent to the UI
''' </summary>
Public Structure EventNotificationStructure

    ''' <summary>
    ''' Message is typed as Object, so nothing checks that the payload matches Source; any of the
    ''' message structures below, or any other object, can be passed.
    ''' </summary>
    Public Sub New(source As SourceEnum, message As Object)
        Me.Source = source
        Me.Message = message
    End Sub

    ''' <summary>
    ''' Enum for internal use to determine the message type
    ''' </summary>
    Public Enum SourceEnum
        Other
        Media
        QuickRecorder
        Hardware
        MediaView
        MediaPreview
        LogView
        MediaPlayers
        MediaRecorders
        SegueEditor
        AutoPlayerView
        HtmlDisplayView
        MediaEngine
        RequestJumpToMediaItem
        GAC
        ''' <summary>
        ''' LogViewControl has the same underlying value as LogView (6), so the two names compare
        ''' equal and cannot be told apart once sent.
        ''' </summary>
        LogViewControl = LogView
        PlayoutMain
        ' A media pack's program imported (the Schedule program's main window).
        MediaPackImportedProgram
    End Enum

    Public Source As SourceEnum
    Public Message As Object


End Structure

''' <summary>
''' This structure defines a BulkItemsImportedNotificationMessage class event notifications, in this case holds information about the files Imported if raised
''' </summary>
Public Structure BulkItemsImportedNotificationMessage

    Public ReadOnly Property FilesImported As List(Of MyriadMedia.ImportFileDetailsClass)

    Public Sub New(items As List(Of MyriadMedia.ImportFileDetailsClass))

        ' This assigns the backing field of the read-only auto-property. Only the caller's list
        ' reference is stored, so later changes to that list show through FilesImported.
        Me._FilesImported = items

    End Sub

End Structure

''' <summary>
''' Defines a RecordingSavedNotificationMessage class event notifications,
''' </summary>
Public Structure RecordingSavedNotificationMessage

    Public Sub New(mediaId As Integer)
        Me.MediaId = mediaId
    End Sub

    Public MediaId As Integer

End Structure

''' <summary>
''' Defines a LogItemSavedNotificationMessage class event notifications,
''' </summary>
Public Structure LogItemSavedNotificationMessage

    Public Sub New(stationId As Integer, sequence As LogItemSequence)
        Me.Sequence = sequence
        Me.StationId = stationId
    End Sub

    Public Sequence As LogItemSequence
    Public StationId As Integer


End Structure

''' <summary>
''' Defines a LogItemRequestDisplayItemNotificationMessage class event notifications,
''' </summary>
Public Structure LogItemRequestDisplayItemNotificationMessage

    Public Sub New(stationId As Integer, sequence As LogItemSequence)
        Me.Sequence = sequence
        Me.StationId = stationId
    End Sub

    Public Sequence As LogItemSequence
    Public StationId As Integer


End Structure

''' <summary>
''' Defines a PeakFileChangedNotificationMessage class event notifications,
''' This is raised when regeneration of a peak file changed
''' </summary>
Public Structure PeakFileChangedNotificationMessage

    Public Sub New(mediaId As Integer)
        Me.MediaId = mediaId
    End Sub

    Public MediaId As Integer

End Structure

Public Structure LogItemHighlitNotificationMessage

    Public Sub New(stationId As Integer, reference As Integer)
        Me.StationId = stationId
        Me.LogReference = reference
    End Sub

    ''' <summary>
    ''' When item is Nothing, LogItem is Nothing and LogReference keeps its default of 0.
    ''' </summary>
    Public Sub New(stationId As Integer, item As LogItem)
        Me.StationId = stationId
        Me.LogItem = item

        If item IsNot Nothing Then
            Me.LogReference = item.Reference
        End If
    End Sub

    Public Sub New(stationId As Integer, item As LogItem, relatedItems As IEnumerable(Of LogItem))
        Me.StationId = stationId
        Me.LogItem = item
        If item IsNot Nothing Then
            Me.LogReference = item.Reference
        End If
        ' relatedItems is stored as given and may be Nothing, because no check is made.
        Me.RelatedLogItems = relatedItems
    End Sub

    Public StationId As Integer
    Public LogReference As Integer
    Public LogItem As LogItem

    Public RelatedLogItems As IEnumerable(Of LogItem)

End Structure

''' <summary>
''' Defines a MediaItemSelectedNotificationMessage class event notifications,
''' </summary>
Public Structure MediaItemSelectedNotificationMessage

    Public Sub New(mediaId As Integer)
        Me.MediaId = mediaId
    End Sub

    Public Sub New(mediaId As Integer, stationId As Integer)
        Me.StationId = stationId
        Me.MediaId = mediaId
    End Sub

    ''' <summary>
    ''' A Nothing mediaItem leaves MediaId at 0, while StationId is still set.
    ''' </summary>
    Public Sub New(mediaItem As MyriadMediaEngineCore6.MediaItem, stationId As Integer)
        Me.MediaItem = mediaItem
        If mediaItem IsNot Nothing Then
            Me.MediaId = mediaItem.MediaId
        End If
        Me.StationId = stationId
    End Sub

    Public Sub New(logItem As LogItem, stationId As Integer)
        Me.LogItem = logItem
        ' The null-conditional yields Nothing when logItem is Nothing, so MediaItem stays Nothing
        ' and MediaId stays 0.
        Me.MediaItem = logItem?.MediaItem
        If Me.MediaItem IsNot Nothing Then
            Me.MediaId = Me.MediaItem.MediaId
        End If
        Me.StationId = stationId
    End Sub

    Public Sub New(mediaItemVm As MediaItemViewModel, stationId As Integer)
        Me.MediaItemVm = mediaItemVm
        If mediaItemVm IsNot Nothing Then
            Me.MediaId = mediaItemVm.MediaId
            Me.MediaItem = mediaItemVm?.MediaItem
        End If

        Me.StationId = stationId
    End Sub

    Public StationId As Integer
    Public MediaId As Integer
    Public MediaItem As MyriadMediaEngineCore6.MediaItem
    Public MediaItemVm As MediaItemViewModel
    Public LogItem As LogItem
    ''' <summary>
    ''' No constructor sets this field, so it is False unless the sender assigns it after
    ''' construction.
    ''' </summary>
    Public SmartInfoRequested As Boolean


End Structure


''' <summary>
''' Defines a jump to media id request message 
''' </summary>
Public Structure JumpToMediaIdRequestNotificationMessage

    Public Sub New(mediaId As Integer)
        Me.MediaId = mediaId
    End Sub

    Public Sub New(mediaId As Integer, stationId As Integer)
        Me.StationId = stationId
        Me.MediaId = mediaId
    End Sub

    Public StationId As Integer
    Public MediaId As Integer

End Structure


''' <summary>
''' Defines a Segue saved message 
''' </summary>
Public Structure SegueSavedNotificationMessage
    Public Sub New(stationId As Integer, sequences As List(Of LogItemSequence))
        Me.StationId = stationId
        Me.ItemSequences = sequences
    End Sub

    ' Not needed right now, just a placedholder
    Public StationId As Integer
    Public ItemSequences As List(Of LogItemSequence)
End Structure


''' <summary>
''' Defines a SegueUserActive message 
''' </summary>
Public Structure SegueUserActiveNotificationMessage
    Public Sub New(stationId As Integer)
        Me.StationId = stationId
    End Sub
    Public StationId As Integer
End Structure


''' <summary>
''' Singleton class used for signalling between fundamental classes that run as stand alone objects for now.
''' This is still a little experimental (2019-11-28)
''' </summary>
Public Class EventNotifier
    Implements IObservable(Of EventNotificationStructure)
    Private ReadOnly _Observers As New List(Of IObserver(Of EventNotificationStructure))


    ''' <summary>
    ''' The Friend modifier limits direct calls to this assembly, but code outside it can still
    ''' subscribe through the IObservable interface. A Nothing observer gets Nothing back.
    ''' Subscribing the same observer twice adds it only once but returns two Unsubscribers, and
    ''' either one removes it.
    ''' </summary>
    Friend Function Subscribe(observer As IObserver(Of EventNotificationStructure)) As IDisposable Implements IObservable(Of EventNotificationStructure).Subscribe
        If observer Is Nothing Then Return Nothing
        If Not _Observers.Contains(observer) Then _Observers.Add(observer)
        Return New Unsubscriber(_Observers, observer)
    End Function

    ''' <summary>
    ''' Sends a notification to any registered subscribers.  If a null value is given, the subscribers' OnError methods are called with a 
    ''' NotificationUnknownException.
    ''' </summary>
    ''' <param name="notification"></param>
    Public Sub SendNotification(notification As EventNotificationStructure?)

        ' The list is copied first, so an observer that unsubscribes during delivery does not
        ' change the collection being iterated. Each observer's exception is swallowed, so one
        ' failing observer still lets the rest receive the notification.
        _Observers.ToList.ForEach(Sub(o)
                                      If notification Is Nothing Then
                                          Try
                                              o.OnError(New NotificationUnknownException)
                                          Catch ex As Exception

                                          End Try
                                      Else
                                          Try
                                              o.OnNext(notification.Value)
                                          Catch ex As Exception

                                          End Try
                                      End If
                                  End Sub)

    End Sub

    Public Sub Shutdown()
        ' This snapshot is needed because an EventSubscriber's OnCompleted calls Unsubscribe,
        ' which removes it from _Observers while the loop runs. The Contains check then skips any
        ' observer that an earlier observer's OnCompleted has already removed.
        Dim obs = _Observers.ToArray
        For Each observer In obs
            If _Observers.Contains(observer) Then observer.OnCompleted()
        Next
        ' The list is cleared after the loop, so a second Shutdown finds no observers and
        ' completes nothing.
        _Observers.Clear()
    End Sub




    Friend Class Unsubscriber
        Implements IDisposable

        ''' <summary>
        ''' This field holds the notifier's own list rather than a copy, which lets Dispose remove
        ''' the observer from the live subscription set.
        ''' </summary>
        Private ReadOnly _Observers As List(Of IObserver(Of EventNotificationStructure))
        Private ReadOnly _Observer As IObserver(Of EventNotificationStructure)

        Public Sub New(observers As List(Of IObserver(Of EventNotificationStructure)), observer As IObserver(Of EventNotificationStructure))
            Me._Observers = observers
            Me._Observer = observer
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The Contains check makes repeated Dispose calls do nothing after the first.
            If Me._Observer IsNot Nothing AndAlso Me._Observers.Contains(Me._Observer) Then Me._Observers.Remove(Me._Observer)
        End Sub

    End Class


    Public Class NotificationUnknownException
        Inherits Exception

        ''' <summary>
        ''' Because the constructor is Friend, only this assembly can create the exception.
        ''' SendNotification uses it to signal a Nothing notification, and it carries no message or
        ''' inner exception.
        ''' </summary>
        Friend Sub New()

        End Sub

    End Class

End Class


''' <summary>
''' Adapts the three IObserver callbacks into events, so listeners attach handlers instead of
''' implementing IObserver themselves.
''' </summary>
Public Class EventSubscriber
    Implements IObserver(Of EventNotificationStructure)

    ''' <summary>
    ''' Only the most recent Subscribe result is kept here, so Unsubscribe releases just the last
    ''' provider subscribed to.
    ''' </summary>
    Private _UnSubscriber As IDisposable

    Public Overridable Sub Subscribe(provider As IObservable(Of EventNotificationStructure))
        If provider IsNot Nothing Then
            _UnSubscriber = provider.Subscribe(Me)
        End If
    End Sub


    Public Event OnCompletedEvent(sender As EventSubscriber, e As EventArgs)

    Public Overridable Sub OnCompleted() Implements IObserver(Of EventNotificationStructure).OnCompleted
        ' Listeners are notified before the subscription is released, and the handlers receive
        ' Nothing as the EventArgs.
        RaiseEvent OnCompletedEvent(Me, Nothing)
        Me.Unsubscribe()
    End Sub

    Public Class ErrorEventArgs
        Inherits EventArgs
        Public Sub New(e As Exception)
            Exception = e
        End Sub

        Public Exception As Exception
    End Class

    ''' <summary>
    ''' This event is declared with the base EventArgs type, so handlers must cast e to
    ''' ErrorEventArgs to read the exception.
    ''' </summary>
    Public Event OnErrorEvent(sender As EventSubscriber, e As EventArgs)

    Public Overridable Sub OnError(e As Exception) Implements IObserver(Of EventNotificationStructure).OnError
        RaiseEvent OnErrorEvent(Me, New ErrorEventArgs(e))
    End Sub

    Public Class OnNextEventEventArgs
        Inherits EventArgs
        Public Sub New(notification As EventNotificationStructure)
            Me.Notification = notification
        End Sub

        Public Notification As EventNotificationStructure
    End Class

    Public Event OnNextEvent(sender As EventSubscriber, e As OnNextEventEventArgs)

    Public Overridable Sub OnNext(value As EventNotificationStructure) Implements IObserver(Of EventNotificationStructure).OnNext
        RaiseEvent OnNextEvent(Me, New OnNextEventEventArgs(value))
    End Sub

    Public Overridable Sub Unsubscribe()
        ' The null-conditional makes calling this before Subscribe, or after a Nothing provider,
        ' do nothing.
        _UnSubscriber?.Dispose()
    End Sub

End Class
