Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The timing maths a log's hours rest on: an item's hour from its sequence, how long it runs
    ''' before the next starts, and how a sweeper overlaps the item after it.
    ''' </summary>
    Public Class LogTimingTests

        Private Shared Function Seconds(value As Double) As TimeSpan
            Return TimeSpan.FromSeconds(value)
        End Function

        <Fact>
        Public Sub ItemStartsOnItsHourAndEndsAfterItsLength()
            Dim item As New LogItem(New Date(2024, 3, 10, 14, 25, 40, DateTimeKind.Utc)) With {.ItemType = MyriadItemTypes.Link, .ActualLength = Seconds(210)}
            item.EstimatedStartDateTimeUtc = item.SequenceBaseDateTimeUtc

            Assert.Equal(2024031014, item.SequenceBase)
            Assert.Equal(New Date(2024, 3, 10, 14, 0, 0, DateTimeKind.Utc), item.EstimatedStartDateTimeUtc)
            Assert.Equal(New Date(2024, 3, 10, 14, 3, 30, DateTimeKind.Utc), item.EstimatedEndUtc)

            ' A stretched item runs shorter by its play rate; a forced length wins over both.
            item.AutoTrimMode = LogItem.AutoTrimModeEnum.Stretch
            item.AutoTrimPlayRate = 1.25
            Assert.Equal(Seconds(168), item.EffectiveMainLength)
            item.ForceMainLength = Seconds(100)
            Assert.Equal(Seconds(100), item.EffectiveMainLength)
        End Sub

        ''' <summary>
        ''' An item as the hour pass reads it (media 0:02 to 3:30, extro at 3:00): how long it runs
        ''' before the next item starts, for each of extro offset, fade trim, stretch and a
        ''' scheduler's specific length.
        ''' </summary>
        <Theory>
        <InlineData(0, 1.0, 0, 0, 0, 178)>
        <InlineData(0, 1.0, 45, 0, 0, 208)>
        <InlineData(0, 1.0, -10, 0, 0, 168)>
        <InlineData(1, 1.0, 45, 150, 0, 148)>
        <InlineData(16, 1.25, 45, 0, 0, 166.4)>
        <InlineData(16, 0, 0, 0, 0, 178)>
        <InlineData(17, 1.25, 0, 150, 240, 240)>
        Public Sub HourPassLengthOfAnItem(trimMode As Integer, playRate As Double, extroOffset As Integer, autoTrim As Integer, specificLength As Integer, expectedSeconds As Double)
            Dim timing As New LogItemTiming With {
                .ItemType = MyriadItemTypes.Song,
                .AutoTrimMode = CType(trimMode, LogItem.AutoTrimModeEnum),
                .AutoTrimPlayRate = playRate,
                .ExtroOffset = Seconds(extroOffset),
                .AutoTrim = Seconds(autoTrim),
                .MediaItemTiming = New LogItemTiming.MediaItemTimingClass With {.MediaId = 7, .MediaStart = Seconds(2), .ExtroStart = Seconds(180), .MediaEnd = Seconds(210)}}
            If specificLength > 0 Then timing.SpecificLength = Seconds(specificLength)

            Assert.Equal(Seconds(expectedSeconds), timing.GetEffectiveRelativeExtro(True))
        End Sub

        <Fact>
        Public Sub SequencesOrderByHourThenIndex()
            Dim nineOClock = LogItemSequence.GetSequenceBaseFromUtcDateTime(New Date(2017, 6, 1, 9, 59, 0, DateTimeKind.Utc))
            Assert.Equal(2017060109, nineOClock)
            Assert.Equal(New Date(2017, 6, 1, 9, 0, 0, DateTimeKind.Utc), LogItemSequence.GetUtcDateTimeFromSequenceBase(nineOClock))
            Assert.Equal(Date.MinValue, LogItemSequence.GetUtcDateTimeFromSequenceBase(0))

            Dim lastOfEight As New LogItemSequence(2017060108, 500)
            Dim firstOfNine As New LogItemSequence(nineOClock, 1)
            Assert.True(firstOfNine.IsAfter(lastOfEight))
            Assert.True(lastOfEight.IsBefore(firstOfNine))

            ' Both ends count, in either order.
            Dim fifth As New LogItemSequence(nineOClock, 5)
            Assert.True(New LogItemSequence(nineOClock, 3).IsInRange(fifth, New LogItemSequence(nineOClock, 3)))
            Assert.True(fifth.IsInRange(fifth, New LogItemSequence(nineOClock, 3)))
            Assert.False(New LogItemSequence(nineOClock, 6).IsInRange(fifth, New LogItemSequence(nineOClock, 3)))
        End Sub

        Private Shared Function GetTiming(mediaStart As Double, introStart As Double, introEnd As Double, extroStart As Double, mediaEnd As Double) As LogItemTiming.MediaItemTimingClass
            Return New LogItemTiming.MediaItemTimingClass With {.MediaStart = Seconds(mediaStart), .IntroStart = Seconds(introStart), .IntroEnd = Seconds(introEnd), .ExtroStart = Seconds(extroStart), .MediaEnd = Seconds(mediaEnd)}
        End Function

        ''' <summary>
        ''' Sweeper over the next song's intro: how far in it starts and how long it overlaps.
        ''' </summary>
        <Theory>
        <InlineData(0, 0, 6, 2, 5, 6, "StartBeforeItem", 2, 3)>
        <InlineData(0, 0, 2, 2, 5, 6, "StartBeforeItem", 3, 2)>
        <InlineData(0, 0, 8, 0, 5, 6, "StartAfterItem", 0, 5)>
        <InlineData(1, 1, 5, 0, 6, 7, "StartBeforeItem", 2, 4)>
        <InlineData(0, 3, 9, 0, 7, 8, "PlayDry", 7, 0)>
        Public Sub SweeperOverlapsTheNextIntro(nextMediaStart As Double, nextIntroStart As Double, nextIntroEnd As Double,
                                               sweeperIntroEnd As Double, sweeperExtro As Double, sweeperEnd As Double,
                                               style As String, impact As Double, oversweep As Double)
            Dim nextItem = GetTiming(nextMediaStart, nextIntroStart, nextIntroEnd, 180, 200)
            Dim sweeper = GetTiming(0, 0, sweeperIntroEnd, sweeperExtro, sweeperEnd)

            Dim result = MyriadLog.GetSweeperImpact(TimeSpan.Zero, nextItem, sweeper)

            Assert.Equal(style, result.SweeperStyle.ToString)
            Assert.Equal(Seconds(impact), result.SweeperImpact)
            Assert.Equal(Seconds(oversweep), result.SweeperOversweepDuration)
            Assert.Null(MyriadLog.GetSweeperImpact(TimeSpan.Zero, nextItem, Nothing))
        End Sub

        ''' <summary>
        ''' A new item goes an eighth of the way between its neighbours; neighbours with no room
        ''' between them give no position, never one of theirs.
        ''' </summary>
        <Fact>
        Public Sub SequenceBetweenNeighboursIsFreeOrNone()
            Dim log = CType(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MyriadLog)), MyriadLog)

            Assert.Equal(112, log.GetSequenceBetween(New LogItemSequence(2024031014, 100), New LogItemSequence(2024031014, 200)).SequenceIndex)
            Assert.Equal(0, log.GetSequenceBetween(New LogItemSequence(2024031014, 5), New LogItemSequence(2024031014, 6)).SequenceBase)
        End Sub

    End Class

End Namespace
