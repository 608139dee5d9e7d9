' Defines the contract for one station's log store: reading items by reference, sequence, offset
' or hour; writing, moving, copying, deleting and restoring items; recalculating hour timings;
' grouping edits into bulk changes; and writing history entries. The nested HourStartItem is the
' typed form of an hour-start log item, and it converts to and from a LogItem by packing show
' title, presenters and deck shifts into InformationString slots 1 to 3 and hour mode and asked
' year into Information slots 1 and 2. Timing recalculation takes its inputs and returns its
' results through one structure passed ByRef. Changes are reported through ItemChangedEvent and
' HoursChangedEvent, whose argument classes carry DataMember attributes for serialization.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports SecurityLogging
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface ILog

#Region "Public Members/Properties/Methods"

    ''' <summary>
    ''' The station whose log this is.
    ''' </summary>
    ReadOnly Property StationId As Integer

    ''' <summary>
    ''' Instance of MyriadDatabaseBasic that can be used to save publish objects without creating a new instance
    ''' </summary>
    ReadOnly Property MyriadDatabaseBasic As MyriadDatabaseBase

    ''' <summary>
    ''' StationInfo object for current station
    ''' </summary>
    Property StationInfo As StationInfo

    ReadOnly Property AttributesStationId As Integer

    ''' <summary>
    ''' Station settings needed by Log class
    ''' </summary>
    Property StationSettings As StationSettings

    ReadOnly Property MyriadItemTypeDetailsDictionary As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass)

    ''' <summary>
    ''' Result of ReadItemsAsync; the parameterless constructor leaves LogItems as Nothing and
    ''' EndOfLogReached False until the implementation sets them.
    ''' </summary>
    Class ReadItemsResult
        Public Property LogItems As LogItems
        Public Property EndOfLogReached As Boolean

        Public Sub New()
        End Sub

        Public Sub New(items As LogItems)
            Me.LogItems = items
        End Sub
    End Class

    ''' <summary>
    ''' Typed view of an hour-start log item; build one from a LogItem with New(LogItem) and turn it
    ''' back into one with FillLogItem or GetAsLogItem.
    ''' </summary>
    Class HourStartItem
        Public Property SequenceBase As Integer
        ''' <summary>
        ''' Reference is neither read from nor written to a LogItem by the conversions in this
        ''' class.
        ''' </summary>
        Public Property Reference As Integer = 0
        Public Property HourStartDateTimeUtc As Date
        Public Property ShowReference As String = ""
        Public Property ShowName As String = ""
        Public Property HourMode As DbCoreShared.QaeModeEnum
        Public Property HourFlags As LogItemFlagsEnum
        Public Property ShowTitle As String = ""
        ''' <summary>
        ''' Backing field for ShowPresenters; the getter creates an empty list on first read, so
        ''' callers of the property never receive Nothing.
        ''' </summary>
        Private _ShowPresenters As List(Of Integer)
        Public Property ShowPresenters() As List(Of Integer)
            Get
                If _ShowPresenters Is Nothing Then
                    _ShowPresenters = New List(Of Integer)
                End If
                Return _ShowPresenters
            End Get
            Set(value As List(Of Integer))
                ' List.Equals is reference equality, so the field is replaced whenever a different
                ' list instance is assigned; assigning Nothing clears the field and the next Get
                ' then creates a fresh empty list.
                If _ShowPresenters Is Nothing OrElse Not _ShowPresenters.Equals(value) Then
                    _ShowPresenters = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' One character per category number, from 1 upwards; each character is a digit whose bit 2
        ''' marks the Log deck as shifted and bit 1 marks the Advert deck, and a space counts as
        ''' zero.
        ''' </summary>
        Public Property ShiftsString As String = ""
        Public Sub New()

        End Sub
        ''' <summary>
        ''' A Nothing argument returns at once and leaves every property at its default.
        ''' </summary>
        Public Sub New(fromLogItem As LogItem)
            If fromLogItem Is Nothing Then
                Return
            End If

            With fromLogItem
                Me.SequenceBase = .SequenceBase
                ' The hour start time is read from SequenceBaseDateTimeUtc here, while FillLogItem
                ' writes it to ReferenceDateTimeUtc.
                Me.HourStartDateTimeUtc = .SequenceBaseDateTimeUtc
                Me.ShowName = .ItemTitle
                Me.ShowReference = .ItemReference
                Me.ShowTitle = .InformationString(1)
                ' SetPresentersFromString below also resets the list, so presenters are rebuilt
                ' only from InformationString(2).
                ShowPresenters = New List(Of Integer)
                SetPresentersFromString(.InformationString(2))
                CreatedDateTime = .CreatedDateTime
                LastModifiedDateTime = .LastModifiedDateTime
                ' Assigns the auto-property backing field directly, skipping the property setter.
                _ShiftsString = .InformationString(3)
                ' If converting Information(1) to the hour mode throws, the exception is swallowed
                ' and HourMode keeps its default value.
                Try
                    Me.HourMode = .Information(1)
                Catch ex As Exception

                End Try
                ' If Information(2) cannot be stored as a Short, the exception is swallowed and
                ' SelectedAskedYear stays Nothing.
                Try
                    Me.SelectedAskedYear = .Information(2)
                Catch ex As Exception

                End Try
                Me.HourFlags = .ItemFlags
            End With
        End Sub

        ''' <summary>
        ''' Parses a comma-separated list of presenter IDs and replaces ShowPresenters. Entries that
        ''' are not numeric, or that are numeric but not integers, are skipped; for example
        ''' "3,abc,1.5,5" gives [3, 5], because IsNumeric rejects "abc" and Convert.ToInt32 throws
        ''' on "1.5", which is caught.
        ''' </summary>
        Public Sub SetPresentersFromString(presentersString As String)
            ShowPresenters = New List(Of Integer)
            ' VB string comparison treats Nothing as an empty string, so both Nothing and "" leave
            ' the list empty.
            If presentersString > "" Then
                Dim presIdStrings() = presentersString.Split(",")
                For Each presIdString In presIdStrings
                    If IsNumeric(presIdString) Then
                        Try
                            Dim presID = Convert.ToInt32(presIdString)
                            ShowPresenters.Add(presID)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Reads the shift digit for a category and tests the bit for the item type. With
        ''' ShiftsString "0 3", category 3 gives 3, so both Log (3 And 2) and Advert (3 And 1)
        ''' return True, while category 2 is a space, Val gives 0 and both return False. A category
        ''' outside 1 to 250, or beyond the end of the string, returns False.
        ''' </summary>
        Public Function IsDeckShifted(itemType As MyriadItemTypes, categoryNumber As Integer) As Boolean
            If Not ModGeneral.IsInRange(categoryNumber, 1, 250) Then
                Return False
            End If
            If Me.ShiftsString Is Nothing Then
                Return False
            End If
            If categoryNumber > Me.ShiftsString.Length Then
                Return False
            End If
            ' Val returns 0 for a space or any other non-digit, so unset positions read as not
            ' shifted.
            Dim shiftsValue As Integer = Convert.ToInt32(Val(Me.ShiftsString.Substring(categoryNumber - 1, 1)))
            Select Case itemType
                Case MyriadItemTypes.Log
                    Return (shiftsValue And 2) <> 0
                Case MyriadItemTypes.Advert
                    Return (shiftsValue And 1) <> 0
                Case Else
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' Sets the shift bit for a category, first padding ShiftsString with spaces so that the
        ''' position exists. Starting from "", Advert on category 3 pads to three spaces, ORs 0 with
        ''' 1 and gives "  1"; Log on category 3 then ORs 1 with 2 and gives "  3".
        ''' </summary>
        Public Sub SetDeckShifted(itemType As MyriadItemTypes, categoryNumber As Integer)
            If Not ModGeneral.IsInRange(categoryNumber, 1, 250) Then
                Return
            End If
            If Me.ShiftsString Is Nothing Then
                Me.ShiftsString = ""
            End If
            ' Padding happens before the item type is checked, so other item types can still
            ' lengthen the string without setting any bit.
            Me.ShiftsString = Me.ShiftsString.PadRight(categoryNumber, " ")
            Dim currentShiftsValue As Integer = Convert.ToInt32(Val(Me.ShiftsString.Substring(categoryNumber - 1, 1)))
            Select Case itemType
                Case MyriadItemTypes.Log
                    ' The Mid statement writes the integer as text; the OR result is at most 3
                    ' when the stored digit is 0 to 3, so it fits the single character.
                    Mid(Me.ShiftsString, categoryNumber, 1) = currentShiftsValue Or 2
                Case MyriadItemTypes.Advert
                    Mid(Me.ShiftsString, categoryNumber, 1) = currentShiftsValue Or 1
            End Select
        End Sub
        ''' <summary>
        ''' This and the next four properties each test a single flag bit in HourFlags, the flags
        ''' copied from and back to the log item's ItemFlags.
        ''' </summary>
        Public ReadOnly Property IsEdited() As Boolean
            Get
                Return (HourFlags And LogItemFlagsEnum.HourEdited) = LogItemFlagsEnum.HourEdited
            End Get
        End Property
        Public ReadOnly Property IsSegEdited() As Boolean
            Get
                Return (HourFlags And LogItemFlagsEnum.HourSegEdited) = LogItemFlagsEnum.HourSegEdited
            End Get
        End Property
        Public ReadOnly Property Scheduled() As Boolean
            Get
                Return (HourFlags And LogItemFlagsEnum.HourScheduled) = LogItemFlagsEnum.HourScheduled
            End Get
        End Property
        Public ReadOnly Property IsImported() As Boolean
            Get
                Return (HourFlags And LogItemFlagsEnum.HourImported) = LogItemFlagsEnum.HourImported
            End Get
        End Property
        Public ReadOnly Property AdvertsMerged() As Boolean
            Get
                Return (HourFlags And LogItemFlagsEnum.HourAdvertsMerged) = LogItemFlagsEnum.HourAdvertsMerged
            End Get
        End Property
        Public Property CreatedDateTime As DateTime
        Public Property LastModifiedDateTime As DateTime
        Public Property SelectedAskedYear As System.Nullable(Of Short)
        Public Overrides Function ToString() As String
            ' Shows the start time converted to local time, although the stored value is UTC.
            Return $"Hour start: {HourStartDateTimeUtc.ToLocalTime}, {ShowName}, {HourMode.ToString}"
        End Function

        ''' <summary>
        ''' Instance shortcut for the shared FillLogItem.
        ''' </summary>
        Public Function FillLogItem(logItem As LogItem) As Boolean
            Return FillLogItem(Me, logItem)
        End Function

        ''' <summary>
        ''' Overwrites the hour-start fields of logItem: type HourStart, chain type Auto, sequence
        ''' index 0 and status Good, with presenters joined by commas in the format
        ''' SetPresentersFromString reads back. Always returns True.
        ''' </summary>
        Public Shared Function FillLogItem(hourStartItem As HourStartItem, logItem As LogItem) As Boolean

            With logItem
                .ItemType = MyriadItemTypes.HourStart
                .ChainType = LogItemChainTypeEnum.Auto
                .SequenceBase = hourStartItem.SequenceBase
                .SequenceIndex = 0
                .CreatedDateTime = hourStartItem.CreatedDateTime
                .LastModifiedDateTime = hourStartItem.LastModifiedDateTime
                .ReferenceDateTimeUtc = hourStartItem.HourStartDateTimeUtc
                .ItemTitle = hourStartItem.ShowName
                .ItemReference = hourStartItem.ShowReference
                .Information(1) = hourStartItem.HourMode
                .InformationString(1) = hourStartItem.ShowTitle
                .InformationString(2) = String.Join(",", hourStartItem.ShowPresenters)
                .InformationString(3) = hourStartItem.ShiftsString

                ' Information(2) is written only when an asked year is set, so an existing value
                ' in the target item is otherwise left unchanged.
                If hourStartItem.SelectedAskedYear.HasValue Then
                    .Information(2) = hourStartItem.SelectedAskedYear.Value
                End If

                .ItemFlags = hourStartItem.HourFlags
                .ItemStatus = LogItemStatusEnum.Good
            End With
            Return True
        End Function

        ''' <summary>
        ''' Creates a new item of the requested LogItem subtype through the New constraint and fills
        ''' it as an hour start.
        ''' </summary>
        Public Function GetAsLogItem(Of T As {LogItem, New})() As T

            Dim logItem As New T()
            FillLogItem(Me, logItem)
            Return logItem
        End Function
    End Class

    ''' <summary>
    ''' Same shape as ReadItemsResult, but holds a plain List of LogItem, as returned by
    ''' ReadDisplayItemsAsync.
    ''' </summary>
    Class ReadDisplayItemsResult
        Public Property LogItems As List(Of LogItem)
        Public Property EndOfLogReached As Boolean

        Public Sub New()
        End Sub

        Public Sub New(items As List(Of LogItem))
            Me.LogItems = items
        End Sub
    End Class

#End Region
    Function ReadPreviousItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem
    Function ReadItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem

    ''' <summary>
    ''' Read items from durable store
    ''' </summary>
    ''' <param name="startSequence">starting sequence, item for this sequence will be included</param>
    ''' <param name="endSequence">ending sequence, item for this sequence will be included</param>
    ''' <param name="additionalInfo">specifies what additional information around the current item is requested</param>
    ''' <param name="additionalWhereSQL">Additional SQL to select some items based on some condition</param>
    ''' <returns>LogItems, can read items up to Integer.MaxValue items but function will actually only return a maximum of NUMBERITEMSREADAFTER and NUMBERITEMSREADBEFORE prior to the current item</returns>
    Function ReadItems(startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String, silentMode As Boolean) As LogItems

    ''' <summary>
    ''' Read items from durable store
    ''' </summary>
    ''' <param name="startSequence">starting sequence, item for this sequence will be included</param>
    ''' <param name="numberItems">number of items to read</param>
    ''' <param name="additionalInfo">specifies what additional information around the current item is requested</param>
    ''' <param name="additionalWhereSQL">Additional SQL to select some items based on some condition</param>
    ''' <returns>LogItems, can read items up to Integer.MaxValue items but function will actually only return a maximum of NUMBERITEMSREADAFTER and NUMBERITEMSREADBEFORE prior to the current item</returns>
    Function ReadItems(startSequence As LogItemSequence, numberItems As Integer, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String, silentMode As Boolean) As LogItems

    ''' <summary>
    ''' Read log items from durable store in background thread
    ''' </summary>
    ''' <param name="startSequence">starting sequence, item for this sequence will be included</param>
    ''' <param name="endSequence">ending sequence, item for this sequence will be included</param>
    ''' <param name="additionalInfo">specifies what additional information around the current item is requested</param>
    ''' <param name="additionalWhereSQL">Additional SQL to select some items based on some condition</param>
    Function ReadItemsAsync(startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of ReadItemsResult))

    Function ReadNextItem(reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As LogItem

    Function ReadHourStartItem(sequenceBase As Integer, silentMode As Boolean) As ILog.HourStartItem
    Function ReadHourStartItem(hourDateTime As Date, silentMode As Boolean) As ILog.HourStartItem

    Function ReadHourStartItemsAsync(startHourUtc As Date, endHourUtc As Date, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of List(Of ILog.HourStartItem))

    Function ReadDisplayItemsAsync(startSequence As LogItemSequence, endSequence As LogItemSequence, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of ILog.ReadDisplayItemsResult)

    ''' <summary>
    '''     Read display items for selected hours range (including insert points)
    ''' </summary>
    ''' <param name="startSequenceBase">first hour sequence base to return, inclusive</param>
    ''' <param name="endSequenceBase">last hour sequence base to return, inclusive</param>
    ''' <param name="populateMissingSequences">if true, will populate outrosequence in missing outros</param>
    ''' <param name="info">Select which extra info to include for each row</param>
    ''' <remarks>Returns items for hours startSequenceBase to endSequenceBase inclusive.  Also selects missing INSERTPOINTS</remarks>
    Function ReadDisplayItemsForHoursAsync(startSequenceBase As Integer, endSequenceBase As Integer, populateMissingSequences As Boolean, info As ReadDisplayItemsInfoEnum, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of List(Of LogItem))

    Function ReadItemSequence(reference As Integer) As LogItemSequence
    Function ReadFirstSequence() As LogItemSequence
    Function ReadPreviousItemSequence(startReference As Integer) As LogItemSequence
    Function ReadNextItemSequence(startSequence As LogItemSequence) As LogItemSequence
    Function ReadNextItemSequence(startReference As Integer) As LogItemSequence
    Function ReadLastSequence() As LogItemSequence

    ''' <summary>
    ''' Read the sequence that is offset by the given number of items from input sequence
    ''' </summary>
    ''' <param name="sequence">The starting sequence</param>
    ''' <param name="offset">The offset to read, positive values read forwards, negative values read backwards</param>
    Function ReadItemSequenceByOffset(sequence As LogItemSequence, offset As Integer, silentMode As Boolean) As LogItemSequence
    ''' <summary>
    ''' Same as the overload above, but takes the sequence as separate base and index values.
    ''' </summary>
    Function ReadItemSequenceByOffset(sequenceBase As Integer, sequenceIndex As Integer, offset As Integer, silentMode As Boolean) As LogItemSequence

    Function ReadNearestItemSequenceBaseByOffsetAsync(sequenceBase As LogItemSequence, maxOffset As Integer, maxHours As Integer) As Task(Of Integer)
    Function ReadFirstItemSequenceAfterTime(startTime As Date) As LogItemSequence

    Function WriteNewItem(logItem As LogItem, silentMode As Boolean) As Boolean
    Function WriteItem(item As LogItem, silentMode As Boolean) As Boolean
    ''' <summary>
    ''' Unlike the other reference parameters, the reference here is a Double.
    ''' </summary>
    Function SetItemFlags(logReference As Double, itemFlags As LogItemFlagsEnum, silentMode As Boolean) As Boolean
    Function SetItemChainTypeAsync(itemSequence As LogItemSequence, newChainType As LogItemChainTypeEnum, silentMode As Boolean) As Task(Of Boolean)
    Function AddHour(hourDateTime As Date, logItems As IList(Of LogItem), updateTiming As Boolean, actionLogNotes As String, addToHistory As Boolean, silentMode As Boolean) As Boolean
    Function ChangeHourMode(sequenceBase As Integer, newHourMode As DbCoreShared.QaeModeEnum, silentMode As Boolean) As Boolean
    Function SetAllItemsInHourChainTypeAsync(startSequence As LogItemSequence, newChainType As LogItemChainTypeEnum, silentMode As Boolean) As Task(Of Boolean)
    Function GetBulkChangeManager(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum) As LogBulkChangeManager
    Sub BeginBulkChange(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum)
    ReadOnly Property IsBulkChangeActive As Boolean
    Sub FinishBulkChange(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum)
    ''' <summary>
    ''' Carries both the inputs and the results of UpdateHourStartTimes. Fields prefixed Ret are
    ''' filled by the implementation, which is why the structure is passed ByRef; a copy passed by
    ''' value would lose them.
    ''' </summary>
    Structure UpdateStartTimesStructure
        Public StartSequenceBase As Integer
        Public StartSequenceIndex As Integer
        Public BaseStartDateTimeUtc As DateTime
        Public UseAutoFadeInfo As Boolean
        Public RecalculateEntireHourDuration As Boolean
        Public CalledByQae As Boolean
        Public SplitTimingUpdateNeeded As Boolean
        Public WriteTimingChanges As Boolean
        ''' <summary>
        ''' A List is a reference type, so copies of this structure share the same timing list.
        ''' </summary>
        Public LogItemTimings As List(Of LogItemTiming)
        Public RetDurationUntilNextHourStart As TimeSpan
        Public RetTotalItemDurationUntilNextTime As TimeSpan
        Public RetTotalItemDurationUntilNextStop As TimeSpan
        Public RetNextTimeItemType As QaeState.NextTimeItemTypeEnum
        Public RetNextTimeEventSequence As LogItemSequence
        ''' <summary>
        ''' If the execution time of the next log item is before the event time then this is RetNextTimeEventDateTimeUtc minus the execution time, otherwise zero
        ''' </summary>
        Public RetNextTimeEarlyDuration As TimeSpan
        Public RetNextTimeEventDateTimeUtc As Date
        ''' <summary>
        ''' Nested value copied along with the outer structure, although its Items list is still
        ''' shared by reference.
        ''' </summary>
        Public WriteTimingParams As WriteLogItemTimingChangesStruct
        Public RetChangesMade As Boolean
    End Structure
    ''' <summary>
    ''' Describes which item timings to write for an hour and whether to store the overall hour
    ''' duration with the hour start.
    ''' </summary>
    Structure WriteLogItemTimingChangesStruct
        Public Items As List(Of LogItemTiming)
        Public HourBaseStartDateTime As DateTime
        Public WriteOverallHourDuration As Boolean
        Public HourStartSequence As LogItemSequence
        Public OverallHourDuration As TimeSpan
    End Structure

    ''' <summary>
    ''' The params structure is updated in place; read its Ret fields after the call.
    ''' </summary>
    Function UpdateHourStartTimes(ByRef params As UpdateStartTimesStructure, silentMode As Boolean) As Boolean

    ''' <summary>
    ''' Many names are aliases with the same value, for example Add, AddHour, InsertHours and
    ''' HoursAdded are all 1, so handlers cannot tell them apart and ToString on such a value may
    ''' return any of the aliased names.
    ''' </summary>
    Enum HoursChangeTypeEnum
        ''' <summary>
        ''' New hour added from bulk change - reload entire log
        ''' </summary>
        HourAdded = 1
        HourDeleted = 2
        AdvertsMerged = 3
        AdvertsRemoved = 4
        AllChainType = 5
        PlayMarkers = 6
        HoursScheduled = 7
        BulkTimingUpdate = 8
        VoiceLinksUpdated = 9
        ''' <summary>
        ''' Aliases for values defined above; new distinct values continue from 10 onward.
        ''' </summary>
        Add = HourAdded
        AddHour = HourAdded
        RemoveHour = HourDeleted
        AddingHour = 10
        LogHoursLoaded = 11
        LogNew = 12
        InsertHours = HourAdded
        DeleteHours = HourDeleted
        RebuildHours = HoursScheduled
        HoursAdded = HourAdded
        HoursRemoved = HourDeleted
        Reallocate = 13
        ReallocatedAfterHoursRemoved = 14
        AutoAddHoursEvent = 15
        UserAddHours = 16
        Undo = 17
        Any = 18
    End Enum
    ''' <summary>
    ''' As with HoursChangeTypeEnum, aliases share values; Added, AddItem, Inserted and ItemInserted
    ''' are all WriteNew (7), and Select Case branches cannot distinguish them.
    ''' </summary>
    Enum ItemChangeTypeEnum
        ''' <summary>
        ''' ChainType property has changed
        ''' </summary>
        ChainType = 1
        Deleted = 2
        SoftDeleted = 3
        Restored = 4
        Moved = 5
        Copied = 6
        WriteNew = 7
        WriteExisting = 8
        PlayingStateChanged = 9
        StartTimeUpdated = 10
        SplitBreakLengthUpdated = 11
        SplitGroupLengthUpdated = 12
        BulkChangeFinished = 13
        PlayedStateChanged = 14
        LengthUpdated = 15
        FailureCodeChanged = 16
        MediaItemUpdated = 17
        UnSchedulingItem = 18
        RequestPositionChanged = 19
        ''' <summary>
        ''' Aliases for values defined above; new distinct values continue from 20 onward.
        ''' </summary>
        Added = WriteNew
        AddItem = WriteNew
        Updated = WriteExisting
        PlayingState = PlayingStateChanged
        PlayedInformation = PlayedStateChanged
        EstimatedStartDateTime = StartTimeUpdated
        RemoveItem = Deleted
        GroupAction = 20
        ItemStatus = 21
        ItemTitle = 22
        LockDuration = 23
        PlaceItem = 24
        SplitBreak = 25
        SplitChange = 26
        UnplaceItem = 27
        Inserted = WriteNew
        ItemInserted = WriteNew
        ItemDeleted = Deleted
        ItemMoved = Moved
        ChainTypeChanged = ChainType
        PlayedValuesChanged = PlayedStateChanged
        EstimatedStartedDateTimeChanged = StartTimeUpdated
        ActualLengthChanged = LengthUpdated
        SplitBreakValuesChanged = SplitBreakLengthUpdated
        LogCleared = 28
        LogItemsUpdated = 29
        UnPlayed = 30
        Played = 31
        EstimationOverridden = 32
        ItemReplaced = 33
        ItemsReordered = 34
        SplitGroupAdded = 35
    End Enum

    ''' <summary>
    ''' Arguments for ItemChangedEvent. EmitDefaultValue False means a field left at its default,
    ''' such as a Nothing Value or an unset ItemStatus, is omitted from serialized data.
    ''' </summary>
    Class LogItemChangedEventArgs
        Inherits MessageableEventArgsBase
        <DataMember(EmitDefaultValue:=False)> Public ItemSequence As LogItemSequence
        <DataMember(EmitDefaultValue:=False)> Public ChangeType As ItemChangeTypeEnum
        <DataMember(EmitDefaultValue:=False)> Public Value As Object
        ''' <summary>
        ''' Nullable, so receivers can tell that no status was given apart from any real status
        ''' value.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)> Public ItemStatus As Nullable(Of LogItemStatusEnum)
        Public Sub New()
        End Sub
        Public Sub New(itemSequence As LogItemSequence)
            Me.ItemSequence = itemSequence
        End Sub
        Public Sub New(itemSequence As LogItemSequence, changeType As ItemChangeTypeEnum, value As Object)
            Me.ItemSequence = itemSequence
            Me.ChangeType = changeType
            Me.Value = value
        End Sub
        ''' <summary>
        ''' Chains to the three-argument constructor, then adds the status.
        ''' </summary>
        Public Sub New(itemSequence As LogItemSequence, changeType As ItemChangeTypeEnum, value As Object, itemStatus As LogItemStatusEnum)
            Me.New(itemSequence, changeType, value)
            Me.ItemStatus = itemStatus
        End Sub
        Public Overrides Function ToString() As String
            Return String.Format("{0} {1}", ChangeType, ItemSequence.ToString)
        End Function
    End Class
    Event ItemChangedEvent(sender As ILog, e As LogItemChangedEventArgs)

    ''' <summary>
    ''' Arguments for HoursChangedEvent, describing a range of hours and the kind of change. A
    ''' ChangeType of 0 matches no named member and is omitted when serialized.
    ''' </summary>
    Class LogHoursChangedEventArgs
        Inherits MessageableEventArgsBase
        <DataMember(EmitDefaultValue:=False)> Public StartHourUtc As DateTime
        <DataMember(EmitDefaultValue:=False)> Public EndHourUtc As DateTime
        <DataMember(EmitDefaultValue:=False)> Public ChangeType As HoursChangeTypeEnum

        Public Sub New()
        End Sub

        Public Sub New(startHourUtc As Date, endHourUtc As Date, changeType As HoursChangeTypeEnum)
            Me.StartHourUtc = startHourUtc
            Me.EndHourUtc = endHourUtc
            Me.ChangeType = changeType
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("startHourUtc:{0} to endHourUtc:{1}, changeType:{2}", StartHourUtc, EndHourUtc, ChangeType.ToString)
        End Function
    End Class

    Event HoursChangedEvent(sender As ILog, e As LogHoursChangedEventArgs)

    Function PopulateAutoHookLogItem(item As LogItem, silentMode As Boolean) As Boolean

    Function GetInsertSequenceBefore(itemSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence
    Function GetSequenceBetween(prevItemSequence As LogItemSequence, postItemSequence As LogItemSequence) As LogItemSequence
    Function GetInsertSequenceAfter(itemSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence
    Function DeleteItemAsync(deleteItemParams As DeleteLogItemParams, silentMode As Boolean) As Task(Of Boolean)
    Function RestoreItemAsync(reference As Integer, silentMode As Boolean) As Task(Of Boolean)
    Function CopyItem(sourceReference As Integer, copyToBeforeSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As Boolean
    Function MoveLogItem(itemSequence As LogItemSequence, moveToBeforeSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence
    Function GetNewLogItemFromMediaItem(mediaItem As MediaItem) As LogItem
    ''' <summary>
    ''' Status defaults to None when the caller does not supply one.
    ''' </summary>
    Sub LogActionToHistory(eventId As ScheduledLogEventIdsEnum, firstReference As String, secondReference As String, notes As String, Optional status As Directory6.DirectoryEventStatusEnum = Directory6.DirectoryEventStatusEnum.None)
    ''' <summary>
    ''' These overloads record an event with two UTC dates; the longer ones add a system-event flag
    ''' and two reference strings.
    ''' </summary>
    Sub LogActionWithDatesToHistory(eventId As ScheduledLogEventIdsEnum, dateTime1Utc As Date, dateTime2Utc As Date, notes As String, status As Directory6.DirectoryEventStatusEnum)
    Sub LogActionWithDatesToHistory(eventId As ScheduledLogEventIdsEnum, dateTime1Utc As Date, dateTime2Utc As Date, notes As String, isSystemEvent As Boolean, status As Directory6.DirectoryEventStatusEnum)
    Sub LogActionWithDatesToHistory(eventId As ScheduledLogEventIdsEnum, dateTime1Utc As Date, dateTime2Utc As Date, firstReference As String, secondReference As String, notes As String, isSystemEvent As Boolean, status As Directory6.DirectoryEventStatusEnum)
    Sub WriteBillboardFileAsync(logItemsToSend As List(Of LogItem))

End Interface
