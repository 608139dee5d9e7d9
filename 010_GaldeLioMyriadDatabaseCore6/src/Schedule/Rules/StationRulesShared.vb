' Numbers groups of rules that share a RuleNumber. All ConflictNumber values are cleared first,
' then each rule not reporting HasConflict is matched against the others, and a matched group gets
' the next number from 1. The last number handed out is returned, 0 for a null or conflict-free
' list.
Imports System.Collections.Generic
Imports System.Linq

Namespace Schedule.Rules

Public Module StationRulesShared

#Region "Validate rules"

    ''' <summary>
    ''' Static method to validate/identify unbreakable conflict within the rules.
    ''' </summary>
    ''' <param name="rules"></param>
    ''' <returns></returns>
    Public Function CheckStationRulesListForConflicts(ByVal rules As List(Of RuleBase)) As Integer

        If rules Is Nothing Then Return 0

        Dim ruleConflictNumber As Integer = 0

        Dim cleanAllRules As List(Of RuleBase) = rules.ToList
        ' ToList copies the list, not the rules, so this clears numbers left from an earlier call.
        cleanAllRules.ForEach(Sub(r) r.ConflictNumber = 0)

        For Each aRule As RuleBase In rules


            If aRule.HasConflict = False Then

                ' A breakable rule only starts a group if it is a MinMaxRule or FollowRule; its
                ' partners may be any breakable type.
                If aRule.IsBreakable = True Then
                    If TypeOf (aRule) Is MinMaxRule OrElse TypeOf (aRule) Is FollowRule Then
                        Dim listWithConflict As List(Of RuleBase) = rules.Except({aRule}).Where(Function(r) r.RuleNumber = aRule.RuleNumber AndAlso r.IsBreakable = True).ToList

                        If listWithConflict.Any Then
                            ruleConflictNumber += 1
                            aRule.ConflictNumber = ruleConflictNumber
                            For Each item As RuleBase In listWithConflict
                                item.ConflictNumber = ruleConflictNumber
                            Next
                        End If
                    End If
                Else
                    ' Breakable and unbreakable rules are never grouped together; e.g. two
                    ' unbreakable rules numbered 5 forming the first group both get 1.
                    Dim listWithConflict As List(Of RuleBase) = rules.Except({aRule}).Where(Function(r) r.RuleNumber = aRule.RuleNumber AndAlso r.IsBreakable = False).ToList
                    If listWithConflict.Any Then
                        ruleConflictNumber += 1
                        aRule.ConflictNumber = ruleConflictNumber
                        For Each item As RuleBase In listWithConflict
                            item.ConflictNumber = ruleConflictNumber
                        Next
                    End If
                End If
            End If
        Next


        Return ruleConflictNumber

    End Function

#End Region

End Module

End Namespace
