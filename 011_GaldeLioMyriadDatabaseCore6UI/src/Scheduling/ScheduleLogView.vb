' Loads a station's scheduling state into this view and maps saved scheduler settings onto the
' task flags and ordered category and export lists held in Params. StartupAsync drives the load.
' It fetches the shared playout log and the enabler code, checks export entitlements, reads the
' default preset from station settings, and awaits SelectSettingsAsync before refreshing the date
' display and command states. SelectSettingsAsync reads station settings from _Log, so it relies
' on a log already being loaded. StartedResetEvent is set in a Finally block so waiters are
' released however loading ends.
Option Strict On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.CrontabBuilder6
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.ChartView.Core

Namespace Scheduling
    Partial Public Class ScheduleLogView
        Inherits System.Windows.Controls.UserControl

#Region " Implements "

        Implements INotifyPropertyChanged
        Implements IViewTileLogEditable
        Implements IViewTileStation
        Implements IViewTileDatabase

#End Region

#Region " Methods "

#Region " Core interface "

        ''' <summary>
        ''' Applies one settings object to Params: task flags, day and hour restrictions, then the
        ''' song, link and export lists, each rebuilt in the saved order with the saved active
        ''' states.
        ''' </summary>
        Private Async Function SelectSettingsAsync(ByVal schSettings As ScheduleLogSettings) As Task
            With Params
                ' Nothing is replaced by a fresh settings object, so every flag and order comes
                ' from its default rather than failing.
                If schSettings Is Nothing Then
                    schSettings = New ScheduleLogSettings
                End If

                .CreateScheduleTask.IsActive = schSettings.CreateSchedule
                .RemoveAllItemsTask.IsActive = schSettings.RemoveAllItems
                .ScheduleSongsTask.IsActive = schSettings.ScheduleSongs
                .ScheduleLinksTask.IsActive = schSettings.ScheduleLinks
                .ScheduleAdvertsTask.IsActive = schSettings.ScheduleAdverts
                .RefreshLogTask.IsActive = schSettings.RefreshLog
                .ShowScheduledLogTask.IsActive = schSettings.ShowScheduledLog
                .ShowWarningsTask.IsActive = schSettings.ShowWarnings

                ' The restrictions are stored on the property and also passed to
                ' SetDayHourRestrictions, so both receive the same value.
                .DayHourRestrictions = schSettings.DayHourRestrictions
                .SetDayHourRestrictions(schSettings.DayHourRestrictions)

                ' If this read returns Nothing, neither category list is rebuilt and
                ' SongCategories and LinkCategories keep their previous contents.
                Dim bookendsList As List(Of StationAttribute) = Await _MyriadDatabase.ReadStationAttributesAsync(AttributesStationId, CType(-1, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Bookends, False)

                If bookendsList IsNot Nothing Then
                    Dim attributesToShowList As List(Of ScheduleLogParams.CategoryDisplayTask)
                    Dim attributesNotToShowList As List(Of ScheduleLogParams.CategoryDisplayTask)

                    ' Song categories are the bookend attributes with ItemType 0, sorted by
                    ' attribute number and created inactive.
                    attributesToShowList = (From B In bookendsList Where B.ItemType = 0 Order By B.AttributeNumber Select New ScheduleLogParams.CategoryDisplayTask(B, False)).ToList
                    If _Log.StationSettings.LogImport.EnableSimulcastLogImport = True Then
                        ' A Simulcast pseudo-category with number -2 goes first and starts active,
                        ' so a saved order can refer to it by -2.
                        attributesToShowList.Insert(index:=0, item:=New ScheduleLogParams.CategoryDisplayTask(New StationAttribute(AttributesStationId, CType(7, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Bookends, -2, "(Simulcast)", Nothing), True))
                    End If

                    If _Log.StationSettings.Scheduling.EnableVirtualCategories = True Then
                        ' The virtual category is appended after the real ones and starts active.
                        attributesToShowList.Add(New ScheduleLogParams.CategoryDisplayTask(DbCoreShared.GetNewVirtualCategoryStationAttribute(AttributesStationId, CType(7, MediaItemTypes)), True))
                    End If

                    attributesNotToShowList = New List(Of ScheduleLogParams.CategoryDisplayTask)
                    ' Saved entries are matched by category number and moved across in saved order
                    ' with their saved IsActive. Entries for categories that no longer exist are
                    ' skipped. For example, with available 1, 2, 3 and saved order 3 (active), 1
                    ' (inactive), the result begins 3, 1.
                    If schSettings.SongCategoryOrder IsNot Nothing Then
                        For Each O In schSettings.SongCategoryOrder
                            Dim Task As ScheduleLogParams.CategoryDisplayTask = attributesToShowList.FirstOrDefault(Function(F) F.StationAttribute.AttributeNumber = O.CategoryNumber)
                            If Task IsNot Nothing Then
                                Task.IsActive = O.IsActive
                                attributesToShowList.Remove(Task)
                                attributesNotToShowList.Add(Task)
                            End If
                        Next
                    End If

                    ' Categories missing from the saved order follow in their built order with
                    ' their default state, so the example ends 3, 1, 2 with 2 inactive.
                    If attributesToShowList.Count > 0 Then
                        attributesNotToShowList.AddRange(attributesToShowList)
                    End If

                    .SongCategories = New ObservableCollection(Of ScheduleLogParams.CategoryDisplayTask)(attributesNotToShowList)


                    ' Link categories repeat the song procedure for bookends with ItemType 2,
                    ' using LinkCategoryOrder. Link categories get no virtual category.
                    attributesToShowList = (From B In bookendsList Where B.ItemType = 2 Order By B.AttributeNumber Select New ScheduleLogParams.CategoryDisplayTask(B, False)).ToList
                    If _Log.StationSettings.LogImport.EnableSimulcastLogImport = True Then
                        attributesToShowList.Insert(index:=0, item:=New ScheduleLogParams.CategoryDisplayTask(New StationAttribute(AttributesStationId, CType(3, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Bookends, -2, "(Simulcast)", Nothing), True))
                    End If


                    attributesNotToShowList = New List(Of ScheduleLogParams.CategoryDisplayTask)
                    If schSettings.LinkCategoryOrder IsNot Nothing Then
                        For Each O In schSettings.LinkCategoryOrder
                            Dim Task As ScheduleLogParams.CategoryDisplayTask = attributesToShowList.FirstOrDefault(Function(F) F.StationAttribute.AttributeNumber = O.CategoryNumber)
                            If Task IsNot Nothing Then
                                Task.IsActive = O.IsActive
                                attributesToShowList.Remove(Task)
                                attributesNotToShowList.Add(Task)
                            End If
                        Next
                    End If

                    If attributesToShowList.Count > 0 Then
                        attributesNotToShowList.AddRange(attributesToShowList)
                    End If

                    .LinkCategories = New ObservableCollection(Of ScheduleLogParams.CategoryDisplayTask)(attributesNotToShowList)

                End If

                ' Station exports are offered only with Schedule Pro options. The null-conditional
                ' makes sxList Nothing when the read returns Nothing, which hides the task.
                If ShowScheduleProOptions = True Then
                    Dim sxList As List(Of IStationExportSettings) = (Await _MyriadDatabase.ReadStationExportsAsync(StationId, True))?.Result

                    If HasItems(sxList) = True Then
                        Dim sxDisplayList As List(Of ScheduleLogParams.StationExportsDisplayTask)
                        Dim sxDisplayNotToShowList As List(Of ScheduleLogParams.StationExportsDisplayTask)


                        ' Each export starts active when its settings are enabled. The saved order
                        ' below matches exports by Reference rather than by position.
                        sxDisplayList = (From B In sxList Select New ScheduleLogParams.StationExportsDisplayTask(B, B.IsEnabled)).ToList
                        .StationExportsTask.IsActive = schSettings.SendToStationExports
                        sxDisplayNotToShowList = New List(Of ScheduleLogParams.StationExportsDisplayTask)
                        If schSettings.StationExportsOrder IsNot Nothing Then
                            For Each O In schSettings.StationExportsOrder
                                Dim Task As ScheduleLogParams.StationExportsDisplayTask = sxDisplayList.FirstOrDefault(Function(F) F.Settings.Reference = O.Reference)
                                If Task IsNot Nothing Then
                                    Task.IsActive = O.IsActive
                                    sxDisplayList.Remove(Task)
                                    sxDisplayNotToShowList.Add(Task)
                                End If
                            Next
                        End If

                        ' Exports absent from the saved order keep their read order after the
                        ' saved ones.
                        If sxDisplayList.Count > 0 Then
                            sxDisplayNotToShowList.AddRange(sxDisplayList)
                        End If

                        .StationExports = New ObservableCollection(Of ScheduleLogParams.StationExportsDisplayTask)(sxDisplayNotToShowList)
                        ' The export task is shown only when at least one export exists, which is
                        ' what HasItems is checked for here.
                        .StationExportsTask.IsVisible = True
                    Else
                        .StationExportsTask.IsVisible = False
                    End If
                Else
                    .StationExportsTask.IsVisible = False
                End If
            End With
        End Function

#End Region

        ''' <summary>
        ''' Async Sub, so callers cannot await it and wait on StartedResetEvent instead. The early
        ''' exit comes before the Try, so this path returns without setting that event.
        ''' </summary>
        Private Async Sub StartupAsync()
            If _MyriadDatabase Is Nothing OrElse _StationInfoViewModel Is Nothing Then
                Exit Sub
            End If

            Try
                Try
                    ' Disposing the WaitCursor at End Using restores the cursor after every step
                    ' inside, including the awaited ones.
                    Using Cursor As New WaitCursor
                        Log = _MyriadDatabase.GetSharedPlayoutLog(_StationInfoViewModel.Model.StationId, False)
                        If StationInfoViewModel IsNot Nothing AndAlso StationInfoViewModel.EnablerCodeInfo Is Nothing Then
                            ' Enabler info is read only while the view model has none, then kept
                            ' on the view model.
                            StationInfoViewModel.EnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(_StationInfoViewModel.Model.StationId, False, False, False)

                            ' Schedule Pro options need both loaded enabler info and its
                            ' SchedulePlus flag.
                            ShowScheduleProOptions = Not StationInfoViewModel?.EnablerCodeInfo Is Nothing AndAlso StationInfoViewModel.EnablerCodeInfo.SchedulePlus
                        Else
                            ShowScheduleProOptions = False
                        End If

                        Dim res As BooleanResult = Await _MyriadDatabase.CheckStationExportFormatsEntitlementsAsync(StationId)

                        ' The warning appears only for a non-empty message, and loading continues
                        ' after it.
                        If res?.FailOrExceptionMessage > "" Then
                            MessageBox.Show(res.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        End If

                        Dim p As ScheduleLogParams = Params

                        UpdateTaskCaptions()

                        ' And evaluates both conditions. Advanced mode options are hidden only
                        ' when main log import is enabled and import priority is No.
                        If Log.StationSettings.MainLogs.IsImportEnabled And Log.StationSettings.LogImport.Priority = StationSettings.LogImportPriorityEnum.No Then
                            ShowAdvancedScheduleModeOptions = False
                        Else
                            ShowAdvancedScheduleModeOptions = True

                            ' Item counts are read for the family station, which may differ from
                            ' the station this view shows.
                            _MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(_StationInfoViewModel.Model.FamilyStationId, False)
                        End If


                        Dim defaultSchedulerSettings As ScheduleLogSettings = Nothing
                        Try
                            ' IgnoreAndPopulate fills members missing from the JSON with their
                            ' declared defaults. Any parse failure is swallowed, leaving Nothing,
                            ' which SelectSettingsAsync turns into fresh settings.
                            defaultSchedulerSettings = JsonConvert.DeserializeObject(Of ScheduleLogSettings)(Log.StationSettings.StringSetting("SchedulingPreset.(Default)", ""), New JsonSerializerSettings With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate})
                        Catch ex As Exception

                        End Try
                        ' This call is awaited, so the category and export lists are filled before
                        ' UpdateDateDisplay, the wait cursor's disposal and the CanExecute refresh
                        ' run, and exceptions it raises are caught by the Try blocks here.
                        Await SelectSettingsAsync(defaultSchedulerSettings)

                        ' The date display is refreshed only after the settings and lists are
                        ' applied.
                        UpdateDateDisplay(True)
                    End Using

                    ' This runs after the Using, so the cursor is already restored. CanExecute is
                    ' re-evaluated now that Log and Params are populated.
                    HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
                Catch ex As Exception
                    ' Load errors are shown to the user and not rethrown. Execution then reaches
                    ' the Finally block.
                    MessageBox.Show(ex.Message, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                End Try
            Finally
                ' Setting the event in Finally releases anything waiting on startup even when
                ' loading throws, because the inner Catch handles every error.
                StartedResetEvent.Set()
            End Try
        End Sub

#End Region

    End Class

End Namespace
