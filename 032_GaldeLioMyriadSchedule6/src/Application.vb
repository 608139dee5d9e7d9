' Part of the WPF Application class: it holds a bindable set of licence feature flags and handles
' three callback requests from view tiles. QuickCueMediaItemAsync fills in any missing engine,
' database and station on the caller's QuickPlayParams, then hands it to PlayoutCoreShared.
' EditItem sends station-rules elements to StationManagement and every other edit request to
' DesktopAppShared. StationDisplayLogViewEventHandler either brings forward the LogWindow already
' open for a station or builds a new one. In both cases it then moves the log view to the
' requested time, item or sequence.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Navigation
Imports GaldeLio.Directory6
Imports GaldeLio.Library.SchedulingEngine.Navigation
Imports GaldeLio.Library.SchedulingEngine.Publishing
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6.Elements
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Extensibility
Imports GaldeLio.MyriadCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Actions
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Items
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Interfaces
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI.Windows
Imports GaldeLio.MyriadMediaEditorCore6.UI.Export
Imports GaldeLio.MyriadMediaEditorCore6.UI.Interfaces
Imports GaldeLio.MyriadMediaEditorCore6.UI.Windows
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.EventArgs
Imports GaldeLio.MyriadSchedule6.Actions
Imports GaldeLio.MyriadSchedule6.UI.ViewTargets
Imports GaldeLio.MyriadSchedule6.Windows
Imports GaldeLio.Newsroom6ServerCore
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.Publishing6.UI.Controls
Imports GaldeLio.Publishing6.UI.Trelby

Partial Public Class Application
    Inherits System.Windows.Application
    Implements IAppCallback, INotifyPropertyChanged

#Region "Objects"

#Region "Constants"

#End Region

#End Region

    Partial Public Class AllowedFeaturesClass
        Implements INotifyPropertyChanged

        'To implement for binding
        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Of the properties shown, only the LogEnabled setter calls this, so bindings are told
        ''' about LogEnabled changes and not about the auto-properties.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Enums"
        ''' <summary>
        ''' The values are set explicitly, so code that stores or compares the integer keeps working
        ''' if members are reordered. Unknown is 0, the default for an unset field.
        ''' </summary>
        Public Enum LicenseTypeEnum As Integer
            Unknown = 0
            Unlicensed = 1
            Lite = 2
            Admin = 3
            Full = 4
        End Enum

#End Region

#Region "Allowed Features - General and Scheduler"
        ''' <summary>
        ''' Stays Unknown until licence handling assigns a value.
        ''' </summary>
        Property LicenseType As LicenseTypeEnum = LicenseTypeEnum.Unknown
        Property LicenseFreeMode As Boolean = False
        Property Security As Boolean = True
        Public Property LogEnabled As Boolean
            Get
                Return _LogEnabled
            End Get
            Set(value As Boolean)
                ' Only raises PropertyChanged when the value really changes, so setting the same
                ' value again does not refresh bindings.
                If Not _LogEnabled.Equals(value) Then
                    _LogEnabled = value
                    NotifyPropertyChanged("LogEnabled")
                End If
            End Set
        End Property

#End Region

#Region "Allowed Features - System"
        ''' <summary>
        ''' Backing field for LogEnabled, so LogEnabled reads True before anything sets it.
        ''' </summary>
        Private _LogEnabled As Boolean = True
        Property AutoPlayer As Boolean = False
        Property OnAirControl As Boolean = True
        Property LogPlayout As Boolean = True

#End Region

#Region "Allowed Features - Editors"
        Property SegueEditor As Boolean = True
        Property LocalMediaCache As Boolean = True

#End Region

#Region "QAE (Quick Audio Enabling)"

#End Region

#Region "LiveAssist"

#End Region

#Region "Smart Info"
        Property SmartInfo As Boolean = True

#End Region

#Region "Directory"

#End Region

#Region "Maximum Numbers"
        ''' <summary>
        ''' Both limits start at 2 until licence handling changes them.
        ''' </summary>
        Property MaximumNumberQae As Integer = 2
        Property MaximumNumberSplits As Integer = 2

#End Region

    End Class

#Region "Startup, shutdown, and error handling"


