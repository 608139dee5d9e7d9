Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A rule set's rules of one number that can't all be kept are numbered as one conflict group,
    ''' as the rule set editor shows them.
    ''' </summary>
    Public Class StationRulesConflictTests

        Private Shared Function Unbreakable(rule As RuleBase) As RuleBase
            rule.IsBreakable = False
            Return rule
        End Function

        <Fact>
        Public Sub UnbreakableRulesOfOneNumberFormAGroup()
            Dim artistA = Unbreakable(New SeparationRule(RuleBase.RuleNumberEnum.SongArtistSeparation))
            Dim songRule = Unbreakable(New SeparationRule(RuleBase.RuleNumberEnum.SongSeparation))
            Dim artistB = Unbreakable(New SeparationRule(RuleBase.RuleNumberEnum.SongArtistSeparation, TimeSpan.FromHours(3)))

            Dim groups = StationRulesShared.CheckStationRulesListForConflicts(New List(Of RuleBase) From {artistA, songRule, artistB})

            Assert.Equal(1, groups)
            Assert.Equal(1, artistA.ConflictNumber)
            Assert.Equal(1, artistB.ConflictNumber)
            Assert.False(songRule.HasConflict)
        End Sub

        <Fact>
        Public Sub BreakableRulesConflictOnlyThroughAMinMaxOrFollowRule()
            Dim number = RuleBase.RuleNumberEnum.SongCategoryMinMaxSep
            Dim sepA As RuleBase = New SeparationRule(number)
            Dim sepB As RuleBase = New SeparationRule(number)
            Assert.Equal(0, StationRulesShared.CheckStationRulesListForConflicts(New List(Of RuleBase) From {sepA, sepB}))

            ' A min/max rule starts the group and takes every breakable rule of its number, but
            ' never an unbreakable one.
            Dim minMax As RuleBase = New MinMaxRule(number)
            Dim fixedRule = Unbreakable(New SeparationRule(number))
            Dim follow As RuleBase = New FollowRule(RuleBase.RuleNumberEnum.SongGenderMinMaxSep)
            Dim otherFollow As RuleBase = New FollowRule(RuleBase.RuleNumberEnum.SongGenderMinMaxSep)
            Dim groups = StationRulesShared.CheckStationRulesListForConflicts(New List(Of RuleBase) From {sepA, minMax, fixedRule, sepB, follow, otherFollow})

            Assert.Equal(2, groups)
            Assert.Equal({1, 1, 0, 1, 2, 2}, {sepA, minMax, fixedRule, sepB, follow, otherFollow}.Select(Function(r) r.ConflictNumber))

            ' A second check starts from clean numbers.
            Assert.Equal(0, StationRulesShared.CheckStationRulesListForConflicts(New List(Of RuleBase) From {sepA, fixedRule}))
            Assert.False(sepA.HasConflict)
        End Sub

    End Class

End Namespace
