' Manages the engine's item lists and its split-manager link. It sends social messages to every
' external connection and to the split manager, and writes split break and group lengths into the
' full log unless the engine is in standby. It keeps the active and completing item lists free of
' duplicates. Most engine work is deferred: the Request methods only set flags, and most also
' signal _EngineWorkRequested, leaving the processing to the code that reads those flags.
' ChangeToStandbyMode ties these together: it sets standby state, finishes the engine loop,
' restores dropped items, clears the lists and raises ModeChangedEvent.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports System.Threading
Imports GaldeLio.MyriadPlayoutCore6.Connections.RtAudio
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.SecurityLogging
Imports System.Runtime.InteropServices
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.HardCore6
Imports GaldeLio.Security6.BrasClaims
Imports GaldeLio.MyriadDatabaseCore6.NetworkingData
Imports GaldeLio.MyriadDatabaseCore6.FeedKeeper
Imports GaldeLio.MyriadPlayoutCore6.Connections.FeedKeeper
Imports GaldeLio.IlmClientV2.Models
Imports GaldeLio.HardCore6.Clients.Services
Imports GaldeLio.MyriadDatabaseCore6.Snapshots
Imports GaldeLio.IlmClientV2.Models.LogEntities
Imports GaldeLio.IlmClientV2.Models.SpotEntities
Imports GaldeLio.MyriadDatabaseCore6.Generators

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae

#Region "Fields and Properties"



#End Region

    ''' <summary>
    ''' Sends social messages to the ILM or the network to feedkeeper
    ''' </summary>
    Public Function SendSocialMessage(reference As String, message As String) As Boolean

        ' The async sends are not awaited, so the loop hands the message to each connection
        ' without waiting for delivery.
        For Each conn As IMyriadConnection In ExternalConnections
            conn.SendSocialMessageAsync(reference, message, SendSocialMessageSourceEnum.QAE)
        Next

        ' The split manager connection is optional; when it is Nothing only the external
        ' connections receive the message.
        If SplitManagerConnection IsNot Nothing Then
            SplitManagerConnection.SendSocialMessageAsync(reference, message, SendSocialMessageSourceEnum.QAE)
        End If

        ' The result is True whatever happened, even when there are no connections at all.
        Return True

    End Function


#Region "Connections"

    ' ReSharper disable once InconsistentNaming
    Private WithEvents _SplitManagerConnection As ISplitManager


    ''' <summary>
    ''' The setter is private, so only this class can swap the split manager; because the field is
    ''' WithEvents, assigning it also moves the event handlers below to the new instance.
    ''' </summary>
    Public Property SplitManagerConnection() As ISplitManager
        Get
            Return _SplitManagerConnection
        End Get
        Private Set(ByVal value As ISplitManager)
            ' The Nothing check comes first, so assigning Nothing while the field is already
            ' Nothing still assigns and raises PropertyChanged; only a non-null field equal to the
            ' new value suppresses the notification.
            If (_SplitManagerConnection Is Nothing OrElse Not (_SplitManagerConnection.Equals(value))) Then
                _SplitManagerConnection = value
                NotifyPropertyChanged("SplitManagerConnection")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handles SplitBreaksInformation. If FullLog, the args or BreakInfos are missing, it exits
    ''' before counting anything; in standby the lengths are not written but the breaks are still
    ''' counted.
    ''' </summary>
    Private Sub _SplitManagerConnection_AdvertBreaksInformation(sender As ISplitManager, e As SplitBreakInfoEventArgs) Handles _SplitManagerConnection.SplitBreaksInformation
        If FullLog Is Nothing OrElse e Is Nothing OrElse e.BreakInfos Is Nothing Then Exit Sub

        If _QaeState.Mode <> QaeModeEnum.Standby Then
            For Each item As SplitBreak In e.BreakInfos
                ' Breaks whose date is still Date.MinValue are skipped. For example, 3 infos with
                ' one unset date write 2 lengths but still add 3 to the counter below.
                If item.BreakDateTimeUtc > Date.MinValue Then FullLog.WriteSplitBreakLength(item, _SilentMode)
            Next
        End If

        ' Interlocked.Add makes the increment atomic, since these events can arrive on a different
        ' thread from the one reading the counter.
        Interlocked.Add(SplitLengthsRequest.NumberBreaksReceived, e.BreakInfos.Count)
    End Sub


    ''' <summary>
    ''' Group lengths are applied relative to the engine's current MainItemSequence, and groups with
    ''' GroupId of zero or less are skipped but still counted.
    ''' </summary>
    Private Sub _SplitManagerConnection_SplitGroupsInformation(sender As ISplitManager, e As SplitGroupInfoEventArgs) Handles _SplitManagerConnection.SplitGroupsInformation
        If FullLog Is Nothing OrElse e.GroupInfos Is Nothing Then Exit Sub

        If _QaeState.Mode <> QaeModeEnum.Standby Then
            For Each item As SplitGroup In e.GroupInfos
                If item.GroupId > 0 Then FullLog.SetSplitGroupLength(_QaeState.MainItemSequence, item, _SilentMode)
            Next
        End If

        Interlocked.Add(SplitLengthsRequest.NumberGroupsReceived, e.GroupInfos.Count)
    End Sub


