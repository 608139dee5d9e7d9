Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.IlmClient
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Log
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6.Services
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.Schedule
Imports System.ServiceModel


Namespace Schedule
Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Get active rules set by reading the clock or using the default for this station.
    ''' </summary>
    ''' <param name="clock">Clock details.</param>
    ''' <returns>Rules if clock has rules assigned or default rules; otherwise null.</returns>
    Friend Async Function GetActiveStationRulesAsync(clock As Clock) As Task(Of StationRules)

        ' A null clock or a negative rules reference means the clock has no rules of its own, so
        ' the station default applies and nothing is cached.
        If clock Is Nothing OrElse clock.StationRulesReference < 0 Then
            Return _DefaultStationRules
        End If

        'For performance by avoiding a database read, we will keep
        'the rules for this clock in a cache.
        Dim rules As StationRules = Nothing
        ' Clocks with a reference of zero or less are never cached on either path, so every call
        ' for them rebuilds or re-reads their rules.
        If clock.ClockReference > 0 AndAlso
           _PerClockStationRulesCache.TryGetValue(clock.ClockReference, rules) Then

            Return rules
        End If

        If clock.Settings.OverrideStationRules Then

            Dim defaultReference = clock.StationRulesReference
            ' A reference of zero falls back to the default rules' reference, so the clock's
            ' overrides are merged into the station default.
            If defaultReference <= 0 AndAlso _DefaultStationRules IsNot Nothing Then
                defaultReference = _DefaultStationRules.RulesReference
            End If

            'When clock overrides daily rules, we need to construct a new
            'set of daily rules for the modified clock by inserting the
            'clock's overridden rules into the default daily rules.
            rules = Await _ScheduleStorage.ReadStationRulesAsync(defaultReference, True)
            ' With no stored rules to start from, a fresh rules set is created and the clock's
            ' weightings and rules become its only content.
            If rules Is Nothing Then
                rules = _ScheduleStorage.GetNewStationRules(_StationId, IsSchedulePlusEnabled,
                                                            isTestStationRules:=False)
            End If

            ' This is the same object as rules, not a copy. Everything below edits the set that
            ' was just read, so it must never be an instance held in _StationRulesCache.
            Dim clockRules = rules
            With rules

                'Set the rules name to reflect that we aren't
                'using the default rules for this day - the only reason
                'for this is to make it clear during rule debugging which
                'rules are being used.
                .RulesName &= String.Format(DatabaseResources.CustomForClock0WithBracketsText, clock.ClockName)


                With .Settings

                    'Update the rule set criteria to reflect the
                    'weightings set in the clock.

                    For Each weighting In clock.Settings.SongCategoryWeightings
                        Dim criteria As PerAttributeCriteria = Nothing
                        ' A category the defaults already weight takes the clock's weighting. A
                        ' category they lack gets new criteria. Categories the clock does not
                        ' mention keep their default weighting.
                        If .SongCategoryCriteria.TryGetValue(weighting.ItemCategory, criteria) Then
                            criteria.Weighting = weighting.Weighting
                        Else
                            .SongCategoryCriteria.Add(
                                weighting.ItemCategory,
                                New PerAttributeCriteria(weighting))
                        End If
                    Next

                    For Each weighting In clock.Settings.LinkCategoryWeightings
                        Dim criteria As PerAttributeCriteria = Nothing
                        If (.LinkCategoryCriteria.TryGetValue(weighting.ItemCategory, criteria)) Then
                            criteria.Weighting = weighting.Weighting
                        Else
                            .LinkCategoryCriteria.Add(
                                weighting.ItemCategory,
                                New PerAttributeCriteria(weighting))
                        End If
                    Next

                End With

                For Each ruleSet In .SongCategoriesRuleSet.Values

                    Dim clockRuleSet As RuleSet = Nothing
                    ' Only attributes that already have a default rule set are visited. A clock
                    ' rule set for any other attribute is never merged.
                    If clock.SongCategoryRules.TryGetValue(ruleSet.AttributeNumber,
                                                           clockRuleSet) _
                    AndAlso clockRuleSet.OverrideDefaultRules Then

                        For Each clockRule In clockRuleSet.Rules

                            Dim clockRuleCopy = clockRule
                            ' The matches are copied into a list because ruleSet.Rules is changed
                            ' below while they are still being used.
                            Dim existingRules = ruleSet.Rules.Where(
                                Function(rule)
                                    'Don't take into account the amount
                                    'of the rule so that the weighting is taken
                                    'into account in the case of Limit rules 
                                    'where the amount controls how many times
                                    'the primary rule priority changes and
                                    'therefore skews the meaning of the weighting. 
                                    Return rule.RuleCategory = clockRuleCopy.RuleCategory _
                                    AndAlso rule.RuleType = clockRuleCopy.RuleType _
                                    AndAlso rule.MusicTypeFilterCode = clockRuleCopy.MusicTypeFilterCode
                                End Function).ToList()

                            ' The clock's own rule object is added, not a copy of it.
                            If existingRules.Count = 0 Then
                                'Add as a new rule since there isn't an existing rule
                                'that matches.
                                ruleSet.Rules.Add(clockRule)
                            Else
                                'Apply the settings to the first matching rule
                                Dim foundRule = existingRules.First
                                foundRule.SetSettings(clockRule.GetSettings)
                                foundRule.IsBreakable = clockRule.IsBreakable

                                'Remove all other existing rules that match the new
                                'definition.
                                For Each rule In existingRules.
                                            Skip(1)
                                    ' After the merge, at most one rule remains for each
                                    ' combination of category, type and music type filter.
                                    ruleSet.Rules.Remove(rule)
                                Next
                            End If

                        Next
                        ' Added rules sit at the end of the list, so the order is rebuilt once
                        ' this attribute's merge is done.
                        ruleSet.SortRules()

                    End If
                Next

                For Each ruleSet In .LinkCategoriesRuleSet.Values

                    Dim clockRuleSet As RuleSet = Nothing
                    If clock.LinkCategoryRules.TryGetValue(ruleSet.AttributeNumber,
                                                           clockRuleSet) _
                    AndAlso clockRuleSet.OverrideDefaultRules Then

                        For Each clockRule In clockRuleSet.Rules

                            Dim clockRuleCopy = clockRule
                            Dim existingRules = ruleSet.Rules.Where(
                                Function(rule)
                                    'Don't take into account the amount
                                    'of the rule so that the weighting is taken
                                    'into account in the case of Limit rules 
                                    'where the amount controls how many times
                                    'the primary rule priority changes and 
                                    'therefore skews the meaning of the weighting.
                                    Return rule.RuleCategory = clockRuleCopy.RuleCategory _
                                    AndAlso rule.RuleType = clockRuleCopy.RuleType _
                                    AndAlso rule.MusicTypeFilterCode = clockRuleCopy.MusicTypeFilterCode
                                End Function).ToList()

                            If existingRules.Count = 0 Then
                                'Add as a new rule since there isn't an existing rule
                                'that matches.
                                ruleSet.Rules.Add(clockRule)
                            Else
                                'Apply the settings to the first matching rule
                                Dim foundRule = existingRules.First
                                foundRule.SetSettings(clockRule.GetSettings)

                                'Remove all other existing rules that match the new
                                'definition.
                                For Each rule In existingRules.
                                            Skip(1)
                                    ruleSet.Rules.Remove(rule)
                                Next
                            End If

                        Next
                        ruleSet.SortRules()

                    End If
                Next

            End With

            If clock.ClockReference > 0 Then
                ' The merged set is stored under the clock, so later calls return it without
                ' another read or another name suffix.
                _PerClockStationRulesCache(clock.ClockReference) = clockRules
            End If
            Return clockRules

        Else

            'When clock does not override daily rules, we can use the rules
            'specifically set for this clock.
            Dim newRulesReference = clock.StationRulesReference
            If newRulesReference <= 0 AndAlso _DefaultStationRules IsNot Nothing Then
                newRulesReference = _DefaultStationRules.RulesReference
            End If

            ' Clocks that do not override share the cached instance for their rules reference.
            rules = Await GetOrReadStationRulesAsync(newRulesReference)
            If rules IsNot Nothing Then
                If clock.ClockReference > 0 Then
                    _PerClockStationRulesCache.Add(clock.ClockReference, rules)
                End If
                ' Rules are only Nothing here when there is also no station default, so the
                ' fall-through below returns Nothing too.
                Return rules
            End If

        End If

        'No specific rules set for this clock so use the overall default rules for the station.
        Return _DefaultStationRules

    End Function

    Friend Async Function GetOrReadStationRulesAsync(rulesReference As Integer) As Task(Of StationRules)

        Dim rules As StationRules = Nothing
        ' Lookups use the requested reference, but stored sets are keyed by their own
        ' RulesReference. A reference that yields no rules is never cached, so each lookup of it
        ' checks again.
        If _StationRulesCache.TryGetValue(rulesReference, rules) = False Then

            'We haven't read it yet.
            If rulesReference > 0 Then
                rules = Await _ScheduleStorage.ReadStationRulesAsync(rulesReference, True)
            End If
            If rules IsNot Nothing Then
                _StationRulesCache.Add(rules.RulesReference, rules)
            Else
                rules = _DefaultStationRules
            End If
        End If

        Return rules

    End Function

End Class
End Namespace
