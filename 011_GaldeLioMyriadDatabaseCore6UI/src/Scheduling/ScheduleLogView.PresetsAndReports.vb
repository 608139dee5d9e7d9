' Builds and deletes named scheduling presets and starts the schedule reports for the current
' station. Saving copies the tasks' active flags, the day/hour restrictions and the category
' orders from Params into a ScheduleLogSettings and writes it through ScheduleStorage. After a
' successful save the cached preset list is cleared, so the lazy Presets getter reads it again
' from storage. Deleting reloads the list through the Presets setter, which notifies bindings and
' re-evaluates DeletePresetCommand. The report commands pass the view's UTC date range, or a
' widened one, to the report runners, and the constructor adjusts the date pickers' culture.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports Prism.Commands
Imports DatabaseResources = GaldeLio.MyriadDatabaseCore6.UI.My.Resources.DatabaseResources

Namespace Scheduling
Partial Public Class ScheduleLogView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IViewTileLogEditable

    ''' <summary>
    ''' Returns True only when storage reports Result = True. A Nothing result returns False with no
    ''' error shown, while any other failure is reported with its failure or exception message.
    ''' </summary>
    Private Function SaveSettingsAsPreset(ByVal presetName As String) As Boolean
        Dim logParams = Me.Params
        Dim settings As New ScheduleLogSettings With {.CreateSchedule = logParams.CreateScheduleTask.IsActive, .RemoveAllItems = logParams.RemoveAllItemsTask.IsActive, .ScheduleSongs = logParams.ScheduleSongsTask.IsActive, .ScheduleLinks = logParams.ScheduleLinksTask.IsActive, .ScheduleAdverts = logParams.ScheduleAdvertsTask.IsActive, .ShowScheduledLog = logParams.ShowScheduledLogTask.IsActive, .RefreshLog = logParams.RefreshLogTask.IsActive, .ShowWarnings = logParams.ShowWarningsTask.IsActive, .DayHourRestrictions = logParams.DayHourRestrictions}

        ' The category lists keep the order of SongCategories and LinkCategories and store only
        ' each attribute number with its active flag, so a loaded preset can restore both order
        ' and state.
        settings.SongCategoryOrder = (From Task In logParams.SongCategories Select New ScheduleLogSettings.ScheduleCategorySettings With {.CategoryNumber = Task.StationAttribute.AttributeNumber, .IsActive = Task.IsActive}).ToList()
        settings.LinkCategoryOrder = (From Task In logParams.LinkCategories Select New ScheduleLogSettings.ScheduleCategorySettings With {.CategoryNumber = Task.StationAttribute.AttributeNumber, .IsActive = Task.IsActive}).ToList()

        ' Station export settings are copied only when ShowScheduleProOptions is on. Otherwise
        ' SendToStationExports and StationExportsOrder keep whatever defaults ScheduleLogSettings
        ' gives them.
        If (ShowScheduleProOptions) Then
            settings.SendToStationExports = logParams.StationExportsTask.IsActive
            If (Me.Params.StationExports IsNot Nothing) Then
                settings.StationExportsOrder = (From Task In logParams.StationExports Select New ScheduleLogSettings.StationExportSettings With {.Reference = Task.Settings.Reference, .IsActive = Task.IsActive}).ToList()
            End If
        End If

        Dim result = _MyriadDatabase.ScheduleStorage.WriteSchedulingPreset(StationId, presetName, settings)
        If (result?.Result = True) Then
            ' Clearing the backing field skips the setter, and the notification makes bindings
            ' read Presets again, which forces the getter to reload the list from storage.
            Me._Presets = Nothing
            NotifyPropertyChanged(NameOf(Presets))
            Return True
        Else
            If (result IsNot Nothing) Then
                ___BRDebug.ReportError(DatabaseResources.SavingPresetToDatabaseErrorText, result.FailOrExceptionMessage(), False)
            End If
            Return False
        End If
    End Function

    Public ReadOnly Property SavePresetCommand As DelegateCommand = New DelegateCommand(AddressOf SavePreset, AddressOf CanSavePreset)

    Private Function CanSavePreset() As Boolean
        Return True
    End Function

    Private Sub SavePreset()
        Dim presetName As String = ""
        ' A cancelled dialog or a blank name saves nothing. The trimmed name is used both for
        ' saving and in the confirmation message.
        Dim r = GoodInputbox.Show(Me, DatabaseResources.WhatDoYouWantToCallThisPresetQuestion, presetName, "", Localisation.My.Resources.GeneralResources.SaveAsNewPresetText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Alphanumeric, 30))
        If (r AndAlso Not String.IsNullOrWhiteSpace(presetName)) Then
            If (SaveSettingsAsPreset(presetName.Trim())) Then
                MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.YourPresetHasBeenSavedAsValueText, presetName.Trim()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Only an en-US UI culture gets a custom long date pattern. The end picker is given the
        ' same CultureInfo instance, so the changed pattern applies to both pickers.
        If (String.Equals(Global.System.Globalization.CultureInfo.CurrentUICulture?.Name, "en-US", StringComparison.InvariantCultureIgnoreCase)) Then
            StartDateTimePicker.Culture = New Global.System.Globalization.CultureInfo("en-US")
            StartDateTimePicker.Culture.DateTimeFormat.LongDatePattern = "ddd, MMM d yyyy"
            EndDateTimePicker.Culture = StartDateTimePicker.Culture
        End If
    End Sub

    Dim _Presets As List(Of SchedulingPreset)
    Property Presets As List(Of SchedulingPreset)
        Get
            ' Loads lazily. It returns Nothing without querying while no log or station settings
            ' are loaded, and a failed read leaves the cache Nothing, so the next get tries again.
            If (_Presets Is Nothing) Then
                If (_Log?.StationSettings Is Nothing) Then Return Nothing
                Dim result = _MyriadDatabase.ScheduleStorage.ReadSchedulingPresets(StationId)
                Me.Presets = result?.Result
            End If
            Return Me._Presets
        End Get
        Set(value As List(Of SchedulingPreset))
            ' List equality is by reference, so any newly read list counts as a change and raises
            ' notification even when its contents are the same.
            If (_Presets Is Nothing OrElse Not _Presets.Equals(value)) Then
                _Presets = value
                NotifyPropertyChanged(NameOf(Presets))
                DeletePresetCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ReadOnly Property SelectSettingsCommand As New DelegateCommand(Of ScheduleLogSettings)(AddressOf SelectSettingsAsync)
    ReadOnly Property DeletePresetCommand As New DelegateCommand(Of SchedulingPreset)(AddressOf DeletePreset, AddressOf CanDeletePreset)

    Private Function CanDeletePreset(ByVal item As SchedulingPreset) As Boolean
        ' Deleting needs the current user's CanMassEditLog permission. If any object along that
        ' chain is Nothing, the check counts as False.
        If (Not If(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)) Then Return False
        Return True
    End Function

    Private Sub DeletePreset(ByVal item As SchedulingPreset)
        ' The dialog defaults to No, and any answer other than No goes ahead. vbLf is passed as
        ' the second format argument so the message text can include a line break.
        If (MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToDeletePresetValueQuestionText, item.PresetName, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No) Then
            Dim result = MyriadDatabase.ScheduleStorage.DeleteSchedulingPreset(StationId, item.PresetName)
            ' A non-empty failure message is shown as a warning. Otherwise the list is reloaded
            ' only on confirmed success, and a Nothing result does neither.
            If (result?.FailOrExceptionMessage() > "") Then
                MessageBox.Show(result.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            ElseIf (result?.IsSuccess() = True) Then
                Me.Presets = MyriadDatabase.ScheduleStorage.ReadSchedulingPresets(StationId)?.Result
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking remove-all turns on all three scheduling tasks and every song and link category.
    ''' Unchecking it leaves these flags as they are.
    ''' </summary>
    Private Sub RemoveAllItemsCheckBox_Checked(sender As Object, e As RoutedEventArgs) Handles RemoveAllItemsCheckBox.Checked
        Me.Params.ScheduleSongsTask.IsActive = True
        Me.Params.ScheduleLinksTask.IsActive = True
        Me.Params.ScheduleAdvertsTask.IsActive = True
        For Each cat In Me.Params.SongCategories : cat.IsActive = True : Next
        For Each cat In Me.Params.LinkCategories : cat.IsActive = True : Next
    End Sub

    ReadOnly Property RunClockAssignmentReportCommand As New DelegateCommand(AddressOf RunClockAssignmentReport, AddressOf CanRunClockAssignmentReport)

    Private Function CanRunClockAssignmentReport() As Boolean
        Return True
    End Function

    Private Sub RunClockAssignmentReport()
        ___BRDebug.EnterMethod2(DebugMode.Standard, "")
        Try
            ' The async report call is not awaited here, so the Try only catches exceptions thrown
            ' before the call returns.
            Reports.Scheduling.RunClockAssignmentReportAsync(Window.GetWindow(Me), MyriadDatabase, StationId, MyriadDatabase.DirectoryDatabase, Params.StartDateTimeUtc, Params.EndDateTimeUtc, False)
            ___BRDebug.ExitMethod2(DebugMode.Standard, "Success")
        Catch ex As Exception
            ___BRDebug.ReportError(DatabaseResources.DisplayingScheduleWarningsReportText, ex, False)
            ___BRDebug.ExitMethod2(DebugMode.Standard, "Failed")
        End Try
    End Sub

    ReadOnly Property RunScheduledHourInfoReportCommand As New DelegateCommand(AddressOf ExecuteRunScheduledHourInfoReport, AddressOf CanExecuteRunScheduledHourInfoReport)

    Private Function CanExecuteRunScheduledHourInfoReport() As Boolean
        Return True
    End Function

    Private Sub ExecuteRunScheduledHourInfoReport()
        ___BRDebug.EnterMethod2(DebugMode.Standard, "")

        'We have to increase the date range to ensure that there are at least two scheduled weeks
        Dim startDateTimeUtc = StartOfWeek(Params.StartDateTimeUtc.ToLocalTime()).AddDays(-7).ToUniversalTime()
        ' Both ends are moved to local week boundaries before converting back to UTC. Start
        ' becomes the start of the week before the start's week. End becomes one second before the
        ' start of the week after the end's week, so that week is fully included.
        Dim endDateTimeUtc = StartOfWeek(Params.EndDateTimeUtc.ToLocalTime()).AddDays(7).ToUniversalTime().AddSeconds(-1)

        Try
            Reports.ScheduledLog.RunScheduledHourInformationReport(Me, Me._Log, startDateTimeUtc, endDateTimeUtc, False)
            ___BRDebug.ExitMethod2(DebugMode.Standard, "Success")
        Catch ex As Exception
            ___BRDebug.ReportError(DatabaseResources.DisplayingScheduleHourInformationReportText, ex, False)
            ___BRDebug.ExitMethod2(DebugMode.Standard, "Failed")
        End Try
    End Sub

    ReadOnly Property RunScheduleWarningsReportCommand As New DelegateCommand(AddressOf ExecuteRunScheduleWarningsReport, AddressOf CanExecuteRunScheduleWarningsReport)

    Private Function CanExecuteRunScheduleWarningsReport() As Boolean
        Return True
    End Function

    Private Sub ExecuteRunScheduleWarningsReport()
        ___BRDebug.EnterMethod2(DebugMode.Standard, "")
        ' Unlike the hour information report, this report uses the unchanged Params range.
        Reports.ScheduledLog.RunScheduleWarningsReport(Me, Me._Log, Params.StartDateTimeUtc, Params.EndDateTimeUtc, False)
        ___BRDebug.ExitMethod2(DebugMode.Standard, "Success")
    End Sub

End Class
End Namespace
