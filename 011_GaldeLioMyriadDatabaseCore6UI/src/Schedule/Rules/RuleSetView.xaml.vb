' Code-behind for a WPF view that edits the rules of the RuleSet bound to it. Each change goes
' through a DelegateCommand or a list view event. Edits and additions open a modal EditRuleWindow,
' and paste copies rules from a clipboard list shared by every instance. Most changes that alter
' the list then re-sort the rules and run the station-rule conflict check. The move and copy
' commands depend on the list view's selection, so their CanExecute is refreshed when the
' selection changes and after each move.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule.Rules
Imports Telerik.Windows.Controls, Telerik.Windows.Controls.Input, Telerik.Windows.Controls.GridView
Imports Prism.Commands

Namespace Schedule.Rules
    Public Class RuleSetView
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Shared ReadOnly RuleSetProperty As DependencyProperty = DependencyProperty.Register("RuleSet", GetType(RuleSet), GetType(RuleSetView), New PropertyMetadata(Nothing, AddressOf RuleSetChangedCallback))
        Public Property RuleSet As RuleSet
            Get
                Return GetValue(RuleSetProperty)
            End Get
            Set(value As RuleSet)
                SetValue(RuleSetProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' Runs whenever a different RuleSet is assigned. It sorts the new set, checks it for
        ''' conflicts and refreshes every command's CanExecute so the buttons reflect the new set.
        ''' </summary>
        Private Shared Sub RuleSetChangedCallback(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim obj = d
            Dim view As RuleSetView = obj
            If view IsNot Nothing Then
                view.RuleSet?.SortRules()
                StationRulesShared.CheckStationRulesListForConflicts(view?.RuleSet?.Rules?.ToList())
                HelperWpf.RaiseAllDelegateCommandCanExecutes(view)
            End If
        End Sub

        ''' <summary>
        ''' Defaults to False. It is passed on to EditRuleWindow and to RuleSet.SetToDefaults.
        ''' </summary>
        Public Shared ReadOnly SchedulePlusFeaturesEnabledProperty As DependencyProperty = DependencyProperty.Register("SchedulePlusFeaturesEnabled", GetType(Boolean), GetType(RuleSetView), New PropertyMetadata(False))
        Public Property SchedulePlusFeaturesEnabled As Boolean
            Get
                Return GetValue(SchedulePlusFeaturesEnabledProperty)
            End Get
            Set(value As Boolean)
                SetValue(SchedulePlusFeaturesEnabledProperty, value)
            End Set
        End Property

        Public ReadOnly Property EditRuleCommand As New DelegateCommand(Of RuleBase)(AddressOf EditRule)
        ''' <summary>
        ''' Edits a copy so that cancelling the dialog leaves the original untouched. On OK the copy
        ''' replaces the original at the same index. If the original is no longer in the list (index
        ''' -1), the edit is dropped.
        ''' </summary>
        Private Sub EditRule(ByVal rule As RuleBase)
            If rule IsNot Nothing AndAlso RuleSet IsNot Nothing Then
                Dim ruleCopy = rule.GetCopy
                ' AddRule passes True as the last argument; this call passes False.
                Dim editRuleWin As New EditRuleWindow(RuleSet.ItemType, ruleCopy, SchedulePlusFeaturesEnabled, False) With {.Owner = Window.GetWindow(Me)}
                Dim result = editRuleWin.ShowDialog()
                ' ShowDialog returns a nullable Boolean, and GetValueOrDefault treats Nothing the
                ' same as Cancel.
                If result.GetValueOrDefault Then
                    Dim i = RuleSet.Rules.IndexOf(rule)
                    If i >= 0 Then
                        RuleSet.Rules(i) = ruleCopy
                        RuleSet.SortRules()
                        StationRulesShared.CheckStationRulesListForConflicts(RuleSet.Rules.ToList)
                    End If
                End If
                editRuleWin.Close()
            End If
        End Sub

        Public ReadOnly Property AddRuleCommand As New DelegateCommand(AddressOf AddRule)
        Private Sub AddRule()
            If RuleSet IsNot Nothing Then
                ' SMS rule sets start from an SmsSeparation rule, and every other item type starts
                ' from SameAnyTime.
                Dim newRule As SeparationRule = If(RuleSet.ItemType = MediaItemTypes.SMS, New SeparationRule(RuleBase.RuleNumberEnum.SmsSeparation), New SeparationRule(RuleBase.RuleNumberEnum.SameAnyTime))
                Dim editRuleWin As New EditRuleWindow(RuleSet.ItemType, newRule, SchedulePlusFeaturesEnabled, True) With {.Owner = Window.GetWindow(Me)}
                Dim result = editRuleWin.ShowDialog()
                ' Uses the dialog's Rule rather than newRule, so whatever object the dialog hands
                ' back is what gets added.
                If result.GetValueOrDefault AndAlso editRuleWin.Rule IsNot Nothing Then
                    Dim editedRule = editRuleWin.Rule
                    RuleSet.Rules.Add(editedRule)
                    RuleSet.SortRules()
                    StationRulesShared.CheckStationRulesListForConflicts(RuleSet.Rules.ToList)
                End If
                editRuleWin.Close()
                editRuleWin = Nothing
            End If
        End Sub


        Public ReadOnly Property RemoveSelectedRulesCommand As New DelegateCommand(AddressOf RemoveSelectedRules)
        ''' <summary>
        ''' Removal does not change the relative order of the remaining rules, so no re-sort is
        ''' done; the conflict check still runs.
        ''' </summary>
        Private Sub RemoveSelectedRules()
            Dim selectedItems = CurrentItemRulesListView?.SelectedItems
            ' Count is used as a Boolean here, so any nonzero count passes.
            If selectedItems IsNot Nothing AndAlso selectedItems.Count Then
                ' ToList snapshots the selection, because removing rules from the bound list
                ' changes SelectedItems during the loop.
                For Each rule In selectedItems.Cast(Of RuleBase).ToList
                    RuleSet.Rules.Remove(rule)
                Next
                StationRulesShared.CheckStationRulesListForConflicts(RuleSet.Rules.ToList)
            End If
        End Sub
        ''' <summary>
        ''' Double-click opens the same edit dialog as EditRuleCommand for the selected row.
        ''' </summary>
        Private Sub CurrentItemRulesListView_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles CurrentItemRulesListView.MouseDoubleClick
            Try
                If CurrentItemRulesListView.SelectedItem IsNot Nothing Then
                    EditRule(CurrentItemRulesListView.SelectedItem)
                End If
            Catch ex As Exception

            End Try
        End Sub


        'Move Up
        Public ReadOnly Property MoveSelectedRulesUpCommand As New DelegateCommand(Of RuleBase)(AddressOf MoveRuleUp, AddressOf CanMoveRuleUp)
        ''' <summary>
        ''' Returns False when nothing is selected, when the item is first or not found (IndexOf
        ''' gives -1), or when more than one row is selected. A breakable rule may not move above a
        ''' non-breakable one. For example, with [A non-breakable, B breakable], B cannot move up,
        ''' which keeps non-breakable rules ahead of breakable ones.
        ''' </summary>
        Private Function CanMoveRuleUp(ByVal item As RuleBase) As Boolean
            If CurrentItemRulesListView?.SelectedItems Is Nothing Then Return False
            If RuleSet?.Rules Is Nothing Then Return False
            Dim index = RuleSet.Rules.IndexOf(item)
            If index <= 0 Then Return False
            If item.IsBreakable AndAlso RuleSet.Rules(index - 1).IsBreakable = False Then Return False
            Return CurrentItemRulesListView.SelectedItems.Count = 1
        End Function
        Private Sub MoveRuleUp(ByVal item As RuleBase)
            Dim index = RuleSet.Rules.IndexOf(item)
            If index > 0 Then
                RuleSet.Rules.Move(index, index - 1)
                ' One move changes which neighbours both directions face, so both commands are
                ' refreshed.
                MoveSelectedRulesDownCommand.RaiseCanExecuteChanged()
                MoveSelectedRulesUpCommand.RaiseCanExecuteChanged()
            End If
        End Sub

        'Move down
        Public ReadOnly Property MoveSelectedRulesDownCommand As New DelegateCommand(Of RuleBase)(AddressOf MoveRuleDown, AddressOf CanMoveRuleDown)
        ''' <summary>
        ''' Mirror of CanMoveRuleUp: the last item cannot move down, and a non-breakable rule may
        ''' not move below a breakable one.
        ''' </summary>
        Private Function CanMoveRuleDown(ByVal item As RuleBase) As Boolean
            If item Is Nothing Then Return False
            If RuleSet?.Rules Is Nothing Then Return False
            If CurrentItemRulesListView?.SelectedItems Is Nothing Then Return False
            Dim index = RuleSet.Rules.IndexOf(item)
            If index >= RuleSet.Rules.Count - 1 Then Return False
            If item.IsBreakable = False AndAlso RuleSet.Rules(index + 1).IsBreakable Then Return False
            Return CurrentItemRulesListView.SelectedItems.Count = 1
        End Function
        Private Sub MoveRuleDown(ByVal item As RuleBase)
            Dim index = RuleSet.Rules.IndexOf(item)
            ' Also guards index -1, because CanMoveRuleDown does not reject an item that is
            ' missing from the list.
            If index >= 0 AndAlso index < RuleSet.Rules.Count - 1 Then
                RuleSet.Rules.Move(index, index + 1)
                MoveSelectedRulesDownCommand.RaiseCanExecuteChanged()
                MoveSelectedRulesUpCommand.RaiseCanExecuteChanged()
            End If
        End Sub

        ''' <summary>
        ''' Shared, so rules copied in one RuleSetView can be pasted into any other instance. It
        ''' holds copies, so later edits to the originals do not change its contents.
        ''' </summary>
        Private Shared _RulesClipboard As List(Of RuleBase)
        Public ReadOnly Property CopySelectedRulesCommand As New DelegateCommand(AddressOf CopySelectedRules, AddressOf CanCopySelectedRules)
        Private Function CanCopySelectedRules() As Boolean
            If CurrentItemRulesListView?.SelectedItems Is Nothing Then Return False
            Return CurrentItemRulesListView.SelectedItems.Count > 0
        End Function
        Private Sub CopySelectedRules()
            Dim selectedItems = CurrentItemRulesListView?.SelectedItems
            If selectedItems IsNot Nothing AndAlso selectedItems.Count Then
                Dim rulesCopies As New List(Of RuleBase)()
                For Each rule In selectedItems.Cast(Of RuleBase).ToList
                    Dim ruleCopy = rule.GetCopy
                    If ruleCopy IsNot Nothing Then rulesCopies.Add(ruleCopy)
                Next
                _RulesClipboard = rulesCopies
                ' Only paste depends on the clipboard; copy's own CanExecute is refreshed on
                ' selection change.
                PasteRulesCommand.RaiseCanExecuteChanged()
            End If
        End Sub

        Public ReadOnly Property PasteRulesCommand As New DelegateCommand(AddressOf PasteRules, AddressOf CanPasteRules)
        Private Function CanPasteRules() As Boolean
            ' Count is coerced to Boolean, so an empty clipboard disables paste.
            Return _RulesClipboard IsNot Nothing AndAlso _RulesClipboard.Count
        End Function
        Private Sub PasteRules()
            If _RulesClipboard IsNot Nothing AndAlso RuleSet IsNot Nothing Then
                ' Each paste adds fresh copies, so pasting twice gives independent rules. Rules
                ' the target set rejects through RuleAllowed are skipped without notice.
                RuleSet.Rules.AddRange((From r In _RulesClipboard
                                        Where RuleSet.RuleAllowed(r)
                                        Select r.GetCopy))
                RuleSet.SortRules()
                StationRulesShared.CheckStationRulesListForConflicts(RuleSet.Rules.ToList)
            End If
        End Sub

        Public ReadOnly Property ResetRulesCommand As New DelegateCommand(AddressOf ResetRules, AddressOf CanResetRules)
        Private Function CanResetRules() As Boolean
            Return RuleSet IsNot Nothing
        End Function
        Private Sub ResetRules()
            ' String.Format fills the resource message's placeholder with a line feed.
            Dim msg = String.Format(Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.RuleResources.AreYouSureYouWantToResetRulesThisWillRemoveAllCurrentSettingsReplaceWithNewSetRulesAllSetToTheirDefaultValuesText, vbLf)
            ' The default button is No, so pressing Enter cancels; only Yes goes on to reset.
            If MessageBox.Show(msg, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
            ' Unlike the other edits, this step neither sorts nor runs the conflict check.
            RuleSet.SetToDefaults(RuleSet.ItemType, SchedulePlusFeaturesEnabled)
        End Sub

        ''' <summary>
        ''' Paste is not refreshed here because it depends only on the clipboard, not on the
        ''' selection.
        ''' </summary>
        Private Sub CurrentItemRulesListView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles CurrentItemRulesListView.SelectionChanged
            CopySelectedRulesCommand.RaiseCanExecuteChanged()
            MoveSelectedRulesDownCommand.RaiseCanExecuteChanged()
            MoveSelectedRulesUpCommand.RaiseCanExecuteChanged()
        End Sub

    End Class
End Namespace