#Region "Play and queue"

    ''' <summary>
    ''' Cues the given item on a new or existing MediaPlayer. Displays a processing window.
    ''' </summary>
    ''' <param name="params">Item parameters.</param>
    ''' <param name="silentMode">If silent mode is active, errors are not shown to the user.</param>
    ''' <returns>Media player reference, -1 for failure, or 0 if an unknown error occurred.</returns>
    Public Async Function QuickCueMediaItemAsync(sender As Object, params As QuickPlayParams, silentMode As Boolean) As Task(Of Integer) Implements IAppCallback.QuickCueMediaItemAsync
        ' A missing item gives 0, the "unknown error" code, rather than -1.
        If params.Item Is Nothing Then Return 0
        Select Case params.Item.ContentType
            ' Undefined content returns -1 without touching params; awaiting the completed task
            ' does nothing.
            Case MyriadCore6.MediaContentTypesEnum.Undefined
                Await Task.CompletedTask
                Return -1
            Case Else
                ' Missing engine and database are filled from the application's own. This changes
                ' the caller's params object, so the caller sees these defaults afterwards.
                If params.MediaEngine Is Nothing Then params.MediaEngine = Me._MediaEngine
                If params.MyriadDatabase Is Nothing Then params.MyriadDatabase = Me.MyriadDatabase
                ' A station tile sender supplies its own station. Any other sender falls back to
                ' the first active station. Either value is passed through ModGeneral.Max with 0
                ' before use.
                If Not params.StationId.HasValue Then
                    If TypeOf sender Is IViewTileStation Then
                        Dim vt As IViewTileStation = sender
                        params.StationId = ModGeneral.Max(vt.StationId, 0)
                    Else
                        params.StationId = ModGeneral.Max(Me.GetFirstActiveStationId, 0)
                    End If
                End If

                ' A Nothing player maps to 0; otherwise the caller gets the player's Reference.
                Dim newMP = Await PlayoutCoreShared.QuickCueMediaItemAsync(params, silentMode)
                If newMP Is Nothing Then Return 0
                Return newMP.Reference
        End Select

    End Function

#End Region

#End Region


#Region "Public Station handling"

#Region "User Interface creation routines"


#End Region

#Region "Media editors"


#Region "Utilities"


#End Region

#End Region

#End Region


#Region "Public Log handling"

#Region "Move item"

#End Region

    ''' <summary>
    ''' As an Async Sub, this cannot be awaited, and exceptions from the station lookup are not
    ''' returned to the caller.
    ''' </summary>
    Public Async Sub EditItem(sender As Object, editArgs As IViewTileEditable.EditItemEventArgs) Implements IAppCallback.EditItem

        ' Schedule-element requests are handled only when the element is StationRules; other
        ' scheduler elements fall through with no action. Every other request goes to
        ' DesktopAppShared.
        If TypeOf editArgs Is IViewTileEditable.EditScheduleElementEventArgs Then
            Dim se = CType(editArgs, IViewTileEditable.EditScheduleElementEventArgs).SchedulerElement
            If TypeOf se Is StationRules Then
                Dim eRules = CType(se, StationRules)
                If eRules IsNot Nothing Then
                    ' Station info is read first because the rules editor takes it together with
                    ' the element.
                    Dim stationinfo = Await Me._MyriadDatabase.ReadStationInfoAsync(eRules.StationId, False)
                    StationManagement.EditStationRulesAsync(sender, stationinfo, CType(editArgs, IViewTileEditable.EditScheduleElementEventArgs).SchedulerElement)
                End If
            End If
        Else
            ' TryCast gives Nothing when the sender is not an IViewTileEditable.
            DesktopAppShared.EditItemEventHandler(TryCast(sender, IViewTileEditable), editArgs)
        End If

    End Sub


#Region "Media removal"

#End Region

#Region "Show actioning"

