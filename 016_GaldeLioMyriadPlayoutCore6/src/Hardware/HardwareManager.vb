' Defines line assignments for hardware lines and base types for other devices. The status
' assignments (QaeStatus, MediaEditorStatus) carry a display state exposed as an integer
' DisplayValue, and the control assignments (MediaViewControl, SegEditorControl) carry an action.
' Each one round-trips through its Xml property, matches another assignment in IsSame by
' AssignmentType before casting, and checks its enum in IsValid. OtherDeviceBase holds
' StatusDisplayLine entries that point back to their device through a weak reference and send
' SetState calls to the device's SetStatusDisplayLine override. OtherDeviceLineActions pairs a
' press assignment with an optional release assignment and a cancellable delayed trigger.
Imports System.ComponentModel

Namespace Hardware

#Region "QAE/Scheduler Status window"

''' <summary>
''' Status assignment that pairs a station number with one of the display states below, so one
''' assignment type can serve several stations.
''' </summary>
Public Class QaeStatus
    Inherits LineAssignmentStatusBase

    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.QaeStatus
        End Get
    End Property

    ''' <summary>
    ''' No member has an explicit number, so the values run from IsRunning = 0 to
    ''' IsPlayingOrExtroFlash = 6, and DisplayValue reports these integers; inserting or reordering
    ''' members changes them.
    ''' </summary>
    Public Enum DisplayEnum
        <System.ComponentModel.Description("Log is active")> IsRunning
        <System.ComponentModel.Description("Log is active but stopped")> IsStopped
        <System.ComponentModel.Description("Log is active but stopped (Pulse)")> IsStoppedPulse
        <System.ComponentModel.Description("Log is active but stopped (flash)")> IsStoppedExtroFlash
        <System.ComponentModel.Description("Log is in Live mode")> IsLiveAssist
        <System.ComponentModel.Description("Log is in Auto mode")> IsAuto
        <System.ComponentModel.Description("Log is playing with flashing during extro")> IsPlayingOrExtroFlash
    End Enum

    ''' <summary>
    ''' Stays at -1 until the constructor sets it or the Xml setter finds a StationId element.
    ''' </summary>
    Public Property StationId As Integer = -1


    Private _Display As DisplayEnum = DisplayEnum.IsRunning
    Public Property Display() As DisplayEnum
        Get
            Return _Display
        End Get
        Set(value As DisplayEnum)
            ' DisplayValue is derived from _Display, so both names are raised, and only on a real
            ' change.
            If Not _Display.Equals(value) Then
                _Display = value
                NotifyPropertyChanged("Display")
                NotifyPropertyChanged("DisplayValue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the enum's underlying integer, for example IsStoppedPulse gives 2.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayValue() As Integer
        Get
            Return _Display
        End Get
    End Property

    Public Overrides Property Xml() As XElement
        Get
            Return _
                <QaeStatus>
                    <display><%= Display %></display>
                    <StationId><%= StationId %></StationId>
                </QaeStatus>
        End Get
        Set(value As XElement)
            ' Descendants searches at any depth and takes the first match; when the element is
            ' missing the current value is kept. Display is passed ByRef to TryParse, so the
            ' result is copied back through the setter and fires notifications. Text that fails to
            ' parse leaves the zero value, IsRunning.
            Dim newDisplay As XElement = (From xe In value.Descendants(XName.Get("display")) Select xe).FirstOrDefault
            If newDisplay IsNot Nothing Then
                [Enum].TryParse(newDisplay.Value, True, Display)
            End If
            Dim newStationId As XElement = (From xe In value.Descendants(XName.Get("StationId")) Select xe).FirstOrDefault
            If newStationId IsNot Nothing Then
                ' Unlike the display parse, CInt throws on text that is not numeric, so a bad
                ' StationId aborts the rest of the setter.
                StationId = CInt(newStationId.Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The AssignmentType check comes first so the CType below is only reached when the other
    ''' assignment reports the same type.
    ''' </summary>
    Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If
        Dim other As QaeStatus = CType(assignment, QaeStatus)
        ' Two status assignments match only when both the display state and the station are equal.
        Return other.Display = Display And other.StationId = StationId
    End Function

    ''' <summary>
    ''' Goes through the property setters, so a display other than the IsRunning default raises
    ''' change notifications during construction.
    ''' </summary>
    Public Sub New(display As DisplayEnum, stationId As Integer)
        Me.Display = display
        Me.StationId = stationId
    End Sub

    Public Overrides Function ToString() As String
        ' The resource format receives the station as {0} and the display's EnumDescription as
        ' {1}.
        Return String.Format(My.Resources.PlayoutStringResources.MediaQae0Is1Text, Me.StationId, Me.Display.EnumDescription)
    End Function

    ''' <summary>
    ''' TryParse accepts numeric text such as "9", which gives an undefined member; IsDefined
    ''' rejects such values.
    ''' </summary>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return [Enum].IsDefined(GetType(DisplayEnum), Me.Display)
        End Get
    End Property

End Class

#End Region

#Region "MediaView Control"

Public Class MediaViewControl
    Inherits LineAssignmentBase

    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.MediaViewControl
        End Get
    End Property

    ''' <summary>
    ''' The values are explicit and sparse (1, 5, 9), so 0 and the gaps are undefined and fail
    ''' IsValid.
    ''' </summary>
    Public Enum ActionEnum
        <System.ComponentModel.Description("Play/Pause")> PlayPause = 1
        <System.ComponentModel.Description("Play Hook")> PlayHook = 5
        <System.ComponentModel.Description("Stop")> [Stop] = 9
    End Enum

    Private _Action As ActionEnum = ActionEnum.PlayPause
    Public Property Action() As ActionEnum
        Get
            Return _Action
        End Get
        Set(value As ActionEnum)
            If Not _Action.Equals(value) Then
                _Action = value
                NotifyPropertyChanged("Action")
            End If
        End Set
    End Property

    Public Overrides Property Xml() As XElement
        Get
            Return _
                <mediaViewControl>
                    <action><%= Action %></action>
                </mediaViewControl>
        End Get
        Set(value As XElement)
            Dim newAction As XElement = (From xe In value.Descendants(XName.Get("action")) Select xe).FirstOrDefault
            If newAction IsNot Nothing Then
                ' Text that fails to parse leaves 0, which is not a member, so IsValid then
                ' reports False.
                [Enum].TryParse(newAction.Value, True, Action)
            End If
        End Set
    End Property

    Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If
        Dim other As MediaViewControl = CType(assignment, MediaViewControl)
        Return other.Action = Action
    End Function

    ''' <summary>
    ''' None of the media view actions has a clear action.
    ''' </summary>
    Public Overrides ReadOnly Property HasClearAction() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(action As ActionEnum)
        Me.Action = action
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.ValueMediaViewText, Me.Action.EnumDescription)
    End Function

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return [Enum].IsDefined(GetType(ActionEnum), Me.Action)
        End Get
    End Property

End Class

#End Region

#Region "Segue Editor control"

Public Class SegEditorControl
    Inherits LineAssignmentBase

    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.SegEditorControl
        End Get
    End Property

    ''' <summary>
    ''' Numbered 1 to 5; 0 is undefined, so text that fails to parse in the Xml setter leaves an
    ''' action that IsValid rejects.
    ''' </summary>
    Public Enum ActionEnum
        <System.ComponentModel.Description("Show/Hide Popup")> PopupVisible = 1
        <System.ComponentModel.Description("Toggle Popup")> TogglePopupVisible = 2
        <System.ComponentModel.Description("Next Step")> NextStep = 3
        <System.ComponentModel.Description("Start Next Item")> StartNextItem = 4
        <System.ComponentModel.Description("Stop Segue")> StopSegue = 5
    End Enum

    Private _Action As ActionEnum = ActionEnum.PopupVisible
    Public Property Action() As ActionEnum
        Get
            Return _Action
        End Get
        Set(value As ActionEnum)
            If Not _Action.Equals(value) Then
                _Action = value
                NotifyPropertyChanged("Action")
            End If
        End Set
    End Property

    Public Overrides Property Xml() As XElement
        Get
            Return _
                <segEditorControl>
                    <action><%= Action %></action>
                </segEditorControl>
        End Get
        Set(value As XElement)
            Dim newAction As XElement = (From xe In value.Descendants(XName.Get("action")) Select xe).FirstOrDefault
            If newAction IsNot Nothing Then
                [Enum].TryParse(newAction.Value, True, Action)
            End If
        End Set
    End Property

    Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If
        Dim other As SegEditorControl = CType(assignment, SegEditorControl)
        Return other.Action = Action
    End Function

    ''' <summary>
    ''' Only the Show/Hide popup action has a clear action; TogglePopupVisible and the step actions
    ''' do not.
    ''' </summary>
    Public Overrides ReadOnly Property HasClearAction() As Boolean
        Get
            Return (Action = ActionEnum.PopupVisible)
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(action As ActionEnum)
        Me.Action = action
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.ValueTheSegueEditorText, Me.Action.EnumDescription)
    End Function

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return [Enum].IsDefined(GetType(ActionEnum), Me.Action)
        End Get
    End Property

End Class

#End Region

#Region "Segue Editor status"

''' <summary>
''' The display values of the media editor's status lines, as SetHardwareStatusLines takes them.
''' </summary>
Public Enum MediaEditorStatusLine
    ''' <summary>
    ''' Gives PrimaryStatusLine = 1 and SecondaryStatusLine = 2, the integers of the editor's two
    ''' display states.
    ''' </summary>
    PrimaryStatusLine = MediaEditorStatus.DisplayEnum.EditorHasFocus
    SecondaryStatusLine = MediaEditorStatus.DisplayEnum.EditorDoesNotHaveFocus
End Enum

Public Class MediaEditorStatus
    Inherits LineAssignmentStatusBase

    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.MediaEditorStatus
        End Get
    End Property

    ''' <summary>
    ''' EditorHasFocus is set to 1, so EditorDoesNotHaveFocus becomes 2 and 0 is undefined.
    ''' </summary>
    Public Enum DisplayEnum
        <System.ComponentModel.Description("Editor has focus")> EditorHasFocus = 1
        <System.ComponentModel.Description("Editor does not have focus")> EditorDoesNotHaveFocus
    End Enum

    ' The line states the editor leaves on losing focus: its focus line off, the other on.
    Public Const StandbySmoothDeactivated As HardCoreClient6.HardwareLineStateEnum = HardCoreClient6.HardwareLineStateEnum.Off
    Public Const StandbyReady As HardCoreClient6.HardwareLineStateEnum = HardCoreClient6.HardwareLineStateEnum.On

    Private _Display As DisplayEnum = DisplayEnum.EditorHasFocus
    Public Property Display() As DisplayEnum
        Get
            Return _Display
        End Get
        Set(value As DisplayEnum)
            If Not _Display.Equals(value) Then
                _Display = value
                NotifyPropertyChanged("Display")
                NotifyPropertyChanged("DisplayValue")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayValue() As Integer
        Get
            Return _Display
        End Get
    End Property

    Public Overrides Property Xml() As XElement
        Get
            Return _
                <mediaEditorStatus>
                    <display><%= Display %></display>
                </mediaEditorStatus>
        End Get
        Set(value As XElement)
            Dim newDisplay As XElement = (From xe In value.Descendants(XName.Get("display")) Select xe).FirstOrDefault
            If newDisplay IsNot Nothing Then
                ' A value that fails to parse is copied back as 0, which is not a member, so
                ' IsValid reports False.
                [Enum].TryParse(newDisplay.Value, True, Display)
            End If
        End Set
    End Property

    Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If
        Dim other As MediaEditorStatus = CType(assignment, MediaEditorStatus)
        ' Editor status has no station, so only the display state is compared.
        Return other.Display = Display
    End Function

    Public Sub New()
    End Sub

    Public Sub New(display As DisplayEnum)
        Me.Display = display
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.SegueEditor0Text, Me.Display.EnumDescription)
    End Function

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return [Enum].IsDefined(GetType(DisplayEnum), Me.Display)
        End Get
    End Property

End Class

#End Region

#Region "Other Device base classes"

''' <summary>
''' Base for devices outside the main hardware path. It raises property changes and item events, and
''' it owns the status lines whose states its subclass drives.
''' </summary>
Public MustInherit Class OtherDeviceBase
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Reports that an assignment went on or off, with a reference string that identifies the
    ''' source.
    ''' </summary>
    Public Event ItemEvent(sender As OtherDeviceBase, assignment As LineAssignmentBase, isOn As Boolean, sourceReference As String)

    Protected Sub TriggerItemEvent(assignment As LineAssignmentBase, isOn As Boolean, sourceReference As String)
        RaiseEvent ItemEvent(Me, assignment, isOn, sourceReference)
    End Sub

    ''' <summary>
    ''' ReadOnly fixes only the list reference; callers can still change its contents directly.
    ''' </summary>
    Public ReadOnly StatusDisplayLines As New List(Of StatusDisplayLine)

    Public Sub AddStatusDisplayLine(statusLine As StatusDisplayLine)
        ' A null line or a line without an assignment is ignored. Contains uses reference equality
        ' because StatusDisplayLine does not override Equals, so only the same instance counts as
        ' a duplicate.
        If statusLine?.Assignment Is Nothing OrElse StatusDisplayLines.Contains(statusLine) Then Exit Sub
        StatusDisplayLines.Add(statusLine)
    End Sub

    ''' <summary>
    ''' Adds the line and then pushes its initial state with a zero pulse duration. The state is
    ''' pushed even when the add was skipped as a duplicate or for lacking an assignment.
    ''' </summary>
    Public Sub AddStatusDisplayLine(statusLine As StatusDisplayLine, initialState As HardCoreClient6.HardwareLineStateEnum)
        AddStatusDisplayLine(statusLine)
        SetStatusDisplayLine(statusLine, initialState, TimeSpan.Zero)
    End Sub

    ''' <summary>
    ''' Compares by reference; removing a line that is not in the list does nothing.
    ''' </summary>
    Public Sub RemoveStatusDisplayLine(statusLine As StatusDisplayLine)
        StatusDisplayLines.Remove(statusLine)
    End Sub

    ''' <summary>
    ''' Links an assignment to a physical device line, with a DisplayReference that is passed on to
    ''' the line's GetState.
    ''' </summary>
    Public Class StatusDisplayLine
        Public Assignment As LineAssignmentBase
        Public DeviceLine As OtherDeviceLineBase
        Public DisplayReference As Integer
        ''' <summary>
        ''' A weak reference, so a status line held elsewhere does not keep its device alive.
        ''' </summary>
        Private _ParentDeviceReference As WeakReference(Of OtherDeviceBase)

        Public Sub New(parentDevice As OtherDeviceBase, assignment As LineAssignmentBase, deviceLine As OtherDeviceLineBase)
            ' Uses display reference 0 when none is given.
            Me.New(parentDevice, assignment, deviceLine, 0)
        End Sub

        Public Sub New(parentDevice As OtherDeviceBase, assignment As LineAssignmentBase, deviceLine As OtherDeviceLineBase, displayReference As Integer)
            _ParentDeviceReference = New WeakReference(Of OtherDeviceBase)(parentDevice)
            Me.Assignment = assignment
            Me.DeviceLine = deviceLine
            Me.DisplayReference = displayReference
        End Sub

        ''' <summary>
        ''' If the device has been collected, TryGetTarget fails and the state change is dropped
        ''' silently.
        ''' </summary>
        Public Sub SetState(newState As HardCoreClient6.HardwareLineStateEnum, pulseDuration As TimeSpan)
            Dim parentDevice As OtherDeviceBase = Nothing
            If _ParentDeviceReference IsNot Nothing AndAlso _ParentDeviceReference.TryGetTarget(parentDevice) Then
                parentDevice.SetStatusDisplayLine(Me, newState, pulseDuration)
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return $"{Assignment?.ToString()}:{DeviceLine?.ToString()}"
        End Function

    End Class

    ''' <summary>
    ''' The subclass decides how a state, and a pulse when the duration is not zero, reaches the
    ''' hardware.
    ''' </summary>
    Protected MustOverride Sub SetStatusDisplayLine(line As StatusDisplayLine, newState As HardCoreClient6.HardwareLineStateEnum, pulseDuration As TimeSpan)

End Class

''' <summary>
''' Press and release behaviour of one device line. PressActionIsActive starts False and
''' ReleaseActionIsActive starts True.
''' </summary>
Public Class OtherDeviceLineActions

    Public UseDelayedAction As Boolean

    Public PressActionAssignment As LineAssignmentBase
    Public PressActionIsActive As Boolean
    ''' <summary>
    ''' Set while a delayed press action is pending, so CancelDelayTrigger can stop it.
    ''' </summary>
    Public DelayTriggerCts As Threading.CancellationTokenSource

    Public ReleaseActionAssignment As LineAssignmentBase
    Public ReleaseActionIsActive As Boolean = True

    ''' <summary>
    ''' Cancels any pending delayed action and ignores exceptions from Cancel. The Finally block
    ''' always clears the field, so a second call does nothing.
    ''' </summary>
    Public Sub CancelDelayTrigger()
        Try
            If DelayTriggerCts IsNot Nothing AndAlso Not DelayTriggerCts.IsCancellationRequested Then
                DelayTriggerCts.Cancel()
            End If
        Catch ex As Exception
        Finally
            DelayTriggerCts = Nothing
        End Try
    End Sub

    Public Sub New(pressAction As LineAssignmentBase)
        PressActionAssignment = pressAction
    End Sub

    ''' <summary>
    ''' The delayed variant has no release action.
    ''' </summary>
    Public Sub New(pressAction As LineAssignmentBase, useDelayedAction As Boolean)
        PressActionAssignment = pressAction
        Me.UseDelayedAction = useDelayedAction
    End Sub

    ''' <summary>
    ''' Pairs a press action with a release action; UseDelayedAction stays False.
    ''' </summary>
    Public Sub New(pressAction As LineAssignmentBase, releaseAction As LineAssignmentBase)
        PressActionAssignment = pressAction
        ReleaseActionAssignment = releaseAction
    End Sub

End Class

''' <summary>
''' Abstract device line. Subclasses report the state for a display reference and give a readable
''' name that StatusDisplayLine.ToString uses.
''' </summary>
Public MustInherit Class OtherDeviceLineBase

    Public MustOverride Function GetState(displayReference As Integer) As HardCoreClient6.HardwareLineStateEnum
    Public MustOverride Overrides Function ToString() As String

    ''' <summary>
    ''' Protected, so only subclasses can create instances.
    ''' </summary>
    Protected Sub New()
    End Sub
End Class

#End Region
End Namespace
