''' <summary>
''' Defines a notification envelope that pairs a source tag with an untyped payload, a set of
''' payload structures for media, log, recording and segue events, and an observable that broadcasts
''' envelopes to subscribers. EventNotifier keeps one observer list, and each Unsubscriber it hands
''' out holds a reference to that same list, so disposing one removes its observer from the live
''' list. Callers subscribe, push envelopes through SendNotification, and either dispose their
''' subscriptions or call Shutdown, which completes and drops every remaining observer. An exception
''' thrown by an observer during a send is swallowed, so it never stops delivery to the rest.
''' </summary>
Public Structure EventNotificationStructure
  ''' <summary>
  ''' Other is the first member, so it is value 0 and is what Source holds when the structure is
  ''' default-initialized.
  ''' </summary>
  Enum SourceEnum
    Other
    Media
    QuickRecorder
    Hardware
    MediaView
    LogView
    MediaPlayers
    MediaRecorders
    SegueEditor
    AutoPlayerView
  End Enum

  Public Source As SourceEnum
  ''' <summary>
  ''' The payload is typed Object, so it can carry any value; a structure payload is boxed, and
  ''' receivers must check its runtime type before casting.
  ''' </summary>
  Public Message As Object
  Public Sub New(ByVal source As SourceEnum, ByVal message As Object)
    Me.Source = source
    Me.Message = message
  End Sub
End Structure

Public Structure BulkItemsImportedNotificationMessage
  ''' <summary>
  ''' This is a read-only auto property, so the constructor sets it through its backing field
  ''' _FilesImported.
  ''' </summary>
  Public ReadOnly Property FilesImported As List(Of MyriadDatabaseCore6.MyriadMedia.ImportFileDetailsClass)
  Public Sub New(ByVal items As List(Of MyriadDatabaseCore6.MyriadMedia.ImportFileDetailsClass))
    _FilesImported = items
  End Sub
End Structure

Public Structure RecordingSavedNotificationMessage
  Public MediaId As Integer
  Public Sub New(ByVal mediaId As Integer)
    Me.MediaId = mediaId
  End Sub
End Structure

Public Structure LogItemSavedNotificationMessage
  Public Sequence As MyriadDatabaseCore6.LogItemSequence
  Public StationId As Integer
  Public Sub New(ByVal stationId As Integer, ByVal sequence As MyriadDatabaseCore6.LogItemSequence)
    Me.Sequence = sequence
    Me.StationId = stationId
  End Sub
End Structure

Public Structure PeakFileChangedNotificationMessage
  Public MediaId As Integer
  Public Sub New(ByVal mediaId As Integer)
    Me.MediaId = mediaId
  End Sub
End Structure

Public Structure LogItemHighlitNotificationMessage
  Public StationId As Integer
  Public LogReference As Integer
  Public LogItem As MyriadDatabaseCore6.LogItem
  Public RelatedLogItems As MyriadDatabaseCore6.LogItems

  ''' <summary>
  ''' This overload leaves LogItem and RelatedLogItems as Nothing, so receivers get only the numeric
  ''' reference.
  ''' </summary>
  Public Sub New(ByVal stationId As Integer, ByVal reference As Integer)
    Me.StationId = stationId
    Me.LogReference = reference
  End Sub

  Public Sub New(ByVal stationId As Integer, ByVal item As MyriadDatabaseCore6.LogItem)
    Me.StationId = stationId
    Me.LogItem = item
    ' For a null item, LogReference keeps its default of 0.
    If item IsNot Nothing Then
      Me.LogReference = item.Reference
    End If
  End Sub

  Public Sub New(ByVal stationId As Integer, ByVal item As MyriadDatabaseCore6.LogItem, ByVal relatedItems As MyriadDatabaseCore6.LogItems)
    Me.StationId = stationId
    Me.LogItem = item
    If item IsNot Nothing Then
      Me.LogReference = item.Reference
    End If
    Me.RelatedLogItems = relatedItems
  End Sub
End Structure

Public Structure MediaItemSelectedNotificationMessage
  Public StationId As Integer
  Public MediaId As Integer
  Public MediaItem As MyriadMediaEngineCore6.MediaItem
  Public MediaItemVm As MyriadDatabaseCore6.MediaItemViewModel
  Public LogItem As MyriadDatabaseCore6.LogItem

  ''' <summary>
  ''' StationId stays 0 here; the other overloads take it explicitly.
  ''' </summary>
  Public Sub New(ByVal mediaId As Integer)
    Me.MediaId = mediaId
  End Sub

  Public Sub New(ByVal mediaId As Integer, ByVal stationId As Integer)
    Me.StationId = stationId
    Me.MediaId = mediaId
  End Sub

  Public Sub New(ByVal mediaItem As MyriadMediaEngineCore6.MediaItem, ByVal stationId As Integer)
    Me.MediaItem = mediaItem
    If mediaItem IsNot Nothing Then
      Me.MediaId = mediaItem.MediaId
    End If
    Me.StationId = stationId
  End Sub

  Public Sub New(ByVal logItem As MyriadDatabaseCore6.LogItem, ByVal stationId As Integer)
    Me.LogItem = logItem
    ' The null-conditional keeps a null logItem from throwing: MediaItem becomes Nothing and
    ' MediaId stays 0.
    Me.MediaItem = logItem?.MediaItem
    If Me.MediaItem IsNot Nothing Then
      Me.MediaId = Me.MediaItem.MediaId
    End If
    Me.StationId = stationId
  End Sub

  Public Sub New(ByVal mediaItemVm As MyriadDatabaseCore6.MediaItemViewModel, ByVal stationId As Integer)
    Me.MediaItemVm = mediaItemVm
    ' A null view model leaves both MediaId (0) and MediaItem (Nothing) unset.
    If mediaItemVm IsNot Nothing Then
      Me.MediaId = mediaItemVm.MediaId
      Me.MediaItem = mediaItemVm?.MediaItem
    End If
    Me.StationId = stationId
  End Sub
