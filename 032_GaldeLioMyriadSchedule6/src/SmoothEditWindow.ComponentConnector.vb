' Connects the window's markup to code and holds small helpers that refresh command availability,
' show file-scan progress, test whether a media player belongs to the item being edited, and move
' focus to the embedded audio editor. As the markup loads, Connect is called once for each
' numbered element. Each call either stores that element in a named field or subscribes window
' handlers to its events, and returns as soon as its id matches. Elements that sit inside styles
' or templates arrive through the style-connector Connect instead, which attaches handlers or
' event setters to them. The refresh helpers call RaiseCanExecuteChanged so that controls bound to
' those commands ask again whether each command can run.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Helpers
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadAxWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Navigation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Helpers
Imports GaldeLio.SmoothStream6.Core

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged
    Implements GaldeLio.MyriadPlayoutCore6.UI.IJogable
    Implements System.Windows.Markup.IComponentConnector
    Implements System.Windows.Markup.IStyleConnector

    ''' <summary>
    ''' Makes ScanWaveformCommand raise CanExecuteChanged so bound buttons re-check whether a scan
    ''' is allowed and enable or disable themselves. The B and C variants have the same body.
    ''' </summary>
    Private Sub RefreshScanWaveformCommandA()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Turns a scan progress notification into changes on the window's progress display. Begin
    ''' shows the bar with the scanning caption, Finish hides it, and Progress copies the
    ''' current-action figure across. Any other Reason value matches no Case and changes nothing.
    ''' </summary>
    Private Sub HandleScanProgressChange(ByVal p As ProgressReason)
        Select Case p.Reason
            Case ProgressReason.ReasonEnum.Begin
                DisplayProgressBar("Scanning File...")
            Case ProgressReason.ReasonEnum.Finish
                HideProgressBar()
            Case ProgressReason.ReasonEnum.Progress
                ' Only CurrentActionProgress is copied; no other member of p.Progress reaches the
                ' window's Progress object. For example, a Progress notification carrying 40 sets
                ' Progress.CurrentActionProgress to 40, and the bar shown by Begin stays up until
                ' Finish arrives.
                Progress.CurrentActionProgress = p.Progress.CurrentActionProgress
        End Select

    End Sub

    ''' <summary>
    ''' Same body as RefreshScanWaveformCommandA.
    ''' </summary>
    Private Sub RefreshScanWaveformCommandB()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Wraps ClearEdits in a parameterless Sub so it can be handed over anywhere a plain
    ''' no-argument callback is expected.
    ''' </summary>
    Private Sub ClearEditsHandler()
        ClearEdits()
    End Sub

    ''' <summary>
    ''' Refreshes the next and previous item commands in one call, so their enabled states are
    ''' re-checked together. The B variant has the same body.
    ''' </summary>
    Private Sub RefreshMediaItemNavigationCommandsA()
        NextMediaItemCommand.RaiseCanExecuteChanged()
        PreviousMediaItemCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Same body as RefreshMediaItemNavigationCommandsA.
    ''' </summary>
    Private Sub RefreshMediaItemNavigationCommandsB()
        NextMediaItemCommand.RaiseCanExecuteChanged()
        PreviousMediaItemCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Same body as RefreshScanWaveformCommandA.
    ''' </summary>
    Private Sub RefreshScanWaveformCommandC()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Returns True only when p is playing the item being edited and its status is not Broken. VB's
    ''' And does not short-circuit, so p.State.Status is read even when the ids differ. This means
    ''' p, p.State and _MediaItem must all be non-null or the call throws. Example: a player with
    ''' MediaId 12 and status Broken, checked against an item with MediaId 12, gives True And False,
    ''' which is False.
    ''' </summary>
    Private Function IsCurrentWorkingPlayer(ByVal p As MediaPlayerBase) As Boolean
        Return p.MediaId = _MediaItem.MediaId And p.State.Status <> MediaStateEnum.Broken
    End Function

    ''' <summary>
    ''' Refreshes the three editor commands together. ScanWaveformCommand is re-checked here as well
    ''' as in its own dedicated helpers. The B variant has the same body.
    ''' </summary>
    Private Sub RefreshEditorCommandsA()
        AudioEditorActionCommand.RaiseCanExecuteChanged()
        ScanWaveformCommand.RaiseCanExecuteChanged()
        OpenFullEditCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Same body as RefreshEditorCommandsA.
    ''' </summary>
    Private Sub RefreshEditorCommandsB()
        AudioEditorActionCommand.RaiseCanExecuteChanged()
        ScanWaveformCommand.RaiseCanExecuteChanged()
        OpenFullEditCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Matches on MediaId alone, unlike IsCurrentWorkingPlayer, so a Broken player for the same
    ''' item still returns True. IsCurrentMediaPlayerB has the same body.
    ''' </summary>
    Private Function IsCurrentMediaPlayerA(ByVal p As MediaPlayerBase) As Boolean

        Return p.MediaId = _MediaItem.MediaId

    End Function

    ''' <summary>
    ''' Gives keyboard focus to the hosted editor only while it is visible. Any exception from
    ''' reading Visible or from calling Focus is caught and discarded, so the caller carries on and
    ''' focus simply stays where it was. The B to H variants have the same body.
    ''' </summary>
    Private Sub FocusAudioEditorA()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorB()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorC()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorD()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorE()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorF()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorG()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same visibility check and silent catch as FocusAudioEditorA.
    ''' </summary>
    Private Sub FocusAudioEditorH()
        Try
            If _AxEditor.Visible = True Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same body as IsCurrentMediaPlayerA: compares MediaId only and ignores the player's status.
    ''' </summary>
    Private Function IsCurrentMediaPlayerB(ByVal p As MediaPlayerBase) As Boolean

        Return p.MediaId = _MediaItem.MediaId

    End Function

#Region "InitializeComponent"

    ''' <summary>
    ''' Called by the XAML loader once for each element that carries a connection id, with target
    ''' set to that element. A matching branch casts target to the element's type, then stores it in
    ''' a field or subscribes handlers, and returns, so at most one branch runs per call. If target
    ''' is not of the expected type, CType throws InvalidCastException. Ids 28, 36 and 66 have no
    ''' branch here; their elements live inside styles and are handled by the style-connector method
    ''' further down.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        ' Id 1 is the window itself. Storing it as SmoothEditForm lets code refer to the root
        ' through that field name.
        If (connectionId = 1) Then

            Me.SmoothEditForm = CType(target, SmoothEditWindow)
            Return
        End If
        If (connectionId = 2) Then

            ' Ids 2 to 23 cover the ribbon view, its tabs and its groups, plus a few ribbon
            ' buttons and a list box. Their fields are set here and nothing else is done with them
            ' in this method.
            Me.trRibbonControl = CType(target, Telerik.Windows.Controls.RadRibbonView)
            Return
        End If
        If (connectionId = 3) Then

            Me.TRResultsTab = CType(target, Telerik.Windows.Controls.RadRibbonTab)
            Return
        End If
        If (connectionId = 4) Then

            Me.trViewGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 5) Then

            Me.trPositionGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 6) Then

            Me.trImagesGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 7) Then

            Me.ImagesListbox = CType(target, Telerik.Windows.Controls.RadListBox)
            Return
        End If
        If (connectionId = 8) Then

            Me.trHomeViewGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 9) Then

            Me.trEditGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 10) Then

            Me.TREditTab = CType(target, Telerik.Windows.Controls.RadRibbonTab)
            Return
        End If
        If (connectionId = 11) Then

            Me.trEditImportGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 12) Then

            Me.trEditTitleGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 13) Then

            ' The search and swap ribbon buttons (ids 13 to 17) are only stored here. Any click
            ' handling they have is not attached in this method.
            Me.InternetSearchTitleButton = CType(target, Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 14) Then

            Me.InternetSearchArtistButton = CType(target, Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 15) Then

            Me.InternetSearchDescriptionButton = CType(target, Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 16) Then

            Me.SwapTitleArtistButton = CType(target, Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 17) Then

            Me.SwapArtistDescriptionButton = CType(target, Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 18) Then

            Me.trEditColoursGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 19) Then

            Me.trEditEditGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 20) Then

            Me.trViewPrefsGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 21) Then

            Me.TRReportsTab = CType(target, Telerik.Windows.Controls.RadRibbonTab)
            Return
        End If
        If (connectionId = 22) Then

            Me.trReportsSchedGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 23) Then

            Me.trReportsOtherGroup = CType(target, Telerik.Windows.Controls.RadRibbonGroup)
            Return
        End If
        If (connectionId = 24) Then

            ' The title and artist boxes are both MyriadAutoCompleteBox. The artist box's populate
            ' request is not wired here; id 28 wires it through the style connector.
            Me.ItemTitleTextBox = CType(target, GaldeLio.MyriadPlayoutCore6.UI.MyriadAutoCompleteBox)
            Return
        End If
        If (connectionId = 25) Then

            Me.SplitArtistNamesSuggestionButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 26) Then

            Me.VerifyArtistNamesSuggestionButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 27) Then

            Me.ArtistTextBox = CType(target, GaldeLio.MyriadPlayoutCore6.UI.MyriadAutoCompleteBox)
            Return
        End If
        ' The numbering skips 28 at this point. That element sits in a style or template and is
        ' connected by the style-connector method instead.
        If (connectionId = 29) Then

            Me.ItemTypeComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 30) Then

            ' Ids 30 and 31 are the border and bar that make up the visible progress display.
            Me.ProgressOuterBorder = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 31) Then

            Me.ProgressProgressBar = CType(target, Telerik.Windows.Controls.RadProgressBar)
            Return
        End If
        If (connectionId = 32) Then

            Me.EditorTabControl = CType(target, Telerik.Windows.Controls.RadTabControl)
            Return
        End If
        If (connectionId = 33) Then

            Me.EditorTabItem = CType(target, Telerik.Windows.Controls.RadTabItem)
            Return
        End If
        If (connectionId = 34) Then

            Me.EditorTabGrid = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 35) Then

            Me.CommandGrid = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        ' Id 36 is skipped here for the same reason as 28. It is a Style whose double-click setter
        ' is added in the style connector, and that setter applies to the items shown in these
        ' command trees.
        If (connectionId = 37) Then

            Me.AllCommandsTree = CType(target, Telerik.Windows.Controls.RadTreeView)
            Return
        End If
        If (connectionId = 38) Then

            Me.CommandLanguageTree = CType(target, Telerik.Windows.Controls.RadTreeView)
            Return
        End If
        If (connectionId = 39) Then

            Me.CommandExamplesTree = CType(target, Telerik.Windows.Controls.RadTreeView)
            Return
        End If
        If (connectionId = 40) Then

            ' The command text box and the two command-string buttons are stored as fields only.
            ' This method adds no event handlers to them.
            Me.CommandTextBox = CType(target, Telerik.Windows.Controls.RadWatermarkTextBox)
            Return
        End If
        If (connectionId = 41) Then

            Me.WebView2Grid = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 42) Then

            Me.CommandStringHelpButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 43) Then

            Me.InsertEncodedCommandStringButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 44) Then

            Me.LoopsListbox = CType(target, System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 45) Then

            Me.NowPlayingListbox = CType(target, System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 46) Then

            Me.EditorHostGrid = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 47) Then

            Me.WaveFormGrid = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 48) Then

            ' A Hyperlink is a content element rather than a control, but CType casts and stores
            ' it the same way as the other elements.
            Me.CustomGainDisplayLink = CType(target, System.Windows.Documents.Hyperlink)
            Return
        End If
        If (connectionId = 49) Then

            Me.SimplePositionProgressBar = CType(target, Telerik.Windows.Controls.RadProgressBar)
            Return
        End If
        If (connectionId = 50) Then

            ' WaveFormDisplay sits inside WaveFormGrid (id 47). Both fields are assigned by
            ' separate calls as the markup loads.
            Me.WaveFormDisplay = CType(target, GaldeLio.MyriadDatabaseCore6.UI.WaveformDisplay)
            Return
        End If
        If (connectionId = 51) Then

            ' Ids 51 to 58 are eight MediaTimingEditorControl instances, and all of them share the
            ' same three handlers for play, nudge and set. None of these instances is stored in a
            ' field, so the window reaches them only through the events they raise. Each
            ' subscription also keeps a reference from that control back to this window for as
            ' long as the control exists.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 52) Then

            ' Same three subscriptions as id 51, for the second timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 53) Then

            ' Same three subscriptions as id 51, for the third timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 54) Then

            ' Same three subscriptions as id 51, for the fourth timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 55) Then

            ' Same three subscriptions as id 51, for the fifth timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 56) Then

            ' Same three subscriptions as id 51, for the sixth timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 57) Then

            ' Same three subscriptions as id 51, for the seventh timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 58) Then

            ' Same three subscriptions as id 51, for the eighth timing editor.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).PlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.PlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_PlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).NudgePlayTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.NudgePlayTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_NudgePlayTimingEvent)
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl).SetTimingEvent, New GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl.SetTimingEventEventHandler(AddressOf Me.MediaTimingEditorControl_SetTimingEvent)
            Return
        End If
        If (connectionId = 59) Then

            ' EditorCover and LoadingCover are two separate borders, each stored under its own
            ' field.
            Me.EditorCover = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 60) Then

            Me.LoadingCover = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 61) Then

            Me.CategorisationTabItem = CType(target, Telerik.Windows.Controls.RadTabItem)
            Return
        End If
        If (connectionId = 62) Then

            ' Only the event subscription is kept; the categorisation control is not stored in a
            ' field.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MediaEditorCategorisationControl).ShowSchedulingRestrictionsClicked, New GaldeLio.MyriadPlayoutCore6.UI.MediaEditorCategorisationControl.ShowSchedulingRestrictionsClickedEventHandler(AddressOf Me.MediaEditorCategorisationControl_OnShowSchedulingRestrictionsClicked)
            Return
        End If
        If (connectionId = 63) Then

            Me.RestrictionsTabItem = CType(target, Telerik.Windows.Controls.RadTabItem)
            Return
        End If
        If (connectionId = 64) Then

            ' This button is not stored. Its Click goes straight to EnableAdvertScheduling_Click,
            ' which is the only link the window has to it.
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.EnableAdvertScheduling_Click)
            Return
        End If
        If (connectionId = 65) Then

            ' The DataGrid is stored here. The per-cell mouse handling for it comes from id 66 in
            ' the style connector, which is why 66 does not appear in this method.
            Me.HourRestrictionsGrid = CType(target, System.Windows.Controls.DataGrid)
            Return
        End If
        If (connectionId = 67) Then

            ' The field is assigned before AddHandler because the subscription goes through
            ' Me.AdvertLineCtrl. Reversing the two lines would subscribe on whatever the field
            ' held before.
            Me.AdvertLineCtrl = CType(target, GaldeLio.MyriadDatabaseCore6.UI.AdvertLineControl)
            AddHandler Me.AdvertLineCtrl.Edited, New GaldeLio.MyriadDatabaseCore6.UI.AdvertLineControl.EditedEventHandler(AddressOf Me.AdvertLineControl_Edited)
            Return
        End If
        If (connectionId = 68) Then

            ' As with id 64, this button is not stored and is only linked to
            ' DisableScheduling_Click.
            AddHandler CType(target, System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.DisableScheduling_Click)
            Return
        End If
        If (connectionId = 69) Then

            Me.NotesTabControl = CType(target, Telerik.Windows.Controls.RadTabControl)
            Return
        End If
        If (connectionId = 70) Then

            Me.RightsScrollViewer = CType(target, System.Windows.Controls.ScrollViewer)
            Return
        End If
        If (connectionId = 71) Then

            ' Ids 71 to 86 are the rights combo boxes. Each is stored under its own field and gets
            ' no handlers here.
            Me.CopyrightTitleComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 72) Then

            Me.PerformerComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 73) Then

            Me.RecordingNumberComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 74) Then

            Me.ISRCComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 75) Then

            Me.RecordLabelComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 76) Then

            Me.LicenseComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 77) Then

            Me.ComposerComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 78) Then

            Me.LyricistComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 79) Then

            Me.PublisherComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 80) Then

            Me.PromoterComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 81) Then

            Me.PRSComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 82) Then

            Me.AddressComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 83) Then

            Me.CopyrightCustom1ComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 84) Then

            Me.CopyrightCustom2ComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 85) Then

            Me.CopyrightCustom3ComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 86) Then

            Me.CopyrightCustom4ComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 87) Then

            Me.OtherTabItem = CType(target, Telerik.Windows.Controls.RadTabItem)
            Return
        End If
        If (connectionId = 88) Then

            ' The play-gain buttons and the date-clearing buttons (ids 88 to 93) are stored as
            ' fields only. This method attaches no Click handlers to them.
            Me.AutoDetectPlayGainButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 89) Then

            Me.ApplyPlayGainButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 90) Then

            Me.AlbumTitleComboBox = CType(target, Telerik.Windows.Controls.RadComboBox)
            Return
        End If
        If (connectionId = 91) Then

            Me.ClearStartDateButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 92) Then

            Me.ClearEndDateButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 93) Then

            Me.ClearDeleteDateButton = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 94) Then

            ' Id 94 is the last id handled in this method; any higher id falls through to the line
            ' below.
            Me.PlayButtonImage = CType(target, System.Windows.Controls.Image)
            Return
        End If
        ' This line runs only when no branch above matched, because every matched id returns
        ' first. Ids 28, 36 and 66, ids above 94, and ids of 0 or below all reach it.
        Me._contentLoaded = True
    End Sub

    ''' <summary>
    ''' Called by the XAML loader for connection ids that belong to elements or styles defined
    ''' inside a style or template, so it can run more than once for one id. These branches have no
    ''' Return, but since the ids are distinct at most one of them matches.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub System_Windows_Markup_IStyleConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IStyleConnector.Connect

        If (connectionId = 28) Then
            ' Id 28 is an auto-complete box created from a template. Each instance the template
            ' produces gets its own RequestPopulateItems subscription to
            ' ArtistBox_RequestPopulateItems.
            AddHandler CType(target, GaldeLio.MyriadPlayoutCore6.UI.MyriadAutoCompleteBox).RequestPopulateItems, New GaldeLio.MyriadPlayoutCore6.UI.MyriadAutoCompleteBox.RequestPopulateItemsEventHandler(AddressOf Me.ArtistBox_RequestPopulateItems)
        End If

        If (connectionId = 36) Then
            ' For id 36 the target is a Style, not an element. Adding an EventSetter makes every
            ' element that uses this style route its MouseDoubleClick to
            ' CommandsTreeItem_MouseDoubleClick. The event is defined on Control, so the styled
            ' elements must derive from Control to raise it.
            Dim temp = New System.Windows.EventSetter()
            temp.Event = System.Windows.Controls.Control.MouseDoubleClickEvent
            temp.Handler = New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.CommandsTreeItem_MouseDoubleClick)
            CType(target, System.Windows.Style).Setters.Add(temp)
        End If

        If (connectionId = 66) Then
            Dim temp = New System.Windows.EventSetter()
            ' PreviewMouseDown is a tunnelling event, so the handler sees the press before the
            ' styled element and its children handle it. The setter applies to every element that
            ' uses this style.
            temp.Event = System.Windows.UIElement.PreviewMouseDownEvent
            temp.Handler = New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.HourRestrictionsCell_PreviewMouseDown)
            CType(target, System.Windows.Style).Setters.Add(temp)
        End If

    End Sub

#End Region

End Class
