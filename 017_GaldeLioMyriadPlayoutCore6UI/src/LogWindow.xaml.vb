' Hosts a LogView in a window with two layouts. The schedule layout is used only when both
' schedule modes are on: it shows the item-history panel and hides the player. The default layout
' shows the player. The constructor pushes the modes and preferences into the LogView and restores
' saved schedule settings, and Closing writes them back into the same preferences object, so a
' caller holding that object sees the changes. Highlighting a media item in history mode loads it
' into the warnings panel, and double-clicking an hour there makes the log jump to that time.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class LogWindow
    Implements INotifyPropertyChanged

#Region "Declarations"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The property setters below call this only when the value actually changes, so bindings are
    ''' not refreshed needlessly.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal [propName] As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _WindowWatcher As WindowWatcher = New WindowWatcher(Me)
    Public Property IsMyriadScheduleMode As Boolean
        Get
            Return _IsMyriadScheduleMode
        End Get
        Set(value As Boolean)
            If Not _IsMyriadScheduleMode.Equals(value) Then
                _IsMyriadScheduleMode = value
                NotifyPropertyChanged("IsMyriadScheduleMode")
            End If
        End Set
    End Property
    Private _IsMyriadScheduleMode As Boolean
    Public Property IsScheduleProMode As Boolean
        Get
            Return _IsScheduleProMode
        End Get
        Set(value As Boolean)
            If Not _IsScheduleProMode.Equals(value) Then
                _IsScheduleProMode = value
                NotifyPropertyChanged("IsScheduleProMode")
            End If
        End Set
    End Property
    Private _IsScheduleProMode As Boolean

    Private _LogWindowPreferences As LogWindowPreferences

    Public Sub New(database As MyriadDatabaseBase, stationId As Integer, myriadScheduleMode As Boolean, isScheduleProMode As Boolean, preferences As LogWindowPreferences)

        InitializeComponent()

        ' InitializeComponent must run first so that LogView, BottomRow and MediaItemWarningsView
        ' exist before they are set.
        Me.IsMyriadScheduleMode = myriadScheduleMode
        Me.IsScheduleProMode = isScheduleProMode

        LogView.MyriadScheduleMode = myriadScheduleMode
        LogView.IsScheduleProMode = isScheduleProMode

        ' A Nothing argument is replaced by a fresh default object, so later reads and the writes
        ' in Closing always have a target; changes saved to that fresh object are not visible to
        ' the caller.
        If preferences Is Nothing Then
            preferences = New LogWindowPreferences
        End If
        _LogWindowPreferences = preferences
        LogView.TilePreferences = preferences

        If myriadScheduleMode Then      'If Myriad schedule log in display, we want to see the history and hide the player
            If isScheduleProMode Then      'Restore the settings (currently just for schedule pro as they are the larger users of the log window
                If _LogWindowPreferences IsNot Nothing Then
                    Me.ShowPlayer = _LogWindowPreferences.ScheduleShowPlayer
                    ' A stored height of zero or less keeps the row height defined in XAML.
                    If _LogWindowPreferences.ScheduleBottomBarHeight > 0 Then
                        Me.BottomRow.Height = New GridLength(_LogWindowPreferences.ScheduleBottomBarHeight)
                    End If
                End If
                LogView.AdvancedLogDisplayMode = preferences.AdvancedLogDisplayMode
                MediaItemWarningsView.MyriadDatabaseBasic = database
                MediaItemWarningsView.StationId = stationId
                ' Return skips the default-layout lines below, which would turn advanced display
                ' off and show the player again.
                Me.ShowPlayer = False
                Me.ShowHistory = True
                Return
            End If
        End If
        ' Reached whenever either mode is off, so schedule mode without Pro also gets the player
        ' layout.
        LogView.AdvancedLogDisplayMode = False
        Me.ShowPlayer = True
        Me.ShowHistory = False

    End Sub

    Public Property ShowPlayer As Boolean
        Get
            Return _ShowPlayer
        End Get
        Set(value As Boolean)
            If Not _ShowPlayer.Equals(value) Then
                _ShowPlayer = value
                NotifyPropertyChanged("ShowPlayer")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as True, so bindings show the player before the constructor chooses a layout.
    ''' </summary>
    Private _ShowPlayer As Boolean = True
    Public Property ShowHistory As Boolean
        Get
            Return _ShowHistory
        End Get
        Set(value As Boolean)
            If Not _ShowHistory.Equals(value) Then
                _ShowHistory = value
                NotifyPropertyChanged("ShowHistory")
            End If
        End Set
    End Property
    Private _ShowHistory As Boolean

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' SourceInitialized is the first point at which the window's native handle exists.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            Call BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        EnterMethod()
        SetFrameworkElementCulture(Me)

        ' The null-conditional chain lets the title be built before a log or station is attached;
        ' in that case the station name passed is Nothing.
        Title = DbCoreUIShared.GetWindowTitle(My.Resources.DatabaseResources.ScheduledLogText, Me.LogView?.Log?.StationInfo?.StationName)
        ExitMethod()
    End Sub

    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case System.Windows.Input.Key.Escape
                Me.Close()
                e.Handled = True
        End Select
    End Sub

    Private Sub LogWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Settings are saved only for the same mode combination whose settings the constructor
        ' restores.
        If Me.IsMyriadScheduleMode AndAlso Me.IsScheduleProMode Then      'Save the settings that need to persist for display next time
            If _LogWindowPreferences IsNot Nothing Then
                _LogWindowPreferences.ScheduleShowPlayer = Me.ShowPlayer
                ' The value stored here is what the constructor reapplies next time as a fixed
                ' GridLength.
                _LogWindowPreferences.ScheduleBottomBarHeight = Me.BottomRow.Height.Value
                _LogWindowPreferences.AdvancedLogDisplayMode = LogView.AdvancedLogDisplayMode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens unless the history panel is shown. A Nothing item, or one that is not a
    ''' Myriad media type, clears the panel. Otherwise the item's UTC estimated start is converted
    ''' to local time and used as the history test date.
    ''' </summary>
    Private Async Sub LogView_HighlitItemChangedEvent(item As QaeLogItemViewModel) Handles LogView.HighlitItemChangedEvent
        If ShowHistory Then
            If item IsNot Nothing AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(item.ItemType, False) Then
                Dim mivm = New MediaItemViewModel(item.LogItem.MediaItem, False)
                MediaItemWarningsView.ScheduledHistoryTestDateLocal = item.EstimatedStartDateTime.ToLocalTime
                Await MediaItemWarningsView.DisplayItemAsync(mivm, item.LogReference, True)
            Else
                MediaItemWarningsView.ClearDisplay()
            End If
        End If
    End Sub

    Private Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Returns focus to the owning window so it is active again after this window closes.
        If Owner IsNot Nothing Then Owner?.Focus()
    End Sub

    ''' <summary>
    ''' For example, an itemDate of local midnight with hourNumber 14 gives 14:00 local time, which
    ''' is converted to UTC because JumpToAsync is given a universal time.
    ''' </summary>
    Private Async Sub MediaItemWarningsView_ScheduleHourDoubleClicked(sender As MediaItemWarningsView, itemDate As Date, hourNumber As Integer) Handles MediaItemWarningsView.ScheduleHourDoubleClicked
        Await LogView.JumpToAsync(itemDate.AddHours(hourNumber).ToUniversalTime)
    End Sub
#End Region

End Class

''' <summary>
''' Bundles a station id with a segue editor status so both travel as one value.
''' </summary>
Public Structure SegueStatusChangeNotificationMessage

    Public StationId As Integer
    Public Status As SegueEditor.StatusEnum

    Public Sub New(stationId As Integer, status As SegueEditor.StatusEnum)
        Me.StationId = stationId
        Me.Status = status
    End Sub

End Structure
