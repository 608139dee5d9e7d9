' A WPF control that edits one point of a media timing (start, middle or end, picked by
' TimingParam) and exposes that point as the bindable Value. When MediaTiming is replaced, the
' control caches the editor's Timing and OverallMediaLength in WithEvents fields so that later
' changes to either refresh Value and the nudge commands through the Dispatcher. The nudge
' commands move the selected point by 20 ms, or 40 ms with Shift held, and keep it inside the
' overall media range when that range has a length, then raise NudgePlayTimingEvent. The Set and
' Play commands only raise events for the host to act on, and every command is disabled while
' MediaTiming is Nothing.
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6
Imports Prism.Commands
Imports Telerik.Windows.Controls

Public Class MediaTimingEditorControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Call this to notify to the control that a property has changed
    ''' </summary>
    ''' <param name="propName"></param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Passing Nothing as propName, as TimingParamPropertyChanged does, makes WPF bindings
        ' re-read every property of the control, not just one.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Dependency properties"

#Region "MediaItemTiming Property Definition"
    ''' <summary>
    ''' <para>Holds the media timing that is being edited. Bind to this.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MediaTiming As MediaTimingEditor
        Get
            Return GetValue(MediaTimingProperty)
        End Get
        Set(ByVal value As MediaTimingEditor)
            SetValue(MediaTimingProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The callback fires on every change of the MediaTiming value, including when it is cleared to
    ''' Nothing, which is what keeps the cached fields and command states in step with the bound
    ''' editor.
    ''' </summary>
    Public Shared ReadOnly MediaTimingProperty As DependencyProperty = _
        DependencyProperty.Register("MediaTiming", GetType(MediaTimingEditor), _
        GetType(MediaTimingEditorControl), New PropertyMetadata(New PropertyChangedCallback(AddressOf MediaTimingPropertyChanged)))

    ''' <summary>
    ''' A shared callback receives only the DependencyObject, so it forwards to the instance method;
    ''' the TryCast simply skips any sender of another type.
    ''' </summary>
    Private Shared Sub MediaTimingPropertyChanged(ByVal [sender] As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim ctl As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If ctl IsNot Nothing Then
            ctl.MediaTimingPropertyChanged()
        End If
    End Sub

    ''' <summary>
    ''' The dependent properties are announced first, then the cached fields are swapped. Assigning
    ''' a WithEvents field unhooks the Handles methods from the old object and hooks them to the new
    ''' one, so the old editor's timing stops driving this control.
    ''' </summary>
    Private Sub MediaTimingPropertyChanged()
        NotifyPropertyChanged("TimingParam")
        NotifyPropertyChanged("Value")
        NotifyPropertyChanged("TimingCaption")
        NotifyPropertyChanged("TimingColor")

        If MediaTiming IsNot Nothing Then
            _MediaItemTiming = MediaTiming.Timing
            _OverallMediaLength = MediaTiming.OverallMediaLength
        Else
            _MediaItemTiming = Nothing
            _OverallMediaLength = Nothing
        End If

        ' The CanExecute refresh is queued on the control's Dispatcher, so it runs on the UI
        ' thread after this callback has returned; the commands then read the new MediaTiming.
        Dispatcher.BeginInvoke(Sub()
                                   NudgeLeftCommand.RaiseCanExecuteChanged()
                                   NudgeRightCommand.RaiseCanExecuteChanged()
                                   PlayCommand.RaiseCanExecuteChanged()
                                   SetTimingCommand.RaiseCanExecuteChanged()
                               End Sub)
    End Sub

#Region "MedaiItemTiming property"
    ''' <summary>
    ''' Timing information for the media item. The max and min time on the editor is based on this. 
    ''' </summary>
    Private WithEvents _MediaItemTiming As MediaTiming
    ''' <summary>
    ''' The timing can change from outside this control, for instance through another editor bound
    ''' to the same timing. Only a change to the point this control shows refreshes Value and the
    ''' nudge buttons. "Start" also covers Single, because the Value getter falls back to Start for
    ''' Single and for any unlisted TimingParam.
    ''' </summary>
    Private Sub _MediaItemTiming_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaItemTiming.PropertyChanged
        Dispatcher.BeginInvoke(Sub()
                                   'Ensure that the user can only ever nudge within the available playout range by preventing the nudge buttons
                                   Select Case e.PropertyName
                                       Case "Start"
                                           If TimingParam = TimingParamEnum.Start Or TimingParam = TimingParamEnum.Single Then
                                               NotifyPropertyChanged("Value")
                                               NudgeLeftCommand.RaiseCanExecuteChanged()
                                               NudgeRightCommand.RaiseCanExecuteChanged()
                                           End If
                                       Case "Middle"
                                           If TimingParam = TimingParamEnum.Middle Then
                                               NotifyPropertyChanged("Value")
                                               NudgeLeftCommand.RaiseCanExecuteChanged()
                                               NudgeRightCommand.RaiseCanExecuteChanged()
                                           End If
                                       Case "End"
                                           If TimingParam = TimingParamEnum.End Then
                                               NotifyPropertyChanged("Value")
                                               NudgeLeftCommand.RaiseCanExecuteChanged()
                                               NudgeRightCommand.RaiseCanExecuteChanged()
                                           End If
                                   End Select
                               End Sub)
    End Sub
#End Region

#Region "OverallMediaLength property"

    ''' <summary>
    ''' Cached playout range of the media. The nudge methods keep values inside it, and CanNudgeLeft
    ''' compares against this field directly.
    ''' </summary>
    Private WithEvents _OverallMediaLength As MediaTiming
    Private Sub _OverallMediaLength_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _OverallMediaLength.PropertyChanged
        'If these values have somehow changed and exceeded the playout range of the media item, prevent the nudge buttons
        Dispatcher.BeginInvoke(Sub()
                                   NudgeLeftCommand.RaiseCanExecuteChanged()
                                   NudgeRightCommand.RaiseCanExecuteChanged()
                               End Sub)
    End Sub

#End Region

#End Region 'media item property definition

#Region "TimingParamProperty"
    ''' <summary>
    ''' Determines which section of a timing should be modified, or just Single
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TimingParam As TimingParamEnum
        Get
            ' GetValue returns Object, so the value is converted back to the enum here.
            Return CType(GetValue(TimingParamProperty), TimingParamEnum)
        End Get
        Set(ByVal value As TimingParamEnum)
            SetValue(TimingParamProperty, value)
        End Set
    End Property
    Public Shared ReadOnly TimingParamProperty As DependencyProperty = _
                            DependencyProperty.Register("TimingParam", GetType(TimingParamEnum), GetType(MediaTimingEditorControl), _
                                                        New PropertyMetadata(New PropertyChangedCallback(AddressOf TimingParamPropertyChanged)))

    Private Shared Sub TimingParamPropertyChanged(ByVal [sender] As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim ctl As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If ctl IsNot Nothing Then
            ' Value, TimingCaption and the commands' logic all depend on TimingParam, so every
            ' bound property is refreshed at once. The commands' CanExecute is not re-raised here.
            ctl.NotifyPropertyChanged(Nothing)
        End If
    End Sub
#End Region

#Region "Value Property"
    ''' <summary>
    ''' Holds the actual value of the time being edited
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Value As TimeSpan
        Get
            ' With no editor bound, Value reads as zero. Otherwise Middle and End map to their own
            ' points, and Single or Start both read Timing.Start.
            Dim editor As MediaTimingEditor = MediaTiming

            If editor Is Nothing Then
                Return TimeSpan.Zero
            Else
                Select Case TimingParam
                    Case TimingParamEnum.Middle
                        Return editor.Timing.Middle
                    Case TimingParamEnum.End
                        Return editor.Timing.End
                    Case Else
                        Return editor.Timing.Start
                End Select
            End If
        End Get
        Set(ByVal value As TimeSpan)
            ' Writes go to the point chosen by TimingParam, with the same Start fallback as the
            ' getter; setting Value with no editor bound is silently ignored.
            Dim editor As MediaTimingEditor = MediaTiming
            If editor IsNot Nothing Then
                Select Case TimingParam
                    Case TimingParamEnum.Middle
                        editor.Timing.Middle = value
                    Case TimingParamEnum.End
                        editor.Timing.End = value
                    Case Else
                        editor.Timing.Start = value
                End Select
                ' Raised explicitly so bindings to Value update even when the write came from this
                ' setter rather than a timing change.
                NotifyPropertyChanged("Value")
            End If
        End Set
    End Property

#End Region

#Region "TimingCaption and TimingCaptionOverride property"
    Public ReadOnly Property TimingCaption As String
        Get
            ' VB string comparison treats Nothing as an empty string, so a missing or empty
            ' override falls through to the generated caption.
            If TimingCaptionOverride > "" Then
                Return TimingCaptionOverride
            Else
                Dim ed As MediaTimingEditor = MediaTiming
                If ed Is Nothing Then
                    Return My.Resources.GeneralResources.NotApplicableInitialsText
                Else
                    ' Single shows only the timing type's enum description. The other cases insert
                    ' that description into a resource format string, for example the start
                    ' template for TimingParamEnum.Start.
                    Select Case TimingParam
                        Case TimingParamEnum.Single
                            Return EnumFunctions.GetEnumDescription(ed.TimingType)
                        Case TimingParamEnum.Start
                            Return String.Format(My.Resources.PlayoutStringResources.ValueStartText, EnumFunctions.GetEnumDescription(ed.TimingType))
                        Case TimingParamEnum.Middle
                            Return String.Format(My.Resources.PlayoutStringResources.ValueMidText, EnumFunctions.GetEnumDescription(ed.TimingType))
                        Case TimingParamEnum.End
                            Return String.Format(My.Resources.PlayoutStringResources.ValueEndText, EnumFunctions.GetEnumDescription(ed.TimingType))
                    End Select
                    ' Reached only for a TimingParam value outside the four handled cases.
                    Return My.Resources.GeneralResources.UnknownText
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' If specified this is the text used to describe the timing
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TimingCaptionOverride As String
        Get
            Return GetValue(TimingCaptionOverrideProperty)
        End Get
        Set(ByVal value As String)
            SetValue(TimingCaptionOverrideProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Changing the override only needs TimingCaption re-read, since no other property uses it.
    ''' </summary>
    Public Shared ReadOnly TimingCaptionOverrideProperty As DependencyProperty = DependencyProperty.Register("TimingCaptionOverride", GetType(String), GetType(MediaTimingEditorControl), New PropertyMetadata(New PropertyChangedCallback(AddressOf TimingCaptionOverrideUpdated)))


    Private Shared Sub TimingCaptionOverrideUpdated(ByVal [sender] As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim ctl As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If ctl IsNot Nothing Then
            ctl.NotifyPropertyChanged("TimingCaption")
        End If
    End Sub
#End Region

#Region "TimingColor Property"

    ''' <summary>
    ''' Re-read by bindings only when MediaTiming changes, because that is the only place
    ''' TimingColor is notified.
    ''' </summary>
    Public ReadOnly Property TimingColor As System.Windows.Media.Color
        Get
            If MediaTiming Is Nothing Then
                Return Colors.Black
            Else
                ' The colour comes from the timing type, so every point of one timing shares a
                ' colour; black is shown when no editor is bound.
                Return MediaEngineCoreUiMethods.GetColorByTimingPoint(MediaTiming.TimingType)
            End If
        End Get
    End Property
#End Region

    ''' <summary>
    ''' If true then show nudge and preview buttons. If false then only show current time text box.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ShowTransportControls As Boolean
        Get
            Return CType(GetValue(ShowTransportControlsProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowTransportControlsProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True, so the nudge and preview buttons show unless a host turns them off.
    ''' </summary>
    Public Shared ReadOnly ShowTransportControlsProperty As DependencyProperty = _
                       DependencyProperty.Register("ShowTransportControls", GetType(Boolean), _
                                                   GetType(MediaTimingEditorControl), _
                                                   New PropertyMetadata(True))
#End Region

#Region "Commands"

    ''' <summary>
    ''' Prism's DelegateCommand re-evaluates CanNudgeLeft only when RaiseCanExecuteChanged is
    ''' called, which is why the timing and range change handlers raise it.
    ''' </summary>
    Public Property NudgeLeftCommand As DelegateCommand = New DelegateCommand(AddressOf NudgeLeft, AddressOf CanNudgeLeft)
    ''' <summary>
    ''' Step size in seconds, fed to TimeSpan.FromSeconds.
    ''' </summary>
    Public Const NUDGETIME As Single = 0.02 '20ms

    Private Sub NudgeLeft()
        Dim edit As MediaTimingEditor = MediaTiming
        If edit IsNot Nothing Then
            Dim delta As Single = -NUDGETIME
            ' Holding either Shift key doubles the step, so a left nudge becomes -0.04 s instead
            ' of -0.02 s.
            If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
                delta *= 2
            End If

            ' The old value is captured before the write, so listeners get both ends of the move.
            ' Example: Start at 5.000 s, left with Shift held, gives 4.960 s, which is then kept
            ' inside the overall range when that range has a length.
            Dim e As New NudgePlayTimingEventArgs
            Select Case TimingParam
                Case TimingParamEnum.Middle
                    e.OldValue = edit.Timing.Middle
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.Middle.Add(TimeSpan.FromSeconds(delta))
                    ' When the overall media range has no length, no limit is applied, and the new
                    ' value is the old value plus delta.
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.Middle = newValue
                    e.NewValue = newValue
                Case TimingParamEnum.End
                    e.OldValue = edit.Timing.End
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.End.Add(TimeSpan.FromSeconds(delta))
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.End = newValue
                    e.NewValue = newValue
                Case Else
                    e.OldValue = edit.Timing.Start
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.Start.Add(TimeSpan.FromSeconds(delta))
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.Start = newValue
                    e.NewValue = newValue
            End Select
            ' Raised after the timing has been written, so handlers such as play-on-nudge see the
            ' new position already stored.
            RaiseEvent NudgePlayTimingEvent(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Enabled only while the selected point is strictly after the range start, so a point already
    ''' at the start disables the button. This check reads the cached _OverallMediaLength, not the
    ''' editor's property, and does not look at HasLength.
    ''' </summary>
    Private Function CanNudgeLeft() As Boolean
        Dim e As MediaTimingEditor = MediaTiming
        If e Is Nothing Then
            Return False
        Else
            Select Case TimingParam
                Case TimingParamEnum.Middle
                    Return e.Timing.Middle > _OverallMediaLength.Start
                Case TimingParamEnum.End
                    Return e.Timing.End > _OverallMediaLength.Start
                Case Else
                    Return e.Timing.Start > _OverallMediaLength.Start
            End Select
        End If
    End Function

    ''' <summary>
    ''' Mirrors NudgeLeftCommand; its enabled state is refreshed by the same handlers.
    ''' </summary>
    Public Property NudgeRightCommand As DelegateCommand = New DelegateCommand(AddressOf NudgeRight, AddressOf CanNudgeRight)

    ''' <summary>
    ''' Same steps as NudgeLeft with a positive delta. Example: End at 10.000 s plus 0.02 s gives
    ''' 10.020 s, kept within the range when that range has a length.
    ''' </summary>
    Private Sub NudgeRight()
        Dim edit As MediaTimingEditor = MediaTiming
        If edit IsNot Nothing Then
            Dim delta As Single = NUDGETIME
            If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
                delta *= 2
            End If
            Dim e As New NudgePlayTimingEventArgs
            Select Case TimingParam
                Case TimingParamEnum.Middle
                    e.OldValue = edit.Timing.Middle
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.Middle.Add(TimeSpan.FromSeconds(delta))
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.Middle = newValue
                    e.NewValue = newValue
                Case TimingParamEnum.End
                    e.OldValue = edit.Timing.End
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.End.Add(TimeSpan.FromSeconds(delta))
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.End = newValue
                    e.NewValue = newValue
                Case Else
                    e.OldValue = edit.Timing.Start
                    'Ensure the timing cannot be nudged outside the playout range of the media item
                    Dim newValue As TimeSpan = edit.Timing.Start.Add(TimeSpan.FromSeconds(delta))
                    If edit.OverallMediaLength.HasLength Then
                        newValue = newValue.ToRange(edit.OverallMediaLength.Start, edit.OverallMediaLength.End)
                    End If
                    edit.Timing.Start = newValue
                    e.NewValue = newValue
            End Select
            RaiseEvent NudgePlayTimingEvent(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Unlike CanNudgeLeft, this requires the overall range to have a length; without one, nudging
    ''' right is disabled. It also becomes false once the point reaches the range end, for example
    ''' End equal to OverallMediaLength.End.
    ''' </summary>
    Private Function CanNudgeRight() As Boolean
        Dim e As MediaTimingEditor = MediaTiming
        If e Is Nothing Then
            Return False
        Else
            Select Case TimingParam
                Case TimingParamEnum.Middle
                    If e.OverallMediaLength.HasLength Then
                        Return e.Timing.Middle < e.OverallMediaLength.End
                    Else
                        Return False
                    End If
                Case TimingParamEnum.End
                    If e.OverallMediaLength.HasLength Then
                        Return e.Timing.End < e.OverallMediaLength.End
                    Else
                        Return False
                    End If
                Case Else
                    If e.OverallMediaLength.HasLength Then
                        Return e.Timing.Start < e.OverallMediaLength.End
                    Else
                        Return False
                    End If
            End Select
        End If
    End Function

    ''' <summary>
    ''' Raised with Nothing as the event args; the handler decides what "set" means and reads the
    ''' sender for context.
    ''' </summary>
    Public Event SetTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As EventArgs)
    Public Property SetTimingCommand As DelegateCommand = New DelegateCommand(AddressOf SetTiming, AddressOf CanSetTiming)
    Private Sub SetTiming()
        RaiseEvent SetTimingEvent(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Enabled whenever an editor is bound, regardless of the timing's values.
    ''' </summary>
    Private Function CanSetTiming() As Boolean
        Dim e As MediaTimingEditor = MediaTiming
        Return e IsNot Nothing
    End Function

    ''' <summary>
    ''' Also raised with Nothing args; the host performs the actual playback.
    ''' </summary>
    Public Event PlayTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As EventArgs)
    Public Property PlayCommand As DelegateCommand = New DelegateCommand(AddressOf Play, AddressOf CanPlay)
    Private Sub Play()
        RaiseEvent PlayTimingEvent(Me, Nothing)
    End Sub

    Private Function CanPlay() As Boolean
        Dim e As MediaTimingEditor = MediaTiming
        Return e IsNot Nothing
    End Function

    ''' <summary>
    ''' Event that is raised as the timing is nudged allowing the timing you want to move about while nudging and play on nudge enabled
    ''' </summary>
    ''' <remarks></remarks>
    Public Event NudgePlayTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As NudgePlayTimingEventArgs)
    ''' <summary>
    ''' Payload for NudgePlayTimingEvent. Both values are copies of the selected point: OldValue is
    ''' taken before the nudge and NewValue after the range limit is applied.
    ''' </summary>
    Public Class NudgePlayTimingEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' The old value of the time before nudge changed it.
        ''' </summary>
        ''' <remarks></remarks>
        Public OldValue As TimeSpan
        ''' <summary>
        ''' The new value of the time after nudging has been applied
        ''' </summary>
        ''' <remarks></remarks>
        Public NewValue As TimeSpan
    End Class
#End Region

End Class
