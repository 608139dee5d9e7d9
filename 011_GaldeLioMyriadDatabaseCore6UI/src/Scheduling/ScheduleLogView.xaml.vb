' A WPF tile that schedules a station's log, keeping the MyriadDatabase, the MyriadLog being
' worked on, the user and a ScheduleLogParams object that the XAML bindings use. Its setters raise
' PropertyChanged only when the value differs, and the Log setter also refreshes the computed
' IsBusy and Presets. UpdateDateDisplay reads the log's last scheduled sequence to build a
' "scheduled until" caption and, on request, to preset the Params date range for the current
' ScheduleMode. SetInitialDates first waits on StartedResetEvent, so callers block until that
' event has been set.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports Prism.Commands
Imports System.Threading
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports GaldeLio.Common6.UI
Imports System.ComponentModel

Namespace Scheduling
Partial Public Class ScheduleLogView
    Inherits UserControl
    Implements IViewTileLogEditable, IViewTileStation, IViewTileDatabase, INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Property names are passed as plain strings, so each one must match the bound property's name
    ''' exactly or the binding won't refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

#Region "IViewTile Implementation"
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    ''' <summary>
    ''' Returns True without reading the element, and GetXml returns Nothing, so no layout state is
    ''' saved or restored for this tile.
    ''' </summary>
    Public Function SetXml(x As System.Xml.Linq.XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        Return True
    End Function

    Public Function GetXml() As System.Xml.Linq.XElement Implements IViewTile.GetXml
        Return Nothing
    End Function

    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
    Public Property StationId As Integer Implements IViewTileStation.StationId
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId

    ''' <summary>
    ''' Start and restart run the same startup routine.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        StartupAsync()
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile
        StartupAsync()
    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
    End Sub

#End Region

#Region "event overrides"
    ''' <summary>
    ''' Links from Dayview or ListView log - to allow Scroll To selected in other tabs.
    ''' </summary>
    Public Event DisplayLogView As IViewTileLogEditable.DisplayLogViewEventHandler Implements IViewTileLogEditable.DisplayLogView

#End Region

