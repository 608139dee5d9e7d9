Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Public Class LogItems
  Inherits LogItemsGeneric(Of LogItem)

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal itemsList As List(Of LogItem))
    MyBase.New(itemsList)
  End Sub

  Public Sub New(ByVal itemsList As IEnumerable(Of LogItem))
    MyBase.New(itemsList)
  End Sub

  'Note: LogItem is persisted to the database.  Therefore, LogItem does not directly support derivation but to enable classes
  'derived from LogItem to utilize existing collection methods like LogItems() are route derived collection through LogItemsGeneric() structure.
  'Otherwise, if derived from the DataContract class LogItem we would need to replicate all the LogItems() collection methods in the derived class.

  Public Function GetAsLogItemsList() As LogItemsList
    ' The new list holds a copy of the current items, so later changes to this collection do not
    ' show in it.
    Return New LogItemsList(Me.ToList)
  End Function

End Class

<DataContract>
Public Structure LogItemSequence

  ''' <summary>
  '''   SequenceBase is assigned for active logs.

  '''   SequenceBase = (CalculatedLog.ReferenceDateTimeUtc.Year * 1000000) + (CalculatedLog.ReferenceDateTimeUtc.Month * 10000) +
  '''                  (CalculatedLog.ReferenceDateTimeUtc.Day * 100) + CalculatedLog.ReferenceDateTimeUtc.Hour

  '''   The sequence number is assigned depending on the item type (AddItem, HoldItem, PeriodItem).

  '''   Assign item sequence number as:
  '''   .ItemSequence.SequenceIndex = CalculatedLog.LastNonPeriodSequenceIndex + .GetPeriodIndex() + 1
  ''' </summary>
  ''' <remarks></remarks>

  <DataMember(Name:="Base", EmitDefaultValue:=False)> Public Property SequenceBase As Integer
  ''' <summary>
  ''' The serialized names Base and Index are the stored contract, so renaming them breaks
  ''' existing data. Zero values are omitted and read back as 0.
  ''' </summary>
  <DataMember(Name:="Index", EmitDefaultValue:=False)> Public Property SequenceIndex As Integer
  <DataMember(EmitDefaultValue:=False)> Public Property Reference As Integer

  Public Sub New(ByVal newSequenceBase As Integer, ByVal newSequenceIndex As Integer)
    Me.SequenceBase = newSequenceBase
    Me.SequenceIndex = newSequenceIndex
  End Sub

  Public Sub New(ByVal newSequenceBase As Integer, ByVal newSequenceIndex As Integer, ByVal newReference As Integer)
    Me.SequenceBase = newSequenceBase
    Me.SequenceIndex = newSequenceIndex
    Me.Reference = newReference
  End Sub

  ''' <summary>
  ''' Index and Reference stay 0. Only the hour-level base is set.
  ''' </summary>
  Public Sub New(ByVal sequenceBaseDateTimeUtc As DateTime)
    Me.SequenceBase = GetSequenceBaseFromUtcDateTime(sequenceBaseDateTimeUtc)
  End Sub

  Public Shared Function GetFromSqlReader(ByVal reader As SqlClient.SqlDataReader) As LogItemSequence
    ' For a structure, Nothing yields the default value, with base, index and reference all 0.
    If reader Is Nothing Then Return Nothing
    Return New LogItemSequence(
      SafeItem(Of Integer)(reader, "SequenceBase", 0),
      SafeItem(Of Integer)(reader, "SequenceIndex", 0),
      SafeItem(Of Integer)(reader, "Reference", 0))
  End Function 'GetFromSqlReader

  Public Function IsAfter(ByVal testSequence As LogItemSequence) As Boolean

    Return IsAfter(testSequence.SequenceBase, testSequence.SequenceIndex)

  End Function 'IsAfter

  Public Function IsAfter(ByVal testSequenceBase As Integer, ByVal testSequenceIndex As Integer) As Boolean

    ' Orders by hour base first, then by index within the hour. Reference plays no part.
    If (Me._SequenceBase > testSequenceBase) Then Return True
    If (Me._SequenceBase < testSequenceBase) Then Return False

    Return (Me._SequenceIndex > testSequenceIndex)

  End Function 'IsAfter

  Public Function IsAtLeast(ByVal testSequence As LogItemSequence) As Boolean

    Return IsAtLeast(testSequence.SequenceBase, testSequence.SequenceIndex)

  End Function 'IsAtLeast

  Public Function IsAtLeast(ByVal testSequenceBase As Integer, ByVal testSequenceIndex As Integer) As Boolean

    If (Me._SequenceBase > testSequenceBase) Then Return True
    If (Me._SequenceBase < testSequenceBase) Then Return False

    Return (Me._SequenceIndex >= testSequenceIndex)

  End Function 'IsAtLeast

  Public Function IsBefore(ByVal testSequence As LogItemSequence) As Boolean

    Return IsBefore(testSequence.SequenceBase, testSequence.SequenceIndex)

  End Function 'IsBefore

  Public Function IsBefore(ByVal testSequenceBase As Integer, ByVal testSequenceIndex As Integer) As Boolean

    If (Me._SequenceBase < testSequenceBase) Then Return True
    If (Me._SequenceBase > testSequenceBase) Then Return False

    Return (Me._SequenceIndex < testSequenceIndex)

  End Function 'IsBefore

  ''' <summary>
  ''' Before the given sequence within the same hour (sequence base); an item of another hour is not.
  ''' </summary>
  Public Function IsBeforeSameSequenceBase(ByVal testSequence As LogItemSequence) As Boolean
    Return (Me._SequenceBase = testSequence.SequenceBase) AndAlso (Me._SequenceIndex < testSequence.SequenceIndex)
  End Function

  ''' <summary>
  ''' In the given hour (sequence base) or a later one.
  ''' </summary>
  Public Function IsAfterSameSequenceBase(ByVal testSequenceBase As Integer) As Boolean
    Return (Me._SequenceBase >= testSequenceBase)
  End Function

  Public Shared Operator =(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return left.Equals(right)
  End Operator

  Public Shared Operator <>(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return Not left.Equals(right)
  End Operator

  ' Sequences order by hour base, then by index within the hour.
  Public Shared Operator <(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return left.IsBefore(right)
  End Operator

  Public Shared Operator >(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return left.IsAfter(right)
  End Operator

  Public Shared Operator <=(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return Not left.IsAfter(right)
  End Operator

  Public Shared Operator >=(ByVal left As LogItemSequence, ByVal right As LogItemSequence) As Boolean
    Return left.IsAtLeast(right)
  End Operator

  Public Function IsInRange(ByVal startSequence As LogItemSequence, ByVal endSequence As LogItemSequence) As Boolean

    ' A reversed range is accepted by swapping its ends. Both ends are inclusive, so with start
    ' 5 and end 3, indexes 3, 4 and 5 are in range.
    If (startSequence.IsAfter(endSequence)) Then
      Return (Me.IsAtLeast(endSequence) And Not Me.IsAfter(startSequence))
    End If

    Return (Me.IsAtLeast(startSequence) And Not Me.IsAfter(endSequence))

  End Function 'IsInRange

  Public Function SequenceBaseDateTimeUtc() As DateTime
    Return GetUtcDateTimeFromSequenceBase(Me.SequenceBase)
  End Function 'SequenceBaseDateTimeUtc

  Public Overrides Function ToString() As String

    Return String.Format("SequenceBase={0}, SequenceIndex={1}, Reference={2}, BaseDate={3}", Me.SequenceBase, Me.SequenceIndex, Me.Reference, GetUtcDateTimeFromSequenceBase(Me.SequenceBase).ToLocalTime)

  End Function 'ToString

  Public Overrides Function Equals(ByVal obj As Object) As Boolean

    If TypeOf (obj) Is LogItemSequence Then

      Dim sequence As LogItemSequence = DirectCast(obj, LogItemSequence)

      ' Equals needs base, index and Reference all to match. The IsAfter, IsAtLeast and IsBefore
      ' comparisons ignore Reference, and IsSameSequence ignores it too.
      If (sequence.Reference <> Me.Reference) Then

        'Still possible sequence has same base and index (e.g. late arriving log item from archive may duplicate active placeholder sequence) ...

        Return False

      ElseIf (sequence.SequenceBase <> Me.SequenceBase) Or (sequence.SequenceIndex <> Me.SequenceIndex) Then

        'Same reference number but sequence has changed.  Still possible to receive an update of an item where sequence has changed ...

        Return False

      End If

      Return True

    End If

    Return False

  End Function 'Equals

  Public Function IsSameSequence(ByVal testItemSequence As LogItemSequence) As Boolean

    'While referencing makes it possible for a different sequenced item with the same reference to pass as the same sequence also must match  ...  

    If (testItemSequence.SequenceBase <> Me.SequenceBase) Or (testItemSequence.SequenceIndex <> Me.SequenceIndex) Then

      'different sequence ...

      Return False

    End If

    Return True

  End Function 'IsSameSequence

  Public Shared Function GetSequenceBaseFromUtcDateTime(ByVal dateTime As DateTime) As Integer

    Dim utcDateTime = dateTime.ToUniversalTime()
    ' Int32 limits this packing to years up to 2147; a later year overflows and throws
    ' OverflowException. Minutes and seconds are dropped, so 2017-06-01 08:59 UTC gives
    ' 2017060108. Kind Unspecified is treated as local by ToUniversalTime.
    Return (utcDateTime.Year * 1000000) + (utcDateTime.Month * 10000) + (utcDateTime.Day * 100) + utcDateTime.Hour

  End Function 'GetSequenceBaseFromUtcDateTime

  ''' <summary>
  ''' The result always has Kind Utc.
  ''' </summary>
  Public Shared Function GetUtcDateTimeFromSequenceBase(ByVal sequenceBase As Integer) As DateTime
    'SequenceBase base is an integer in the form of year * 1000000 + month * 10000 + day * 100 + hour (e.g. 2017060108 = June 1, 2017 8am).

    If (sequenceBase <= 1010100) Then Return DateTime.MinValue

    Return New DateTime(sequenceBase \ 1000000, (sequenceBase \ 10000) Mod 100, (sequenceBase \ 100) Mod 100, sequenceBase Mod 100, 0, 0, DateTimeKind.Utc)

  End Function 'GetUtcDateTimeFromSequenceBase

End Structure 'LogItemSequence


Public Class LogItemTiming

  Public Enum SaveStatusEnum
    None
    SaveNeeded
    SaveFailed
    SaveSuccess
    PendingSave = SaveNeeded
    Saved = SaveSuccess
    [Error] = SaveFailed
  End Enum

#Region " Public Classes "

  Public Class MediaItemTimingClass 'type of activity log contains dynamic media item timings that can updated postmortem (e.g. talkover, break situational scheduled item mid-play)

#Region " New "

    Public Sub New()
    End Sub

    Public Sub New(ByVal item As MyriadMediaEngineCore6.MediaItem, ByVal attributesStationId As Integer?)

      SetFromMediaItem(item, attributesStationId)

    End Sub

#End Region

#Region " Properties "

    Public MediaId As Integer
    Public ContentType As MediaContentTypesEnum
    Public MediaStart As TimeSpan
    Public IntroStart As TimeSpan 'effective intro start based on intro start automation, intro play rate & intro alias (media item summed based on type)
    Public IntroEnd As TimeSpan 'effective intro end based on intro end automation, intro play rate & intro alias (media item summed based on type)
    Public ExtroStart As TimeSpan
    Public MediaEnd As TimeSpan
    Public TimeStretchOption As Integer
    Public Ending As MediaEndingEnum
    Public HasLoops As Boolean
    Public StartDateTime As DateTime?
    Public EndDateTime As DateTime?
    Private _ItemScheduling As MyriadMediaEngineCore6.MediaItemScheduling

#End Region

#Region " Methods "

    Public Function GetIntroLength() As TimeSpan
      Return (Me.IntroEnd - Me.IntroStart)
    End Function

    Public Function GetMainLength() As TimeSpan
      ' This goes negative if ExtroStart lies before MediaStart.
      Return (Me.ExtroStart - Me.MediaStart)
    End Function

    Public Function GetMediaLength() As TimeSpan
      Return (Me.MediaEnd - Me.MediaStart)
    End Function

    Public ReadOnly Property HasLength() As Boolean
      Get
        ' This is strictly positive, so a MediaEnd at or before MediaStart counts as having no
        ' length.
        Return (Me.GetMediaLength.TotalMilliseconds > 0)
      End Get
    End Property

    Public Property ItemScheduling() As MyriadMediaEngineCore6.MediaItemScheduling
      Get
        Return Me._ItemScheduling
      End Get
      Set(value As MyriadMediaEngineCore6.MediaItemScheduling)
        Me._ItemScheduling = value
      End Set
    End Property

    Public Function IsValidForDateTime(ByVal testDateTimeUtc As DateTime?) As Boolean

      ' A missing test date always passes.
      If Not testDateTimeUtc.HasValue Then Return True 'no minimum availability date always valid

      ' The bounds are inclusive. Stored dates are converted to UTC but the test value is not,
      ' so callers must pass UTC.
      If Me.StartDateTime.HasValue AndAlso testDateTimeUtc < Me.StartDateTime.Value.ToUniversalTime Then Return False

      If Me.EndDateTime.HasValue AndAlso testDateTimeUtc > Me.EndDateTime.Value.ToUniversalTime Then Return False

      Return True

    End Function

    Public Function SetFromMediaItem(ByVal item As MyriadMediaEngineCore6.MediaItem, ByVal attributesStationId As Integer?) As Boolean

      If (item Is Nothing) Then Return False

      With item

        Me.MediaId = .MediaId
        Me.ContentType = .ContentType

        Me.SetTimingFromMediaItem(item, attributesStationId)

      End With

      Return True

    End Function

    ''' <summary>
    ''' This has no null check, so a Nothing item throws NullReferenceException. SetFromMediaItem
    ''' guards against that.
    ''' </summary>
    Public Sub SetTimingFromMediaItem(ByVal item As MyriadMediaEngineCore6.MediaItem, ByVal attributesStationId As Integer?)

      Me.MediaStart = item.MediaLength.Start
      Me.MediaEnd = item.MediaLength.End

      Me.IntroStart = item.Intro.Start
      Me.IntroEnd = item.Intro.End
      Me.ExtroStart = item.Extro.Start

      Me.TimeStretchOption = item.TimeStretchOption

      Me.StartDateTime = item.StartDateTime
      Me.EndDateTime = item.EndDateTime

      ' The scheduling is replaced only when a station is given and the item has an entry for
      ' it. Otherwise any earlier value is kept.
      If (attributesStationId.HasValue AndAlso (item.ItemScheduling IsNot Nothing) AndAlso item.ItemScheduling.ContainsKey(attributesStationId.Value)) Then
        Me.ItemScheduling = item.ItemScheduling(attributesStationId.Value)
      End If

      Me.Ending = item.Ending
      Me.HasLoops = item.HasLoops

    End Sub

#End Region

  End Class 'MediaItemTimingClass

#End Region

#Region " New "

  Public Sub New()
  End Sub

  Public Sub New(ByVal fromLogItem As LogItem, ByVal attributesStationId As Integer?)

    ' A Nothing source leaves every field at its default, with an empty title and
    ' MediaItemTiming set to Nothing.
    If (fromLogItem Is Nothing) Then Exit Sub

    With fromLogItem

      Me.ItemSequence = .ItemSequence
      Me.ItemType = .ItemType
      Me.ItemFlags = .ItemFlags
      Me.ItemStatus = .ItemStatus
      Me.ReferenceDateTimeUtc = .ReferenceDateTimeUtc
      Me.ReferenceLength = .ReferenceLength
      Me.SpecificLength = .SpecificLength
      Me.EstimatedStartDateTimeUtc = .EstimatedStartDateTimeUtc
      Me.HasPlayed = .HasPlayed
      Me.PlayedLength = .PlayedLength
      Me.ItemTitle = .ItemTitle

      If (.MediaItem IsNot Nothing) Then
        Me.MediaItemTiming = New MediaItemTimingClass(.MediaItem, attributesStationId)
      End If

      Me.AutoTrimMode = .AutoTrimMode
      Me.AutoTrim = .AutoTrim
      Me.AutoTrimPlayRate = .AutoTrimPlayRate
      Me.StartOffset = .StartOffset
      Me.ExtroOffset = .ExtroOffset

      Me.ActualLength = .ActualLength
      Me.Settings = .Settings

      Me.FirstInformationString = .InformationString(1)
      Me.FirstInformation = .Information(1)

      Me.ChainType = .ChainType
      ' A copied status is only ever None or SaveNeeded. The failure and success states are set
      ' later.
      Me.SaveStatus = If(.SaveNeeded, SaveStatusEnum.SaveNeeded, SaveStatusEnum.None)
    End With

  End Sub

#End Region

#Region " Properties "

  Private _ItemSequence As New LogItemSequence()
  Public Property ItemSequence As LogItemSequence
    Get
      Return Me._ItemSequence
    End Get
    Set(value As LogItemSequence)
      ' LogItemSequence is a structure, so callers must assign a whole new value here. That
      ' keeps the cached base date in step, and it is recomputed only when base, index or
      ' reference changes.
      If (Not Me._ItemSequence.Equals(value)) Then
        Me._ItemSequence = value
        Me._SequenceBaseDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(value.SequenceBase)
      End If
    End Set
  End Property

  Private _SequenceBaseDateTimeUtc As DateTime
  Public ReadOnly Property SequenceBaseDateTimeUtc As DateTime
    Get
      Return Me._SequenceBaseDateTimeUtc
    End Get
  End Property

  Public ReadOnly Property EffectiveItemType() As MyriadItemTypes
    Get

      If (Me.ItemType = MyriadItemTypes.AddItem) Then
        ' An AddItem with no media, or with media id 0, is reported as unknown.
        If (Me.MediaItemTiming Is Nothing) OrElse (Me.MediaItemTiming.MediaId = 0) Then
          Return MyriadItemTypes.UnknownItem
        End If
      End If

      Return Me.ItemType

    End Get
  End Property

  Public ItemType As MyriadItemTypes
  Public ItemStatus As LogItemStatusEnum
  Public ItemFlags As LogItemFlagsEnum
  Public ReferenceDateTimeUtc As DateTime
  Public ReferenceLength As TimeSpan
  Public SpecificLength As TimeSpan?
  Public EstimatedStartDateTimeUtc As DateTime
  Public HasPlayed As Boolean
  Public PlayedLength As TimeSpan
  Public ItemTitle As String = ""
  ''' <summary>
  ''' The title under the name the play engine's trace uses.
  ''' </summary>
  Public ReadOnly Property ItemName As String
    Get
      Return Me.ItemTitle
    End Get
  End Property
  Public MediaItemTiming As MediaItemTimingClass
  Public AutoTrimMode As LogItem.AutoTrimModeEnum
  Public AutoTrim As TimeSpan
  Public AutoTrimPlayRate As Double
  Public StartOffset As TimeSpan?
  Public ExtroOffset As TimeSpan
  Public ActualLength As TimeSpan
  Public Settings As String
  Public FirstInformationString As String
  Public FirstInformation As Single
  Public ChainType As LogItemChainTypeEnum
  Public SaveStatus As SaveStatusEnum
  Public AutoTrimAdjusted As Boolean = False

#End Region

#Region " Methods "

  Public Function IsDroppable() As Boolean
    Return Not ((Me.ItemFlags And LogItemFlagsEnum.NotDroppable) <> 0)
  End Function

  Public Function HasAutoTrimPlayRate() As Boolean
    ' A rate of 0 is treated as unset and 1 as normal speed. Neither counts as a play rate.
    Return (Me.AutoTrimPlayRate <> 0) AndAlso (Me.AutoTrimPlayRate <> 1)
  End Function

  Public Function HasAutoTrimFade() As Boolean
    Return (Me.AutoTrimMode And LogItem.AutoTrimModeEnum.Fade) = LogItem.AutoTrimModeEnum.Fade
  End Function

  Public Function HasAutoTrimStretch() As Boolean
    Return (Me.AutoTrimMode And LogItem.AutoTrimModeEnum.Stretch) = LogItem.AutoTrimModeEnum.Stretch
  End Function

  Public Function GetEffectiveAbsoluteExtro() As TimeSpan

    ' The order of precedence is SpecificLength, then a fade trim point, then the extro offset,
    ' then the media extro. Changing the order changes every played length.
    If (Me.SpecificLength IsNot Nothing) Then 'specific length gives duration from start without rate
      Return Me.SpecificLength.Value
    End If

    If (Me.AutoTrimMode And LogItem.AutoTrimModeEnum.Fade) = LogItem.AutoTrimModeEnum.Fade Then
      Return Me.AutoTrim
    End If

    If (Me.MediaItemTiming Is Nothing) Then Return TimeSpan.Zero

    If (Me.ExtroOffset <> TimeSpan.Zero) Then 'user moved to selected start
      Return ToRange(Me.MediaItemTiming.ExtroStart + Me.ExtroOffset, Me.MediaItemTiming.MediaStart, Me.MediaItemTiming.MediaEnd)
    End If

    Return Me.MediaItemTiming.ExtroStart

  End Function

  Public Function GetEffectiveRelativeExtro(ByVal includePlayRate As Boolean) As TimeSpan

    'calculates the actual played length of AddItems, AudioFiles & VideoFiles 
    'the extro which has a duration from media start to extro start .. end includes increase/decrease for play rate

    If (Me.SpecificLength IsNot Nothing) Then 'specific length gives duration from start without rate
      ' SpecificLength is returned as is, with no MediaStart subtraction and no play rate.
      Return Me.SpecificLength.Value
    End If

    If (Me.MediaItemTiming Is Nothing) Then Return TimeSpan.Zero

    ' Under Fade this is AutoTrim minus MediaStart, so AutoTrim is treated as a position in the
    ' media and not as a length.
    Dim effectiveExtro = Me.GetEffectiveAbsoluteExtro() - Me.MediaItemTiming.MediaStart

    If (includePlayRate) AndAlso (Me.HasAutoTrimStretch) AndAlso (Me.AutoTrimPlayRate <> 0) AndAlso (Me.AutoTrimPlayRate <> 1) Then
      ' Example: a 3:00 extro at rate 1.05 plays in 171.4 s and at 0.95 in 189.5 s. This applies
      ' only when the Stretch bit is set and the caller asks for it.
      effectiveExtro = TimeSpan.FromSeconds(effectiveExtro.TotalSeconds / Me.AutoTrimPlayRate)
    End If

    Return effectiveExtro

  End Function

  ''' <summary>
  ''' This follows GetEffectiveAbsoluteExtro but ignores Fade and AutoTrim, giving the extro the
  ''' item would have without trimming.
  ''' </summary>
  Public Function GetNonTrimmedAbsoluteExtro() As TimeSpan

    If (Me.SpecificLength IsNot Nothing) Then
      Return Me.SpecificLength.Value
    End If

    If (Me.MediaItemTiming Is Nothing) Then Return TimeSpan.Zero

    If (Me.ExtroOffset <> TimeSpan.Zero) Then 'user moved to selected start
      Return ToRange(Me.MediaItemTiming.ExtroStart + Me.ExtroOffset, Me.MediaItemTiming.MediaStart, Me.MediaItemTiming.MediaEnd)
    End If

    Return Me.MediaItemTiming.ExtroStart

  End Function 'GetNonTrimmedAbsoluteExtro 

  Public Function GetNonTrimmedRelativeExtro() As TimeSpan

    If (Me.SpecificLength IsNot Nothing) Then
      Return Me.SpecificLength.Value
    End If

    If (Me.MediaItemTiming Is Nothing) Then Return TimeSpan.Zero

    Return Me.GetNonTrimmedAbsoluteExtro() - Me.MediaItemTiming.MediaStart

  End Function 'GetNonTrimmedRelativeExtro 

  Public Overrides Function ToString() As String
    Return $"'{Me.ItemTitle}' ({Me.ItemSequence.Reference})"
  End Function 'ToString

#End Region

#Region " Shared Functions "

  Public Shared Function IndexOfLogReference(items As List(Of LogItemTiming), logReference As Integer) As Integer

    ' Both a Nothing list and no match return -1.
    If (items Is Nothing) Then Return -1

    ' When several items share a reference, the first one in list order wins.
    Dim matchingItems = From i In items Where i.ItemSequence.Reference.Equals(logReference) Select i

    If (matchingItems.Count = 0) Then Return -1

    ' LogItemTiming does not override Equals, so IndexOf finds this exact instance.
    Return items.IndexOf(matchingItems.FirstOrDefault())

  End Function 'IndexOfLogReference

#End Region

End Class
