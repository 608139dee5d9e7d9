' Provides the code-behind of a WPF control that edits a single point (start, middle or end) of a
' media item's timing and exposes it through Value, TimingCaption and TimingColor for binding.
' Assigning the MediaTiming dependency property caches its Timing and overall length in WithEvents
' fields, so later changes on either object refresh Value and the command states. The nudge
' commands move the chosen point by a fixed step, fit it to the overall media length and report
' the change through NudgePlayTimingEvent. The Set and Play commands only raise events, leaving
' the work to the host.
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI.MediaEngineCoreUiMethods
Imports Prism.Commands
Imports System.ComponentModel
''' <summary>
''' Interaction logic for MediaTimingEditorControl.xaml
''' </summary>
Partial Public Class MediaTimingEditorControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shared by the dependency-property callbacks and the handlers below, so bindings on the plain
    ''' CLR properties (Value, TimingCaption, TimingColor) refresh when their inputs change.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Timing Editor Object"
    ''' <summary>
    ''' Holds the editor object that every other member reads through. A change fires
    ''' MediaTimingPropertyChanged, which re-wires the cached timing objects.
    ''' </summary>
    Public Shared ReadOnly MediaTimingProperty As DependencyProperty = DependencyProperty.Register(
            "MediaTiming",
            GetType(MediaTimingEditor),
            GetType(MediaTimingEditorControl),
            New PropertyMetadata(AddressOf MediaTimingPropertyChanged))

    Public Property MediaTiming() As MediaTimingEditor
        Get
            Return GetValue(MediaTimingProperty)
        End Get
        Set(ByVal Value As MediaTimingEditor)
            SetValue(MediaTimingProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Static entry point required by PropertyMetadata; it forwards to the instance method only
    ''' when the sender really is this control.
    ''' </summary>
    Private Shared Sub MediaTimingPropertyChanged(ByVal sender As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim MTEC As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If MTEC IsNot Nothing Then
            MTEC.MediaTimingPropertyChanged()
        End If
    End Sub

    ''' <summary>
    ''' All four derived properties depend on MediaTiming, so each is re-announced before the cached
    ''' objects are swapped.
    ''' </summary>
    Private Sub MediaTimingPropertyChanged()
        NotifyPropertyChanged("TimingParam")
        NotifyPropertyChanged("Value")
        NotifyPropertyChanged("TimingCaption")
        NotifyPropertyChanged("TimingColor")
        If MediaTiming IsNot Nothing Then
            ' Assigning these WithEvents fields detaches their handlers from the previous objects
            ' and attaches them to the new ones. Clearing them to Nothing on the else branch stops
            ' events from an editor that is no longer shown.
            _MediaItemTiming = MediaTiming.Timing
            _overallMediaLength = MediaTiming.overallMediaLength
        Else
            _MediaItemTiming = Nothing
            _overallMediaLength = Nothing
        End If

        ' The command refresh is queued on the control's dispatcher rather than run inline, so
        ' CanExecute is re-read on the UI thread after this callback returns.
        Dispatcher.BeginInvoke(
            Sub()
                NudgeLeftCommand.RaiseCanExecuteChanged()
                NudgeRightCommand.RaiseCanExecuteChanged()
                PlayCommand.RaiseCanExecuteChanged()
                SetTimingCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' Cached copy of MediaTiming.Timing, kept so its PropertyChanged can be handled here.
    ''' CanNudgeLeft reads the companion _OverallMediaLength field instead of going through
    ''' MediaTiming.
    ''' </summary>
    Private WithEvents _MediaItemTiming As MyriadMediaEngineCore6.mediaTiming
    ''' <summary>
    ''' Model notifications may arrive on any thread, so the work is marshalled through the
    ''' dispatcher. Only a change to the point this control is editing refreshes Value and the nudge
    ''' commands.
    ''' </summary>
    Private Sub _MediaItemTiming_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaItemTiming.PropertyChanged
        Dispatcher.BeginInvoke(
            Sub()
                Select Case e.PropertyName
                    Case "Start"
                        ' Single is grouped with Start because the Value getter falls through to
                        ' Start for it.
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
    ''' <summary>
    ''' Cached overall media length. Its bounds decide whether nudging is allowed, and it is
    ''' declared WithEvents so its changes can be tracked.
    ''' </summary>
    Private WithEvents _OverallMediaLength As MyriadMediaEngineCore6.MediaTiming
    ''' <summary>
    ''' Any change to the overall length, whatever the property, can move the nudge limits, so both
    ''' nudge commands are re-evaluated.
    ''' </summary>
    Private Sub _OverallMediaLength_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _OverallMediaLength.PropertyChanged
        Dispatcher.BeginInvoke(
            Sub()
                NudgeLeftCommand.RaiseCanExecuteChanged()
                NudgeRightCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' Selects which timing point the control edits. The default is the enum's zero value.
    ''' </summary>
    Public Shared ReadOnly TimingParamProperty As DependencyProperty = DependencyProperty.Register(
       "TimingParam",
       GetType(TimingParamEnum),
       GetType(MediaTimingEditorControl),
       New PropertyMetadata(AddressOf TimingParamPropertyChanged))

    Public Property TimingParam() As TimingParamEnum
        Get
            Return CType(GetValue(TimingParamProperty), TimingParamEnum)
        End Get
        Set(ByVal Value As TimingParamEnum)
            SetValue(TimingParamProperty, Value)
        End Set
    End Property

    Private Shared Sub TimingParamPropertyChanged(ByVal sender As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim MarkerTimeEditor As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If MarkerTimeEditor IsNot Nothing Then
            ' A null property name tells WPF bindings that every property of this object changed.
            ' Value and TimingCaption both depend on TimingParam, so both get refreshed.
            MarkerTimeEditor.NotifyPropertyChanged(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Proxies the selected point of MediaTiming.Timing. Without an editor, it reads as
    ''' TimeSpan.Zero and writes are ignored.
    ''' </summary>
    Public Property Value As TimeSpan
        Get
            If MediaTiming Is Nothing Then
                Return TimeSpan.Zero
            Else
                With MediaTiming
                    Select Case TimingParam
                        Case TimingParamEnum.Start
                            Return .Timing.Start
                        Case TimingParamEnum.Middle
                            Return .Timing.Middle
                        Case TimingParamEnum.End
                            Return .Timing.End
                        ' Single, and any value not listed, maps to Start; the setter below uses
                        ' the same mapping.
                        Case Else
                            Return .Timing.Start
                    End Select
                End With
            End If
        End Get
        Set(Value As TimeSpan)
            If MediaTiming IsNot Nothing Then
                With MediaTiming
                    Select Case TimingParam
                        Case TimingParamEnum.Start
                            .Timing.Start = Value
                        Case TimingParamEnum.Middle
                            .Timing.Middle = Value
                        Case TimingParamEnum.End
                            .Timing.End = Value
                        Case Else
                            .Timing.Start = Value
                    End Select
                    ' Raised here as well as by the model handler, so the binding refreshes even
                    ' if the timing object does not announce the change.
                    NotifyPropertyChanged("Value")
                End With
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the label from the enum description of TimingType plus a suffix for the point. For
    ''' example, a description "Intro" with TimingParam End gives "Intro End", while Single gives
    ''' the bare description.
    ''' </summary>
    Public ReadOnly Property TimingCaption As String
        Get
            ' In VB string comparison Nothing equals "", so an unset or empty override fails this
            ' test and the generated caption is used.
            If TimingCaptionOverride > "" Then
                Return TimingCaptionOverride
            Else
                If MediaTiming Is Nothing Then
                    Return "n/a"
                Else
                    With MediaTiming
                        Select Case TimingParam
                            Case TimingParamEnum.Single
                                Return EnumFunctions.GetEnumDescription(.TimingType)
                            Case TimingParamEnum.Start
                                Return EnumFunctions.GetEnumDescription(.TimingType) & " Start"
                            Case TimingParamEnum.Middle
                                Return EnumFunctions.GetEnumDescription(.TimingType) & " Mid"
                            Case TimingParamEnum.End
                                Return EnumFunctions.GetEnumDescription(.TimingType) & " End"
                            Case Else
                                Return "Unknown"
                        End Select
                    End With
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lets the host replace the generated caption. Its change callback re-announces only
    ''' TimingCaption.
    ''' </summary>
    Public Shared ReadOnly TimingCaptionOverrideProperty As DependencyProperty = DependencyProperty.Register(
       "TimingCaptionOverride",
       GetType(String),
       GetType(MediaTimingEditorControl),
       New PropertyMetadata(AddressOf TimingCaptionOverrideUpdated))

    Public Property TimingCaptionOverride() As String
        Get
            Return GetValue(TimingCaptionOverrideProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(TimingCaptionOverrideProperty, Value)
        End Set
    End Property

    Private Shared Sub TimingCaptionOverrideUpdated(ByVal sender As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim MarkerTimeEditor As MediaTimingEditorControl = TryCast(sender, MediaTimingEditorControl)
        If MarkerTimeEditor IsNot Nothing Then
            MarkerTimeEditor.NotifyPropertyChanged("TimingCaption")
        End If
    End Sub

    ''' <summary>
    ''' Black when no editor is attached; otherwise the colour is derived from TimingType alone,
    ''' independent of TimingParam.
    ''' </summary>
    Public ReadOnly Property TimingColor As Color
        Get
            If MediaTiming Is Nothing Then
                Return Colors.Black
            Else
                Return GetColorByTimingPoint(MediaTiming.TimingType)
            End If
        End Get
    End Property
#End Region

#Region "Timing Params"
    ' Show transport controls
    Public Shared ReadOnly ShowTransportControlsProperty As DependencyProperty = DependencyProperty.Register(
       "ShowTransportControls",
       GetType(Boolean),
       GetType(MediaTimingEditorControl),
       New PropertyMetadata(True))

    ''' <summary>
    ''' Defaults to True. This class only stores it and never reads it.
    ''' </summary>
    Public Property ShowTransportControls() As Boolean
        Get
            Return GetValue(ShowTransportControlsProperty)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(ShowTransportControlsProperty, Value)
        End Set
    End Property
#End Region

#Region "Nudge Controls"
    ''' <summary>
    ''' The nudge step, in seconds: 20 ms, or 40 ms while either Shift key is held.
    ''' </summary>
    Public Const NUDGETIME As Single = 0.02
    Public Property NudgeLeftCommand As New DelegateCommand(AddressOf NudgeLeft, AddressOf CanNudgeLeft)
    ''' <summary>
    ''' Moves the selected point earlier, writes it back to the model, and then raises
    ''' NudgePlayTimingEvent. For example, End at 10.000 s with Shift held becomes 9.960 s, unless
    ''' ToRange with the overall Start and End yields another value.
    ''' </summary>
    Private Sub NudgeLeft()
        If MediaTiming IsNot Nothing Then
            Dim TimingIncrement As Single = -NUDGETIME
            ' The keyboard is sampled when the command runs, so the same command serves both the
            ' fine and the coarse step.
            If (Keyboard.IsKeyDown(Input.Key.LeftShift) Or Keyboard.IsKeyDown(Input.Key.RightShift)) Then
                TimingIncrement = TimingIncrement * 2
            End If
            Dim eChange As New NudgePlayTimingEventArgs

            With MediaTiming
                Dim newTime As TimeSpan
                Select Case TimingParam
                    Case TimingParamEnum.End
                        eChange.OldValue = .Timing.End
                        newTime = .Timing.End.Add(TimeSpan.FromSeconds(TimingIncrement))
                        ' When the overall length is unknown, no bounds are applied and the new
                        ' time is written as computed.
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.End = newTime
                        eChange.NewValue = newTime
                    Case TimingParamEnum.Middle
                        eChange.OldValue = .Timing.Middle
                        newTime = .Timing.Middle.Add(TimeSpan.FromSeconds(TimingIncrement))
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.Middle = newTime
                        eChange.NewValue = newTime
                    Case Else ' Start, or any other type 
                        eChange.OldValue = .Timing.Start
                        newTime = .Timing.Start.Add(TimeSpan.FromSeconds(TimingIncrement))
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.Start = newTime
                        eChange.NewValue = newTime
                End Select

                ' Raised on every run, even when fitting to the range leaves NewValue equal to
                ' OldValue.
                RaiseEvent NudgePlayTimingEvent(Me, eChange)

            End With
        End If
    End Sub
    ''' <summary>
    ''' Left nudging is allowed while the point is after the overall Start. Unlike CanNudgeRight, it
    ''' does not check HasLength.
    ''' </summary>
    Private Function CanNudgeLeft() As Boolean
        If MediaTiming Is Nothing Then
            Return False
        Else
            With MediaTiming
                Select Case TimingParam
                    Case TimingParamEnum.End
                        ' Uses the cached _OverallMediaLength field, which
                        ' MediaTimingPropertyChanged keeps equal to
                        ' MediaTiming.overallMediaLength.
                        Return .Timing.End > _OverallMediaLength.Start
                    Case TimingParamEnum.Middle
                        Return .Timing.Middle > _OverallMediaLength.Start
                    Case Else ' Start, or any other type 
                        Return .Timing.Start > _OverallMediaLength.Start
                End Select
            End With
        End If
    End Function

    Public Property NudgeRightCommand As New DelegateCommand(AddressOf NudgeRight, AddressOf CanNudgeRight)
    ''' <summary>
    ''' Mirrors NudgeLeft with a positive step. For example, Start at 5.000 s becomes 5.020 s, or
    ''' 5.040 s with Shift held, before fitting to the overall range.
    ''' </summary>
    Private Sub NudgeRight()
        If MediaTiming IsNot Nothing Then
            Dim TimingIncrement As Single = NUDGETIME
            If (Keyboard.IsKeyDown(Input.Key.LeftShift) Or Keyboard.IsKeyDown(Input.Key.RightShift)) Then
                TimingIncrement = TimingIncrement * 2
            End If
            Dim eChange As New NudgePlayTimingEventArgs

            With MediaTiming
                Dim newTime As TimeSpan
                Select Case TimingParam
                    Case TimingParamEnum.End
                        eChange.OldValue = .Timing.End
                        newTime = .Timing.End.Add(TimeSpan.FromSeconds(TimingIncrement))
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.End = newTime
                        eChange.NewValue = newTime
                    Case TimingParamEnum.Middle
                        eChange.OldValue = .Timing.Middle
                        newTime = .Timing.Middle.Add(TimeSpan.FromSeconds(TimingIncrement))
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.Middle = newTime
                        eChange.NewValue = newTime
                    Case Else ' Start, or any other type 
                        eChange.OldValue = .Timing.Start
                        newTime = .Timing.Start.Add(TimeSpan.FromSeconds(TimingIncrement))
                        If .OverallMediaLength.HasLength Then
                            newTime = newTime.ToRange(.OverallMediaLength.Start, .OverallMediaLength.End)
                        End If
                        .Timing.Start = newTime
                        eChange.NewValue = newTime
                End Select
                RaiseEvent NudgePlayTimingEvent(Me, eChange)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Right nudging requires a known overall length, and the point must still be before its End.
    ''' Without a length the command stays disabled.
    ''' </summary>
    Private Function CanNudgeRight() As Boolean
        If MediaTiming Is Nothing Then
            Return False
        Else
            With MediaTiming
                Select Case TimingParam
                    Case TimingParamEnum.End
                        If .OverallMediaLength.HasLength Then
                            Return .Timing.End < .OverallMediaLength.End
                        Else
                            Return False
                        End If
                    Case TimingParamEnum.Middle
                        If .OverallMediaLength.HasLength Then
                            Return .Timing.Middle < .OverallMediaLength.End
                        Else
                            Return False
                        End If
                    Case Else ' Start, or any other type 
                        If .OverallMediaLength.HasLength Then
                            Return .Timing.Start < .OverallMediaLength.End
                        Else
                            Return False
                        End If
                End Select
            End With
        End If
    End Function

    ''' <summary>
    ''' OldValue is the point before the nudge. NewValue is the value actually written, after
    ''' fitting to the overall range.
    ''' </summary>
    Public Class NudgePlayTimingEventArgs
        Inherits EventArgs
        Public OldValue As TimeSpan
        Public NewValue As TimeSpan
    End Class
    ''' <summary>
    ''' Lets the host react to a nudge, for example by playing around the new time, with the before
    ''' and after values.
    ''' </summary>
    Public Event NudgePlayTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As NudgePlayTimingEventArgs)


#End Region

#Region "Set Timing"
    ''' <summary>
    ''' Raised with Nothing as its arguments. Handlers must not read e.
    ''' </summary>
    Public Event SetTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As EventArgs)
    ''' <summary>
    ''' Enabled only while an editor is attached. Its state is refreshed when MediaTiming changes.
    ''' </summary>
    Public Property SetTimingCommand As New DelegateCommand(AddressOf SetTiming, AddressOf CanSetTiming)
    Private Sub SetTiming()
        RaiseEvent SetTimingEvent(Me, Nothing)
    End Sub
    Private Function CanSetTiming() As Boolean
        Return MediaTiming IsNot Nothing
    End Function
#End Region

#Region "Play Timing"
    ''' <summary>
    ''' Like SetTimingEvent, it carries no arguments. The host decides what to play from the
    ''' sender's Value and TimingParam.
    ''' </summary>
    Public Event PlayTimingEvent(ByVal sender As MediaTimingEditorControl, ByVal e As EventArgs)
    ''' <summary>
    ''' Enabled whenever MediaTiming is set, independent of the timing values.
    ''' </summary>
    Public Property PlayCommand As New DelegateCommand(AddressOf Play, AddressOf CanPlay)
    Private Sub Play()
        RaiseEvent PlayTimingEvent(Me, Nothing)
    End Sub
    Private Function CanPlay() As Boolean
        Return MediaTiming IsNot Nothing
    End Function
#End Region

End Class