#End Region


    ''' <summary>
    ''' Null and duplicate items are ignored, so the active list holds each item at most once.
    ''' </summary>
    Private Sub AddItemToActiveItems(item As QaeBaseItem)
        Const _METHOD As String = "QnxtAudioEngine.AddItemToActiveItems"

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodEntry:=True))

        If item Is Nothing Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="no item supplied"))
            Return
        End If

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodDetails:=True, message:=$"Item: {item.ToString()}"))

        If _ActiveItems.Contains(item) Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Already in active items list"))
            Return
        End If

        Try
            _ActiveItems.AddItem(item)
        Catch ex As Exception

        End Try

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Success"))
    End Sub

    ''' <summary>
    ''' Only indexes from 0 to ItemsCount minus 1 are accepted; with 3 active items, index 3 or -1
    ''' returns without changing anything.
    ''' </summary>
    Private Sub ReplaceActiveItem(index As Integer, newItem As QaeBaseItem)
        Const _METHOD As String = "QnxtAudioEngine.ReplaceActiveItem"

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodEntry:=True, message:=$"index: {index}"))

        If index < 0 Or index >= _ActiveItems.ItemsCount Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="invalid index number"))
            Return
        End If

        Try
            _ActiveItems.ReplaceItemAt(index, newItem)
        Catch ex As Exception

        End Try

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Success"))

    End Sub

    ''' <summary>
    ''' When the item is not itself active, any active item that holds it as SecondaryQaeItem
    ''' (matched by reference) has that link cleared. That detaches an item that lived only as a
    ''' secondary, and the method then returns without removing anything.
    ''' </summary>
    Public Sub RemoveItemFromActiveItems(item As QaeBaseItem)
        Const _METHOD As String = "QnxtAudioEngine.RemoveItemFromActiveItems"

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodEntry:=True))

        If item Is Nothing Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="No item supplied"))
            Return
        End If

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodDetails:=True, message:=$"Item: {item.ToString()}"))

        If Not _ActiveItems.Contains(item) Then
            For Each an_item In _ActiveItems.GetAllItems
                If an_item.SecondaryQaeItem Is item Then
                    an_item.SecondaryQaeItem = Nothing
                End If
            Next
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Item is not in active items list"))
            Return
        End If

        Try
            _ActiveItems.RemoveItem(item)
        Catch ex As Exception

        End Try

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Success"))

    End Sub


    ''' <summary>
    ''' Declared WithEvents so QaeItemStateChangeEvent from the list reaches the handler below;
    ''' assigning a new list through the property rewires that handler.
    ''' </summary>
    Private WithEvents _CompletingItems As CompletingQaeItems
    ' ReSharper disable once InconsistentNaming

    Public Property CompletingItems() As CompletingQaeItems
        Get
            Return _CompletingItems
        End Get
        Set(ByVal value As CompletingQaeItems)
            ' As with the split manager, a Nothing field always takes the new value and notifies,
            ' even when the value is also Nothing.
            If (_CompletingItems Is Nothing OrElse Not (_CompletingItems.Equals(value))) Then
                _CompletingItems = value
                NotifyPropertyChanged("CompletingItems")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only Completed changes act, and only by setting the removal flag; the actual removal happens
    ''' later where that flag is read.
    ''' </summary>
    Private Sub _CompletingItems_QaeItemStateChangeEvent(ByVal sender As QaeBaseItem, ByVal e As QaeBaseItem.StateChangeEventArgs) Handles _CompletingItems.QaeItemStateChangeEvent
        Select Case e.ChangeType
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.Completed
                RequestRemoveCompletedItems()
        End Select
    End Sub

    ''' <summary>
    ''' Waiting-for-go placeholders never enter the completing list, and duplicates are rejected.
    ''' </summary>
    Private Sub AddItemToCompletedItems(item As QaeBaseItem)
        Const _METHOD As String = "QnxtAudioEngine.AddItemToCompletedItems"

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodEntry:=True))

        If item Is Nothing Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="no item supplied"))
            Return
        End If

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodDetails:=True, message:=$"Item: {item.ToString()}"))

        'dummy items do not need to be moved on
        If TypeOf item Is QaeWaitingForGoItem Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Dummy item, so no work to do"))
            Return
        End If

        ' _CompletingItems must already be assigned, because this check runs outside the Try
        ' block.
        If _CompletingItems.Contains(item) Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Already in completing items list"))
            Return
        End If

        Try
            _CompletingItems.AddItem(item)
        Catch ex As Exception

        End Try

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Success"))
    End Sub

    ''' <summary>
    ''' Mirrors RemoveItemFromActiveItems for the completing list, but without clearing secondary
    ''' links.
    ''' </summary>
    Private Sub RemoveItemFromCompletedItems(item As QaeBaseItem)
        Const _METHOD As String = "QnxtAudioEngine.RemoveItemFromCompletedItems"

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodEntry:=True))

        If item Is Nothing Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="No item supplied"))
            Return
        End If

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodDetails:=True, message:=$"Item: {item.ToString()}"))

        If Not _CompletingItems.Contains(item) Then
            QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Item is not in completing items list"))
            Return
        End If

        Try
            _CompletingItems.RemoveItem(item)
        Catch ex As Exception

        End Try

        QaeDebug.Write(New DebugMessage(DebugMode.Engine, _METHOD, methodExit:=True, message:="Success"))

    End Sub


    ''' <summary>
    ''' The timestamp is set only on the first request while the flag is clear, so it records the
    ''' oldest pending request. Repeated calls still signal the engine each time.
    ''' </summary>
    Private Sub RequestStartNextItem()
        ' mark the engine loop to start the next item
        If Not _StartNextItemRequested Then
            _StartNextItemRequestedDateTimeUtc = Date.UtcNow
            _StartNextItemRequested = True
        End If

        _EngineWorkRequested.Set()
    End Sub

    ''' <summary>
    ''' Unlike the other request methods, this does not signal _EngineWorkRequested, so the removal
    ''' waits until the engine wakes for another reason.
    ''' </summary>
    Private Sub RequestRemoveCompletedItems()
        _RemoveCompletedItemsRequested = True
    End Sub

    ''' <summary>
    ''' The last caller's flag wins. If this is called with True and then with False before the
    ''' engine processes it, the pending request carries False.
    ''' </summary>
    Private Sub RequestUpdateActiveItems(logHasChanged As Boolean)
        _UpdateActiveItemsRequestLogHasChanged = logHasChanged
        _UpdateActiveItemsRequested = True
        _EngineWorkRequested.Set()
    End Sub

    ''' <summary>
    ''' forceCue is overwritten the same way, so only the latest value is seen by the engine.
    ''' </summary>
    Private Sub RequestCheckEnoughMediaItemsFullyCued(forceCue As Boolean)
        _CheckEnoughMediaItemsFullyCuedForceCue = forceCue
        _CheckEnoughMediaItemsFullyCuedRequested = True
        _EngineWorkRequested.Set()
    End Sub

    Private Sub RequestUpdateLogItemTiming(params As UpdateLogItemTimingParams, runDelayed As Boolean)
        SetupRequestUpdateLogItemTiming(params:=params, runDelayed:=runDelayed)
        _EngineWorkRequested.Set()
    End Sub

    ''' <summary>
    ''' Kept separate from RequestUpdateLogItemTiming so callers can queue the timing update without
    ''' waking the engine. The params object replaces any earlier pending one.
    ''' </summary>
    Private Sub SetupRequestUpdateLogItemTiming(params As UpdateLogItemTimingParams, runDelayed As Boolean)
        _UpdateLogItemTimingRequestParams = params

        ' A forced recalculation also marks split lengths as needed, so fresh break and group
        ' lengths are requested alongside the timing pass.
        If params.ForceRecalculate Then SplitLengthsRequest.LengthsNeeded = SplitLengthsRequestStructure.LengthsNeededEnum.Needed
        _UpdateLogItemTimingRunDelayed = runDelayed
        _UpdateLogItemTimingRequested = True
    End Sub

    ''' <summary>
    ''' Marked obsolete as an error, so any code calling it fails to compile; the body only returns
    ''' False.
    ''' </summary>
    <Obsolete("This has not been implemented", True)>
    Function CheckOverridePlayerCommand(playerNo As Integer, ByRef playerMode As MediaPlayerState.StatusEnum) As Boolean Implements IQae.CheckOverridePlayerCommand
        Return False
    End Function

    ''' <summary>
    ''' The steps run in a fixed order: flag the change, record metrics, cancel transfers, set
    ''' standby, finish the engine loop, restore dropped items, clear lists, then notify listeners.
    ''' </summary>
    Public Sub ChangeToStandbyMode(ByVal reason As IQae.ChangeModeReasonEnum, clearNonRunningItems As Boolean) Implements IQae.ChangeToStandbyMode
        Const _METHOD As String = "QnxtAudioEngine.ChangeToStandbyMode"

        QaeDebug.Write(New DebugMessage(DebugMode.Summary, _METHOD, methodEntry:=True, message:=$"reason: {reason.ToString()}"))

        ' This stays True for the whole method and is reset only at the end.
        _IsChangingMode = True

        'metrics?
        Dim eventProps As New Dictionary(Of String, String)
        ' The metrics record the mode as it was before the change, because SetStateMode runs after
        ' this.
        eventProps("qaeMode") = QaeState.Mode.ToString
        eventProps("requestedMode") = QaeModeEnum.Standby.ToString
        eventProps("changeModeReason") = reason.ToString
        MetricsWatcher.TrackEvent("ChangeMode", eventProps, Nothing)

        ' Outgoing transfers are cancelled unless the change was caused by an engine error.
        If reason <> IQae.ChangeModeReasonEnum.QaeError AndAlso Me.ActiveQaeTransfersOut.Count > 0 Then
            Me.CancelSmartTransferAsync()
        End If

        SetStateMode(QaeModeEnum.Standby)

        ' Standby is set before the engine loop is finished, so the loop already sees standby
        ' mode.
        FinishEngineLoopAsync()

        ' In SegEditMode, restoring dropped items and clearing the fallback list are both skipped.
        If Not SegEditMode Then
            'save any dropped auto filled items
            'get the item sequence of the first item
            Dim fromItemSequence As LogItemSequence = (From item As QaeBaseItem In _ActiveItems.GetAllItems
                                                       Where item IsNot Nothing AndAlso item.LogItem.Reference > 0
                                                       Select item.LogItem.ItemSequence).FirstOrDefault()
            ' The sequence comes from the first active item with a positive log reference. The
            ' restore runs only when that sequence has a positive SequenceBase.
            If fromItemSequence.SequenceBase > 0 Then
                Dim _reason As String = "Removing AutoFade and Restoring from " & fromItemSequence.ToString
                QaeDebug.Write(New DebugMessage(DebugMode.Summary, _METHOD, methodDetails:=True, message:=_reason))
                ' The station's DeleteAutoFilledItemsFromLiveHours setting is passed through to
                ' decide how auto-filled items are treated.
                RemoveAutoFadeAndRestoreDroppedAsync(fromItemSequence, FullLog.StationSettings.AutoTrim.DeleteAutoFilledItemsFromLiveHours, True)
            End If

            ClearFallbackListOnEngineAsync()
        End If

        QaeDebug.Write(New DebugMessage(DebugMode.Summary, _METHOD, methodDetails:=True, message:="Clear QAE Lists"))

        ClearActiveItems(reason:=reason, startContinuousLoop:=True, clearNonRunningItems:=clearNonRunningItems)

        'clear marked dones
        Task.Run(Sub() ProcessMarkDoneQueueAsync())
        ProcessMarkDoneQueueAsync()


        QaeDebug.Write(New DebugMessage(DebugMode.Summary, _METHOD, methodDetails:=True, message:="Raising ModeChangedEvent"))
        ' Listeners are notified only after the lists have been cleared and the mark-done queue
        ' has been started.
        RaiseEvent ModeChangedEvent(Me, New ModeChangedEventArgs(QaeModeEnum.Standby, reason))
        If Not SegEditMode Then
            ' Both the history entry and the now-playing refresh are skipped in SegEditMode.
            _Log.LogActionToHistory(ScheduledLogEventIdsEnum.DirectoryBroadcastOperatorCommand, String.Empty, String.Empty, String.Format(My.Resources.PlayoutStringResources.StandbyReason0Text, reason.ToString))
            UpdateNowPlayingInformationAsync(True, True, UpdateReasonEnum.ChangeToStandbyMode)
        End If
        ' Raised through DispatchService so the command re-evaluates CanExecute now that the mode
        ' is standby.
        DispatchService.Invoke(Sub() Me.RecalculateTimingCommand.RaiseCanExecuteChanged())
        _IsChangingMode = False
        Console.WriteLine(String.Format(My.Resources.PlayoutStringResources.QaeModeChangedTo0Text, QaeModeEnum.Standby))
        QaeDebug.Write(New DebugMessage(DebugMode.Summary, _METHOD, methodExit:=True))
    End Sub

End Class