#Region "properties"
    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' When both the stored value and the new value are Nothing, this test is still true,
            ' so assigning Nothing again raises a notification each time.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                ' Clearing the database clears the _Log field directly rather than going through
                ' the Log setter, so the Log, IsBusy and Presets notifications are not raised
                ' here; the WithEvents handlers are detached from the old log.
                If _MyriadDatabase Is Nothing Then
                    _Log = Nothing
                End If
                Me.NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Being WithEvents, each assignment to this field moves the Handles clauses for
    ''' PropertyChanged and HoursChangedEvent to the new log.
    ''' </summary>
    Private WithEvents _Log As MyriadLog
    Public Property Log As MyriadLog
        Get
            Return _Log
        End Get
        Private Set(value As MyriadLog)
            If _Log Is Nothing OrElse Not _Log.Equals(value) Then
                _Log = value
                Me.NotifyPropertyChanged("Log")
                Me.NotifyPropertyChanged("IsBusy")
                Me.NotifyPropertyChanged("Presets")
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no log this returns False even if a progress flag is still set; otherwise it is True
    ''' while any one of the six operation flags is set.
    ''' </summary>
    Public ReadOnly Property IsBusy As Boolean
        Get
            If _Log Is Nothing Then
                Return False
            ElseIf _SchedulingInProgress Then
                Return True
            ElseIf _RemovingInProgress Then
                Return True
            ElseIf _ScheduleAdvertsInProgress Then
                Return True
            ElseIf _RemoveAdvertsInProgress Then
                Return True
            ElseIf _RefreshLogInProgress Then
                Return True
            ElseIf _SendToPlayoutInProgress Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only AutoScheduleActive is acted on. Once it turns off, the cancellation source is dropped
    ''' and IsCancellable and the cancel command are re-evaluated, so the cancel option follows the
    ''' log's own state.
    ''' </summary>
    Private Sub _Log_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Log.PropertyChanged
        Select Case e.PropertyName
            Case "AutoScheduleActive"
                StartProcessCommand.RaiseCanExecuteChanged()
                NotifyPropertyChanged("IsBusy")
                If Not _Log.AutoScheduleActive Then
                    _Cts = Nothing
                    NotifyPropertyChanged("IsCancellable")
                    CancelProcessCommand.RaiseCanExecuteChanged()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only hour deletions, insertions and rebuilds refresh the caption, and setDates is False so
    ''' any dates already chosen in Params are kept.
    ''' </summary>
    Private Sub _Log_HoursChangedEvent(sender As ILog, e As ILog.LogHoursChangedEventArgs) Handles _Log.HoursChangedEvent
        Select Case e.ChangeType
            Case ILog.HoursChangeTypeEnum.DeleteHours, ILog.HoursChangeTypeEnum.InsertHours, ILog.HoursChangeTypeEnum.RebuildHours
                UpdateDateDisplay(False)
        End Select
    End Sub

    Public Property StationInfoViewModel As StationInfoViewModel
        Get
            Return _StationInfoViewModel
        End Get
        Set(value As StationInfoViewModel)
            If _StationInfoViewModel Is Nothing OrElse Not _StationInfoViewModel.Equals(value) Then
                _StationInfoViewModel = value
                Me.NotifyPropertyChanged("StationInfoViewModel")
                Me.NotifyPropertyChanged("IsPassOrderEditable")
            End If
        End Set
    End Property
    Private _StationInfoViewModel As StationInfoViewModel


    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                Me.NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
    Private _CurrentUser As MyriadUser

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback
        Get
            Return _AppCallback
        End Get
        Set(value As IAppCallback)
            If _AppCallback Is Nothing OrElse Not _AppCallback.Equals(value) Then
                _AppCallback = value
                Me.NotifyPropertyChanged("AppCallback")
            End If
        End Set
    End Property
    Private _AppCallback As IAppCallback

    Public Property DisplayShowScheduledLogOption As Boolean
        Get
            Return _DisplayShowScheduledLogOption
        End Get
        Set(value As Boolean)
            If _DisplayShowScheduledLogOption <> value Then
                _DisplayShowScheduledLogOption = value

                ' Params starts as a new instance, so this is skipped only if Params has been set
                ' to Nothing.
                If Params IsNot Nothing Then
                    Params.ShowScheduledLogTask.IsVisible = Me.DisplayShowScheduledLogOption
                End If

                Me.NotifyPropertyChanged("DisplayShowScheduledLogOption")
            End If
        End Set
    End Property
    Private _DisplayShowScheduledLogOption As Boolean


    Public Sub SetInitialDates(startDateUtc As Date, endDateUtc As Date)
        ' Blocks the calling thread until StartedResetEvent is set, so the dates are not written
        ' into Params before that point.
        StartedResetEvent.Wait()


        With Params
            .StartDateTimeUtc = startDateUtc
            .EndDateTimeUtc = endDateUtc
        End With
    End Sub

    ''' <summary>
    ''' setDates chooses between only refreshing the caption and also overwriting Params start and
    ''' end dates with defaults for the current ScheduleMode.
    ''' </summary>
    Private Sub UpdateDateDisplay(setDates As Boolean)

        If _Log Is Nothing Then
            ScheduledUntilCaption = Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources.NotApplicableInitialsText
            Return
        End If

        ' The Using block restores the cursor even if reading the last sequence throws.
        Using New WaitCursor()
            Dim LastSequence As LogItemSequence = _Log.ReadLastSequence
            ' A SequenceBase of zero or less is taken to mean nothing has been scheduled yet.
            If LastSequence.SequenceBase > 0 Then
                Dim tmpDate As Date = LogItemSequence.GetUtcDateTimeFromSequenceBase(LastSequence.SequenceBase)
                tmpDate = tmpDate.ToLocalTime()
                ' Shows the end of the last scheduled hour: if the sequence maps to 10:00 UTC and
                ' local time is UTC+1, the caption shows 11:59:59 local in the culture's full
                ' date/time pattern.
                tmpDate = tmpDate.AddHours((1))
                tmpDate = tmpDate.AddSeconds((-1))
                ScheduledUntilCaption = tmpDate.ToString("F")

                If setDates Then
                    Select Case ScheduleMode
                        ' Example in UTC+1 with the last sequence at 10:00 UTC: start becomes
                        ' 11:00 UTC, and end becomes 23:59:59 local on that day, which is 22:59:59
                        ' UTC.
                        Case ScheduleLogViewModeEnum.Schedule
                            With Params
                                'set the StartDateTime to the hour after the last scheduled sequence
                                .StartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(LastSequence.SequenceBase).AddHours(1).ToUniversalTime

                                'set the end time to midnight on the start date
                                .EndDateTimeUtc = Params.StartDateTimeUtc.ToLocalTime.Date.AddDays(1).AddSeconds(-1).ToUniversalTime
                            End With
                        ' Start and end are the same value, so the range covers the single last
                        ' scheduled hour.
                        Case ScheduleLogViewModeEnum.UnSchedule
                            With Params
                                ' set dates for 1 hour only as only one hour can be unscheduled at a time
                                .StartDateTimeUtc = LastSequence.SequenceBaseDateTimeUtc
                                .EndDateTimeUtc = LastSequence.SequenceBaseDateTimeUtc
                            End With
                        ' Start is local midnight of the last sequence's day, expressed in UTC.
                        ' End adds one day minus one second to that UTC value, giving 23:59:59 on
                        ' the same local day.
                        Case ScheduleLogViewModeEnum.ScheduleAdverts
                            With Params
                                'set the StartDateTime to the last scheduled sequence's day 00:00:00 with sequences being by UTC
                                .StartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(LastSequence.SequenceBase).ToLocalTime.Date.ToUniversalTime

                                'set the end time to midnight on the start date
                                .EndDateTimeUtc = Params.StartDateTimeUtc.AddDays(1).AddSeconds(-1)
                            End With
                        ' The range runs from local midnight of that day up to the start of the
                        ' last scheduled hour, so it only covers hours that already have a log.
                        Case ScheduleLogViewModeEnum.RemoveAdverts
                            With Params
                                'set the StartDateTime to the last scheduled sequence's day 00:00:00 with sequences being by UTC
                                .StartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(LastSequence.SequenceBase).ToLocalTime.Date.ToUniversalTime

                                'set the end time to the last scheduled sequence
                                .EndDateTimeUtc = LastSequence.SequenceBaseDateTimeUtc()
                            End With
                        ' Refresh and send-to-playout use the same whole-local-day range as
                        ' ScheduleAdverts.
                        Case ScheduleLogViewModeEnum.Refresh, ScheduleLogViewModeEnum.SendToPlayout
                            With Params
                                'set the StartDateTime to the last scheduled sequence's day 00:00:00 with sequences being by UTC
                                .StartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(LastSequence.SequenceBase).ToLocalTime.Date.ToUniversalTime

                                'set the end time to midnight on the start date
                                .EndDateTimeUtc = Params.StartDateTimeUtc.AddDays(1).AddSeconds(-1)
                            End With
                        Case Else
                            'this is where no date should be set
                    End Select
                End If
            Else
                ScheduledUntilCaption = My.Resources.DatabaseResources.NoScheduledLogsAvailableWithBracketsText
            End If
        End Using
    End Sub

    ''' <summary>
    ''' A Nothing caption always counts as changed, so the first assignment always notifies.
    ''' </summary>
    Public Property ScheduledUntilCaption As String
        Get
            Return _ScheduledUntilCaption
        End Get
        Set(value As String)
            If _ScheduledUntilCaption Is Nothing OrElse Not _ScheduledUntilCaption.Equals(value) Then
                _ScheduledUntilCaption = value
                Me.NotifyPropertyChanged("ScheduledUntilCaption")
            End If
        End Set
    End Property
    Private _ScheduledUntilCaption As String

    ''' <summary>
    ''' The setter is private, so only this class can switch the advanced options on or off.
    ''' </summary>
    Public Property ShowAdvancedScheduleModeOptions() As Boolean
        Get
            Return _ShowAdvancedScheduleModeOptions
        End Get
        Private Set(value As Boolean)
            If _ShowAdvancedScheduleModeOptions <> value Then
                _ShowAdvancedScheduleModeOptions = value
                NotifyPropertyChanged("ShowAdvancedScheduleModeOptions")
            End If
        End Set
    End Property
    Private _ShowAdvancedScheduleModeOptions As Boolean


    Public Property ShowScheduleProOptions() As Boolean
        Get
            Return _ShowScheduleProOptions
        End Get
        Set(value As Boolean)
            If _ShowScheduleProOptions <> value Then
                _ShowScheduleProOptions = value
                NotifyPropertyChanged("ShowScheduleProOptions")
            End If
        End Set
    End Property
    Private _ShowScheduleProOptions As Boolean

    Public Property Params As ScheduleLogParams
        Get
            Return _Params
        End Get
        Set(value As ScheduleLogParams)
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = value
                Me.NotifyPropertyChanged("Params")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created up front so that Params members, such as ShowScheduledLogTask, can be used before
    ''' any Params is assigned from outside.
    ''' </summary>
    Private _Params As New ScheduleLogParams

    ''' <summary>
    ''' A ManualResetEventSlim starts unset, so every Wait on it blocks until Set is called. Once
    ''' set, it stays set and later waits return at once.
    ''' </summary>
    Private ReadOnly StartedResetEvent As New ManualResetEventSlim

#End Region

    Private Sub ScheduleLogView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Uses the thread culture for the control's Language, so that bound dates and numbers are
        ' formatted for that culture and not WPF's default en-US.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub

#Region "Commands"

    ''' <summary>
    ''' The parameter is nullable, so the command can be invoked with no date-range selection.
    ''' </summary>
    Private _SelectDateRangeCommand As New DelegateCommand(Of ScheduleLogViewDateTimeSelectionEnum?)(AddressOf SelectDateRange)