End Structure

Public Structure JumpToMediaIdRequestNotificationMessage
  Public StationId As Integer
  Public MediaId As Integer
  Public Sub New(ByVal mediaId As Integer)
    Me.MediaId = mediaId
  End Sub
  Public Sub New(ByVal mediaId As Integer, ByVal stationId As Integer)
    Me.StationId = stationId
    Me.MediaId = mediaId
  End Sub
End Structure

Public Structure SegueSavedNotificationMessage
  Public StationId As Integer
  Public ItemSequences As List(Of MyriadDatabaseCore6.LogItemSequence)
  Public Sub New(ByVal stationId As Integer, ByVal sequences As List(Of MyriadDatabaseCore6.LogItemSequence))
    Me.StationId = stationId
    Me.ItemSequences = sequences
  End Sub
End Structure

Public Structure SegueUserActiveNotificationMessage
  Public StationId As Integer
  Public Sub New(ByVal stationId As Integer)
    Me.StationId = stationId
  End Sub
End Structure

Public Class EventNotifier
  Implements IObservable(Of EventNotificationStructure)

  Private Shadows ReadOnly _Observers As New List(Of IObserver(Of EventNotificationStructure))()

  Friend Function Subscribe(observer As IObserver(Of EventNotificationStructure)) As IDisposable Implements IObservable(Of EventNotificationStructure).Subscribe
    ' A null observer gets Nothing rather than an Unsubscriber, so a caller that disposes the
    ' result must check it first.
    If observer Is Nothing Then Return Nothing
    ' Subscribing the same observer twice keeps a single entry, but each call returns a new
    ' Unsubscriber, and disposing any one of them removes that entry.
    If Not _Observers.Contains(observer) Then _Observers.Add(observer)
    Return New Unsubscriber(_Observers, observer)
  End Function

  ''' <summary>
  ''' Nothing is a valid argument: each observer then receives OnError with a
  ''' NotificationUnknownException instead of OnNext.
  ''' </summary>
  Public Sub SendNotification(ByVal notification As EventNotificationStructure?)
    ' ToList iterates over a snapshot, so an observer that disposes its subscription inside a
    ' callback does not break the enumeration; it still receives the current notification.
    _Observers.ToList().ForEach(
              Sub(o)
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
    ' The array snapshot allows removal during the loop, and the Contains check skips any observer
    ' that an earlier OnCompleted callback has already unsubscribed.
    For Each observer In _Observers.ToArray()
      If _Observers.Contains(observer) Then observer.OnCompleted()
    Next
    ' After Clear, Dispose on any outstanding Unsubscriber finds nothing to remove and does
    ' nothing.
    Me._Observers.Clear()
  End Sub

  Friend Class Unsubscriber
    Implements IDisposable

    ''' <summary>
    ''' This is the notifier's own list instance, not a copy, so removals here change who
    ''' SendNotification reaches.
    ''' </summary>
    Private Shadows ReadOnly _Observers As List(Of IObserver(Of EventNotificationStructure))
    Private ReadOnly _Observer As IObserver(Of EventNotificationStructure)

    Public Sub New(ByVal observers As List(Of IObserver(Of EventNotificationStructure)), ByVal observer As IObserver(Of EventNotificationStructure))
      Me._Observers = observers
      Me._Observer = observer
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Repeated Dispose calls are harmless because the observer is removed only while it is still
      ' present.
      If _Observer IsNot Nothing AndAlso _Observers.Contains(_Observer) Then
        _Observers.Remove(_Observer)
      End If
    End Sub
  End Class

  Public Class NotificationUnknownException
    Inherits Exception
    ''' <summary>
    ''' The constructor is Friend, so only code in this assembly can create the exception; it
    ''' carries the base default message.
    ''' </summary>
    Friend Sub New()

    End Sub

  End Class
End Class

''' <summary>
''' The bracketed members escape Visual Basic keywords so that they can be used as member names.
''' </summary>
Public Enum XmlMemberInfoTypeEnum
  Unknown
  [Class]
  Method
  [Enum]
  EnumMember
  [Property]
  Field
End Enum
