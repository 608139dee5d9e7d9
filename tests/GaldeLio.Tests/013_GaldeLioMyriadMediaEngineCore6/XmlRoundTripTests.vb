Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

' SetXml reads through XmlFn.ReadSettingFromXml(Of T), whose body names WPF's Color, so these
' can't run under Mono until that reader runs without WPF.
Public Class XmlRoundTripTests

    Private Const NeedsWpf As String = "XmlFn.ReadSettingFromXml(Of T) names WPF's Color"

    <Fact(Skip:=NeedsWpf)>
    Public Sub MediaCopyrightKeepsFieldsAndOnlySetOverrides()
        Dim original As New MediaCopyright With {
            .StartOffset = TimeSpan.FromSeconds(12),
            .CopyrightTitle = "Night & Day",
            .Performer = "The Band",
            .ISRC = "GBAAA0000001",
            .HasMusicDurationOverride = True,
            .MusicDuration = TimeSpan.FromSeconds(185),
            .TotalDuration = TimeSpan.FromSeconds(200),
            .Custom3 = "three"
        }
        Dim copy As New MediaCopyright()

        Assert.True(copy.SetXml(original.Xml))

        Assert.Equal(TimeSpan.FromSeconds(12), copy.StartOffset)
        Assert.Equal("Night & Day", copy.CopyrightTitle)
        Assert.Equal("The Band", copy.Performer)
        Assert.Equal("GBAAA0000001", copy.ISRC)
        Assert.True(copy.HasMusicDurationOverride)
        Assert.Equal(TimeSpan.FromSeconds(185), copy.MusicDuration)
        ' Without its override flag the total duration is not written.
        Assert.False(copy.HasTotalDurationOverride)
        Assert.Equal(TimeSpan.Zero, copy.TotalDuration)
        Assert.Equal("three", copy.Custom3)

        Assert.False(copy.SetXml(<notCopyright/>))
    End Sub

    <Fact(Skip:=NeedsWpf)>
    Public Sub MediaItemSchedulingKeepsInhibitAndHourMasks()
        Dim original As New MediaItemScheduling(3) With {.SchedulingInhibited = True}
        original.DayHourRestrictions(1).SetDayHourRestrictionValue(9)
        original.DayHourRestrictions(7).SetDayHourRestrictionValue(1 << 23)

        Dim copy As New MediaItemScheduling()
        Assert.True(copy.SetXml(original.GetXml()))

        Assert.Equal(3, copy.StationId)
        Assert.True(copy.SchedulingInhibited)
        Assert.Equal(9, copy.DayHourRestrictions(1).GetDayHourRestrictionValue())
        Assert.Equal(1, copy.DayHourRestrictions(1).HourRestrictions(3))
        Assert.Equal(1 << 23, copy.DayHourRestrictions(7).GetDayHourRestrictionValue())
        Assert.True(copy.DayHourRestrictions(4).CheckIsSetToDefaults())

        Assert.Null(New MediaItemScheduling(5).GetXml())
    End Sub

    <Fact(Skip:=NeedsWpf)>
    Public Sub ItemAttributeKeepsAttributesAndValues()
        Dim original As New ItemAttribute(2, AttributeTypeInfo.AttributesTypeEnum.Tempo, 4, 17, 3, 5, 6) With {.InPacket = 1}
        Dim copy As New ItemAttribute()

        Assert.True(copy.SetXml(original.GetXml()))

        Assert.True(copy.Equals(original))
        Assert.Equal(4, copy.AttributeIndex)
        Assert.Equal(3, copy.AttributeLevel)
        Assert.False(copy.SetXml(Nothing))
    End Sub

    <Fact(Skip:=NeedsWpf)>
    Public Sub MediaNoteKeepsTextTypeAndRanges()
        Dim original As New MediaNote("Play before the news", NoteType.NotesTypeEnum.Presenter) With {
            .HasDateRange = True,
            .StartDateTime = New Date(2024, 3, 1, 6, 0, 0),
            .EndDateTime = New Date(2024, 3, 31, 18, 0, 0),
            .HasTimeRange = True,
            .StartTime = TimeSpan.FromHours(6),
            .EndTime = TimeSpan.FromHours(10)
        }
        Dim copy As New MediaNote()

        Assert.True(copy.SetXml(original.Xml))

        Assert.Equal(original.Notes, copy.Notes)
        Assert.Equal(original.NoteType, copy.NoteType)
        Assert.True(copy.HasDateRange)
        Assert.Equal(original.StartDateTime, copy.StartDateTime)
        Assert.Equal(original.EndDateTime, copy.EndDateTime)
        Assert.True(copy.HasTimeRange)
        Assert.Equal(TimeSpan.FromHours(10), copy.EndTime)
    End Sub

End Class