#End Region

    Private _HourRestrictionsCellDownValue As Boolean?

    Private _MoveCategoryUpCommand As New DelegateCommand(Of Object)(AddressOf MoveCategoryUp, AddressOf CanMoveCategoryUp)


    ''' <summary>
    ''' Each move command pairs its action with a can-execute check, so the buttons bound to it are
    ''' enabled only when the check allows.
    ''' </summary>
    Private _MoveCategoryDownCommand As New DelegateCommand(Of ScheduleLogParams.CategoryDisplayTask)(AddressOf MoveCategoryDown, AddressOf CanMoveCategoryDown)

    Private _SelectedCategory As ScheduleLogParams.CategoryDisplayTask

    ''' <summary>
    ''' IsBusy is computed from these flags and has no notification of its own, so anything that
    ''' changes a flag must also raise "IsBusy" or bound controls will show a stale state.
    ''' </summary>
    Private _RemovingInProgress As Boolean
    Private _SchedulingInProgress As Boolean
    Private _ScheduleAdvertsInProgress As Boolean
    Private _RemoveAdvertsInProgress As Boolean
    Private _SendToPlayoutInProgress As Boolean
    Private _RefreshLogInProgress As Boolean
    Public Event ProcessFinished As ProcessFinishedEventHandler

#Region "cancel"

    ''' <summary>
    ''' Set back to Nothing when the log reports that auto-scheduling has stopped, after which
    ''' IsCancellable is re-read by the bindings.
    ''' </summary>
    Private _Cts As CancellationTokenSource
#End Region


End Class
End Namespace