#End Region

    Friend Async Sub StationDisplayLogViewEventHandler(sender As FrameworkElement, e As IViewTileLogEditable.DisplayLogViewEventArgs)
        If e IsNot Nothing Then
            ' A negative station id means "no station chosen" and is replaced by the first active
            ' station. This writes into the event args.
            If e.StationId < 0 Then e.StationId = Me.GetFirstActiveStationId

            ' Unless an extra window is requested, the first open LogWindow for the same station
            ' is reused, so one station normally has one log window.
            If e.OpenAsAdditionalWindow = False Then
                Dim AlreadyOpenWindow As LogWindow = Nothing
                For Each win As Window In My.Application.Windows
                    If TypeOf win Is LogWindow Then
                        If CType(win, LogWindow).LogView.StationId = e.StationId Then
                            AlreadyOpenWindow = win
                            Exit For
                        End If
                    End If
                Next
                If AlreadyOpenWindow IsNot Nothing Then
                    ' Failures while showing, restoring or focusing are ignored, so the jump below
                    ' still runs.
                    Try
                        If AlreadyOpenWindow.IsVisible = False Then AlreadyOpenWindow.Show()
                        If AlreadyOpenWindow.WindowState = WindowState.Minimized Then AlreadyOpenWindow.WindowState = WindowState.Normal
                        AlreadyOpenWindow.Focus()
                    Catch ex As Exception

                    End Try
                    ' "> Nothing" compares against the default DateTime, so a set time wins. After
                    ' that comes the item, then a sequence with SequenceBase above 0. If none is
                    ' given, a reused window keeps its current position.
                    If e.SpecificDateTimeUtc > Nothing Then
                        Await AlreadyOpenWindow.LogView.JumpToAsync(e.SpecificDateTimeUtc)
                    ElseIf e.Item IsNot Nothing Then
                        Await AlreadyOpenWindow.LogView.JumpToAsync(e.Item.ItemSequence, 0)
                    ElseIf e.SpecificItemSequence.SequenceBase > 0 Then
                        Await AlreadyOpenWindow.LogView.JumpToAsync(e.SpecificItemSequence, 0)
                    End If
                    ' Returning here stops a second window being created for the station.
                    Return
                End If

            End If

            Dim o = My.Application.MainWindow

            ' The players view is included only when the station has the MediaPlayers feature.
            ' DirectCast throws if e.Database is not a MyriadDatabase.
            Dim IncludePlayersView = Await DirectCast(e.Database, MyriadDatabase).IsStationFeatureEnabledAsync(e.StationId, EnablerCodeFeaturesFlags.MediaPlayers)
            ' Always True here, so the view is always locked to the requested station.
            Dim SingleStationView = True
            Dim w = New LogWindow(e.Database, e.StationId, SingleStationView, IncludePlayersView, Me.LogWindowPreferences) With {.Owner = o}

            With w
                ' Auto-jump is turned off because the position is set explicitly after Show.
                .LogView.AutoJumpToNowOnStartup = False
                If SingleStationView Then
                    .LogView.LockToStationId = e.StationId
                End If

                ' Both tiles are bound to the same database and station.
                My.Application.SetupViewTile(.LogView, e.Database, e.StationId)
                My.Application.SetupViewTile(.MediaPlayersView, e.Database, e.StationId)

                ' A saved position is used only when its width is positive, and
                ' EnsureWindowIsOnScreen pulls it back if it is off-screen. With preferences but
                ' zero width, the window keeps its default placement. Without preferences, it is
                ' centred over the sender.
                If Me.LogWindowPreferences IsNot Nothing Then
                    If Me.LogWindowPreferences.LastPosition.Width > 0 Then
                        .Left = Me.LogWindowPreferences.LastPosition.Left
                        .Top = Me.LogWindowPreferences.LastPosition.Top
                        .Width = Me.LogWindowPreferences.LastPosition.Width
                        .Height = Me.LogWindowPreferences.LastPosition.Height
                        HelperWpf.EnsureWindowIsOnScreen(w)
                    End If
                Else
                    'no prefs
                    HelperWpf.CenterOverElement(w, sender)
                End If

                ' The jumps below run only after the window is shown.
                .Show()

                If e.SpecificDateTimeUtc > Nothing Then
                    Await .LogView.JumpToAsync(e.SpecificDateTimeUtc)
                ElseIf e.Item IsNot Nothing Then
                    Await .LogView.JumpToAsync(e.Item.ItemSequence, 0)
                ElseIf e.SpecificItemSequence.SequenceBase > 0 Then
                    Await .LogView.JumpToAsync(e.SpecificItemSequence, 0)
                Else
                    ' Unlike a reused window, a new window with no target falls back to the
                    ' current time.
                    Await .LogView.JumpToNowAsync()
                End If
            End With
        End If
    End Sub


#Region "Log items"


#End Region

#Region "Fill holes"


#End Region

#Region "Log state"

#End Region

#Region "Locking"


#End Region


#End Region

End Class
