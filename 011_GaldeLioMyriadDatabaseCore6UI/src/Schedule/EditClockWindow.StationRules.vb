Imports System.ComponentModel
Imports System.Windows.Markup
Imports Telerik.Windows.Controls
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Clocks
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule
Partial Public Class EditClockWindow
    Inherits System.Windows.Window


    ''' <summary>
    ''' Updates the selected station rules, and (optionally) updates the category weightings display 
    ''' </summary>
    ''' <param name="updateWeightings">Indicates if the category weightings are to be updated</param>
    Private Async Function UpdateSelectedStationRulesAsync(updateWeightings As Boolean) As Task

        ' Only a reference above zero names a stored set; zero or negative reads the defaults
        ' stored with the station.
        If _StationRulesReference > 0 Then
            SelectedStationRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(_StationRulesReference, True)
        Else
            ' Use defaults stored with the station
            SelectedStationRules = Await _MyriadDatabase.ScheduleStorage.ReadDefaultStationRulesAsync(Station.StationId, True)
        End If
        If updateWeightings Then
            UpdateCategoryWeightingsDisplay()
        End If

    End Function

    Private Async Sub RefreshStationRules()

        Using Wc As New WaitCursor
            ' Change the currently selected item in the station rules combobox to a non-existant set
            ' This means the binding won't attempt to set a non-existant item
            Dim OldItem As Integer = StationRulesReference
            StationRulesReference = -1
            ' Reload from the file lib
            Await LoadStationRulesListAsync()

            ' Update combobox
            StationRulesComboBox.GetBindingExpression(System.Windows.Controls.ItemsControl.ItemsSourceProperty).UpdateSource()

            If AllStationRules IsNot Nothing AndAlso AllStationRules.Any(Function(r) r.RulesReference = OldItem) Then
                ' The station rules previously selected still exist; re-select them
                StationRulesReference = OldItem
            Else
                ' Zero is not above zero, so UpdateSelectedStationRulesAsync falls back to the
                ' station defaults.
                StationRulesReference = 0
            End If
        End Using
    End Sub



    Private Async Sub ExecuteEditRulesAsync(item As CategorySettings)

        If item?.RuleSet Is Nothing Then
            Return
        End If
        If Clock Is Nothing Then
            Return
        End If
        Dim ClockCategoryType As MediaItemTypes = item.Weighting.ItemType

        ' The dialog edits a copy, so cancelling leaves item.RuleSet unchanged; results are copied
        ' back only when the dialog returns True.
        Dim NewRs As RuleSet = item.RuleSet.GetCopy
        If NewRs.OverrideDefaultRules = False Then
            ' Should be empty.  Add the station default rules if the log uses rotations, else the item type default
            NewRs.Rules.Clear
            Dim BaseRs As RuleSet = Nothing
            If MyriadDatabase.GetSharedPlayoutLog(Clock.StationId, False) IsNot Nothing Then
                Dim Sr As StationRules = Await _MyriadDatabase.ScheduleStorage.ReadDefaultStationRulesAsync(Clock.StationId, False)
                If Sr IsNot Nothing Then

                    ' Item types other than Link and Media leave BaseRs empty and get the item
                    ' type default.
                    Select Case ClockCategoryType
                        Case MediaItemTypes.Link
                            Sr.LinkCategoriesRuleSet.TryGetValue(item.Weighting.ItemCategory, BaseRs)
                        Case MediaItemTypes.Media
                            Sr.SongCategoriesRuleSet.TryGetValue(item.Weighting.ItemCategory, BaseRs)
                    End Select
                End If
            End If

            If BaseRs Is Nothing Then
                ' Nothing found, or the day does not use rotations, use the item type default
                BaseRs = New RuleSet(ClockCategoryType, RuleSet.SetTypeEnum.ClockCategory, 0, item.Weighting.ItemCategory)
            End If
            If BaseRs IsNot Nothing Then
                For Each r In BaseRs.Rules
                    ' Each rule is copied so edits in the dialog do not change the station default
                    ' rule set.
                    NewRs.Rules.Add(r.GetCopy)
                Next
            End If
        End If

        Dim Er As New Rules.EditRuleSetWindow(MyriadDatabase, Clock.StationId, CType(ClockCategoryType, MyriadItemTypes), Rules.EditRuleSetWindow.RuleTypeEnum.ClockCategory) With {.SchedulePlusFeaturesEnabled = SchedulePlusFeaturesEnabled, .RuleSet = NewRs, .Owner = Me}
        HelperWpf.CenterOverElement(Er, Me)
        If Er.ShowDialog() Then
            With item.RuleSet
                .OverrideDefaultRules = NewRs.OverrideDefaultRules
                .Rules = NewRs.Rules
            End With
        End If

    End Sub



    Private Async Sub AttributeComboBox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        ' Determine the clock attributes that now apply
        If Clock Is Nothing Then
            Return
        End If
        ' Cancelling the previous token stops its pending delay, so several selection changes
        ' within 250 ms trigger only one start time recalculation, for the last change.
        If _AUSCts IsNot Nothing Then
            _AUSCts.Cancel
            _AUSCts = Nothing
        End If
        _AUSCts = New Threading.CancellationTokenSource
        Dim CTok As Threading.CancellationToken = _AUSCts.Token

        Try
            ' A cancelled delay throws TaskCanceledException, which skips the recalculation for
            ' the superseded change.
            Await Task.Delay(250, CTok)
            Await UpdateClockItemsStartTimesAsync
        Catch ex As TaskCanceledException
            ' Do nothing - update started again before the delay elapsed.
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each member is a separate bit, so values combine, e.g. SongCats Or LinkCats = 768; All =
    ''' 65535 sets every bit up to 32768.
    ''' </summary>
    <Flags>
    Public Enum EnableClockSettingsFlags As Integer
        All = 65535
        GeneralSettings = 2
        Minutage = 8
        Name = 16
        LogUse = 32
        StartAndFinishItems = 64
        SongCats = 256
        LinkCats = 512
        IsNowClock = 1024
        _All = All
        _Date = 2048
    End Enum


End Class
End Namespace
