' Deletes the element selected in the schedule browser after one or more Yes/No confirmations,
' each with No as its default button. It then calls the storage delete that matches
' ScheduleElementType and refreshes the list only when storage reports success. Default elements
' get a second confirmation. Station rules also list the clocks that use them before deletion goes
' ahead.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data

Namespace Schedule

Partial Public Class ScheduleElementBrowserWindow
   Inherits Window

   Public Delegate Sub EditItemMethod(ByVal sender As Object, ByVal stationInfo As StationInfo, ByVal item As IScheduleElement)

   ''' <summary>
   ''' Being an Async Sub, it returns to its caller at the first Await, so the caller cannot wait
   ''' for the deletion or catch its exceptions.
   ''' </summary>
   Private Async Sub DeleteItemAsync()

      If SelectedItem Is Nothing Then Exit Sub
      Dim reply = MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.AreYouSureYouWantToDeleteValueQuestionText, SelectedItem.ElementName), GetApplicationTitle(),
                                  MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
      If reply = MessageBoxResult.No Then Exit Sub

      ' HasIsDefault guards IsDefault, so element kinds without a default flag skip this second
      ' confirmation.
      If SelectedItem.HasIsDefault AndAlso SelectedItem.IsDefault = True Then
         ' This element is set as a default, but reflect a warning...
         Dim reply2 = MessageBox.Show(String.Format(My.Resources.DatabaseResources.ValueSetAsDefaultYouDeleteThisThenYouMustSelectNewDefaultOrMyriadScheduleMayNotScheduleAsExpectedQuestionText,
                                          SelectedItem.ElementName, EnumFunctions.EnumDescription(ScheduleElementType), vbLf), GetApplicationTitle(),
                                       MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
         If reply2 = MessageBoxResult.No Then Exit Sub
      End If

      Select Case ScheduleElementType
         Case ScheduleElementTypeEnum.StationRules
            ' The null-conditional check treats a missing reply the same as an empty one, so
            ' deletion goes ahead without the clock warning.
            Dim reply2 = Await _MyriadDatabase.ScheduleStorage.ReadClocksUsingStationRuleAsync(SelectedItem.ElementReference)
            If reply2?.Result IsNot Nothing AndAlso reply2.Result.Any Then
               ' Each clock is quoted, indented and put on its own line, e.g. two clocks give "
               ' 'Morning'" and "     'Evening'" separated by a line break.
               Dim clocklist = String.Join(vbCrLf, reply2.Result.Select(Function(c) $"     '{c.ClockName}'"))
               Dim replyClock = MessageBox.Show(String.Format(My.Resources.RuleResources.WarningFollowingClocksAreUsingThisStationRulesSetWillBeResetToUseDefaultStationRulesAreYouSureYouWantToContinueQuestionText,
                           vbLf, clocklist), GetApplicationTitle(),
                                       MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
               If replyClock = MessageBoxResult.No Then Exit Sub
            End If

            ' Station rules and assignment sets are deleted under the item's own StationId,
            ' whereas clocks use the window's StationInfo.StationId.
            Dim result = Await _MyriadDatabase.ScheduleStorage.DeleteStationRulesAsync(SelectedItem.StationId, SelectedItem.ElementReference)
            If result IsNot Nothing Then
               If result.Result Then
                  RefreshItemsAsync()
               ElseIf result.FailOrExceptionMessage > "" Then
                  MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage), GetApplicationTitle,
                                  MessageBoxButton.OK, MessageBoxImage.Exclamation)
               End If
            End If

         Case ScheduleElementTypeEnum.Clock, ScheduleElementTypeEnum.ClockTemplate

            ' Only a True reply refreshes; otherwise the list stays as it is and no message is
            ' shown here.
            Dim deleted = Await _MyriadDatabase.ScheduleStorage.DeleteClockAsync(StationInfo.StationId, SelectedItem.ElementReference, False)
            If deleted = True Then
               RefreshItemsAsync()
            End If

         Case ScheduleElementTypeEnum.ClockAssignmentSet
            Dim result = Await _MyriadDatabase.ScheduleStorage.DeleteClockAssignmentSetAsync(SelectedItem.StationId, SelectedItem.ElementReference)
            ' A Nothing result ends silently, with neither a refresh nor a message.
            If result Is Nothing Then
               Exit Sub
            End If
            If result.Result Then
               RefreshItemsAsync()
            ElseIf result.FailOrExceptionMessage > "" Then
               MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage), GetApplicationTitle,
                               MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
      End Select
   End Sub

End Class
End Namespace
