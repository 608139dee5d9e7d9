Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.Hardware
<DataContract>
Public Class QaeCommandItem
    Inherits QaeBaseItem

    Public Sub New(logItem As LogItem, qae As QnxtAudioEngine)
        MyBase.New(QaeItemTypeEnum.CommandItem, logItem, qae)

        ' Command items cannot be paused and carry no duration.
        _IsPausable = False
        Me.HasDuration = False

    End Sub
    '----------------------------------------------------
    Protected Friend Overrides Sub DoCompletedWork()
    End Sub

    '----------------------------------------------------
    Private WithEvents _CommandExecutioner As ExecutionerBase
    ''' <summary>
    ''' Only the Completed status is acted on; a failed result flags CommandProcessing on the log
    ''' item before the item is completed.
    ''' </summary>
    Private Sub _CommandExecutioner_StatusChanged(sender As ExecutionerBase, e As ExecutionerBase.StatusEventArgs) Handles _CommandExecutioner.StatusChanged
        ___BRDebug.Append($"Command Executioner Status change '{e.Status}' for {ToString()}", DebugMode.Debug_Message__Highest)
        If e.Status = ExecutionerBase.StatusEnum.Completed Then
            If sender.Result.IsSuccess = False Then
                ParentQae.FullLog.SetItemFailureCodeAsync(LogItem.ItemSequence, LogItemFailureCodeFlags.CommandProcessing)
            End If
            Me.SetItemCompleted()
        End If
    End Sub

    '----------------------------------------------------
    Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
        ' Starts as FatallyFailed, so every early return below reports a fatal cue failure.
        Dim result = CueResultEnum.FatallyFailed

        Dim qae As QnxtAudioEngine = Me.ParentQae
        Select Case Me.LogItem.ItemType
            Case MyriadItemTypes.Command
                If qae.CommandProcessor Is Nothing Then
                    Return result
                Else
                    If Me.LogItem.MediaId = 0 Then
                        Return result
                    End If
                    If Me.LogItem.MediaItem Is Nothing Then
                        ' The media item is loaded only when absent; a failed read leaves it
                        ' Nothing, and the cue then fails.
                        Me.LogItem.MediaItem = (Await qae.MyriadDatabase.MediaBasic.ReadItemAsync(Me.LogItem.MediaId))?.Result
                    End If
                    If Me.LogItem.MediaItem Is Nothing Then
                        Return result
                    Else
                        If String.IsNullOrWhiteSpace(Me.LogItem.MediaItem.CommandText) Then
                            Return result
                        ElseIf Me.LogItem.MediaItem.IsValidForDateTime(Me.LogItem.SequenceBaseDateTimeUtc) = False Then
                            Return result
                        End If
                    End If
                End If
            Case MyriadItemTypes.Atem
                If qae.HardwareManager Is Nothing Then
                    Return result
                End If
            Case MyriadItemTypes.Spot, MyriadItemTypes.Silence
                ' Spot and Silence items need seg edit mode, a split manager connection, or at
                ' least one external connection.
                If Not qae.SegEditMode AndAlso qae.SplitManagerConnection Is Nothing AndAlso (qae.ExternalConnections Is Nothing OrElse qae.ExternalConnections.Count = 0) Then
                    Return result
                End If
        End Select
        'Cue any secondary item
        If Me.SecondaryQaeItem IsNot Nothing Then
            Await Me.SecondaryQaeItem.CueAsync(level)
        End If
        qae = Nothing

        Me.CueLevel = level
        ' Only a full cue counts as success; lower cue levels report TemporaryFailure so the cue
        ' can be repeated.
        result = If(Me.CueLevel = CueLevelEnum.FullyCued, CueResultEnum.Success, CueResultEnum.TemporaryFailure)

        Return result

    End Function

    '----------------------------------------------------
    Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
        Dim result As CueResultEnum

        'Log
        ___BRDebug.EnterMethod($"{ToString()}")
        'Check we have a log item assigned
        If Me.LogItem Is Nothing Then
            ___BRDebug.ExitMethod($"failed - no LogItem")
            Return CueResultEnum.FatallyFailed
        End If
        'Record start
        Me.StartDateTimeUtc = Date.UtcNow
        Me.HasStarted = QaeItemHasStartedEnum.FullyStarted
        Dim cmdItemResult As Boolean = False

        'Log item
        Dim _item = Me._LogItem
        ' The command branch always asks for the next item to play, whatever the engine mode.
        If _item.ItemType = MyriadItemTypes.Command Then
            ' Execute commands only when invoked explicitly at playout only.
            If Me.ParentQae.CommandProcessor IsNot Nothing AndAlso _item.MediaItem?.CommandText IsNot Nothing Then
                'kick off internal send
                Dim _exec = Me.ParentQae.CommandProcessor.PerformMediaItemCommand(_item.MediaItem,
                                                                           Commands.ProcessorBase.CommandSourceEnum.QAE,
                                                                                 _item.Reference)

                If _exec IsNot Nothing Then
                    'record the result, if a network response this will need to be async
                    'this is something from HARD CODED days and needs resetting to the new more Abstracted System
                    If _exec.Status = Commands.ExecutionerBase.StatusEnum.Completed Then
                        ___BRDebug.Append($"Command Executioner immediately returned '{_exec.Result.Result}'", DebugMode.Debug_Message__Highest)
                        cmdItemResult = (_exec.Result.Result = PerformResult.ResultEnum.Success)

                        If Not cmdItemResult Then
                            Me.ParentQae.FullLog.SetItemFailureCodeAsync(Me.LogItem.ItemSequence, LogItemFailureCodeFlags.CommandProcessing)
                        End If

                        'Immediately play next item
                        Me.CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, True)

                        'Mark this item complete
                        Me.SetItemCompletedDelay()

                    Else
                        ' The outcome is not known yet, so it counts as success for now; a failure
                        ' is flagged later by the StatusChanged handler.
                        cmdItemResult = True
                        'if an external send it might not be complete - so capture the executioner
                        'and delay playing of the next item until a result has been returned
                        ___BRDebug.Append($"Command Executioner cached for delayed return", DebugMode.Debug_Message__Highest)
                        ' Storing the executioner wires up its StatusChanged handler, so a later
                        ' completion records any failure and completes this item.
                        Me._CommandExecutioner = _exec 'Capture for storage
                        'Immediately play next item
                        Me.CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, True)
                        ' Re-checked after capture because the executioner can complete after the
                        ' check above but before it was stored, and then the handler would not
                        ' fire.
                        If _exec.Status = Commands.ExecutionerBase.StatusEnum.Completed Then
                            'Mark this item complete
                            Me.SetItemCompletedDelay()
                        End If
                    End If
                Else
                    'No executioner returned - still play next item
                    Me.CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, True)
                    'Mark this item complete
                    Me.SetItemCompletedDelay()
                End If
            Else
                ' With no processor or no command text, the item still advances and completes, but
                ' the play reports TemporaryFailure.
                cmdItemResult = False
                'Immediately play next item
                Me.CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, True)
                'Mark this item complete
                Me.SetItemCompletedDelay()
            End If
        Else
            Select Case _item.ItemType
                Case MyriadItemTypes.Atem
                    'Check for hardware manager
                    If Me.ParentQae.HardwareManager IsNot Nothing Then
                        'Get info from item
                        Dim hlAddr As New HardwareManagerBase.LineAddress(CInt(_item.Information(1) \ 100), CInt(_item.Information(1) Mod 100))
                        ' The line address is split from Information(1) as hundreds and remainder,
                        ' e.g. 1203 gives (12, 3); the request is given one second.
                        cmdItemResult = Await Me.ParentQae.HardwareManager.SetHardwareLineAsync(hlAddr, CType(_item.Information(2), GaldeLio.HardCoreClient6.HardwareLineStateEnum), TimeSpan.FromSeconds(1))
                    End If
                Case MyriadItemTypes.Spot, MyriadItemTypes.Silence
                    'Send a social_message if appropriate
                    If Me.ParentQae.SegEditMode Then 'here, no message sent
                        ' In seg edit mode no message is sent, and the step counts as a success.
                        cmdItemResult = True
                    Else
                        cmdItemResult = Me.ParentQae.SendSocialMessage(_item.ItemReference, _item.InformationString(1))
                    End If
                Case Else
            End Select

            'Immediately play next item
            'unless the Command caries a Command to PAuse PLayout (which will need to be immediate)
            'if playout has been paused then DO NOT allow the next item to play
            Dim bPlayNext = False
            ' Non-command items let the next item play only while the engine is Playing or
            ' Prepared; in any other mode only a chained item (non-zero ChainType) continues.
            Select Case Me.ParentQae.QaeState.Mode

                Case DbCoreShared.QaeModeEnum.Playing,
                 DbCoreShared.QaeModeEnum.Prepared
                    'play item as long as the Command does not include - diagnostic_play_pause
                    bPlayNext = True

                Case Else
                    'if QAE not playing then check for chain command
                    bPlayNext = (Me.LogItem.ChainType <> LogItemChainTypeEnum.Stop)

            End Select
            Me.CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, bPlayNext)


            'Mark this item complete
            Me.SetItemCompletedDelay()
        End If

        _item = Nothing
        Await Task.CompletedTask

        ___BRDebug.ExitMethod("Success:" & cmdItemResult)
        ' A failed command, switch or message reports TemporaryFailure, never FatallyFailed; only
        ' a missing LogItem is fatal here.
        result = If(cmdItemResult, CueResultEnum.Success, CueResultEnum.TemporaryFailure)

        Return result

    End Function

    '----------------------------------------------------
    Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
        Dim result As Boolean

        'if the command itm is to play asynchronously it will also require a secondary item
        'handle the Fact that the Secondary will be Being played firstly and then the Proper PLay of the QaeCommandItem
        If Me.SecondaryPlayFirst Then
            ' When the secondary plays first, this item's own play runs only once the secondary is
            ' done, and its result decides the return value.
            Dim resTemp = Await Me.DoPlaySelfWorkAsync
            If resTemp = CueResultEnum.Success Then
                result = True
            Else
                result = False
            End If
        Else
            result = True
        End If

        Return result

    End Function

    '----------------------------------------------------
    Public Overrides ReadOnly Property IsPausable As Boolean
        Get
            Return _IsPausable
        End Get
    End Property
    Protected Overrides Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
    End Sub

    '----------------------------------------------------
    Public Overrides Property HasDuration As Boolean

End Class
