' Describes a line assignment that issues one of a fixed set of control commands, such as
' requesting or releasing control or switching Now Playing updates on or off. The chosen command
' lives in Action, whose setter notifies listeners only on a real change. Xml stores the command
' by name, and its setter parses it back through that setter. IsSame matches the type and then the
' command, HasClearAction marks the two latching commands, and IsValid accepts only a listed
' command.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
Public Class OACControl
    Inherits LineAssignmentBase

#Region " Public Enumerations "
    ''' <summary>
    ''' Each latching value equals the Or of its pair: RequestControl 1 Or ReleaseControl 2 gives 3,
    ''' and &amp;H11 Or &amp;H12 gives &amp;H13.
    ''' </summary>
    Public Enum ActionEnum
        <Description("Request control")> RequestControl = 1
        <Description("Release control")> ReleaseControl = 2
        <Description("Request/Release control (latching)")> LatchingRequestReleaseControl = 3
        <Description("Enable Now Playing updates")> EnableNowPlaying = &H11
        <Description("Disable Now Playing updates")> DisableNowPlaying = &H12
        <Description("Enable Now Playing updates (latching)")> LatchingEnableNowPlaying = &H13
    End Enum

#End Region

#Region " Private Data "
    Private _Action As ActionEnum = ActionEnum.RequestControl

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.OACControl
        End Get
    End Property

    Public Property Action() As ActionEnum
        Get
            Return _Action
        End Get
        Set(ByVal value As ActionEnum)
            If Not _Action.Equals(value) Then
                _Action = value
                NotifyPropertyChanged("Action")
            End If
        End Set
    End Property

    Public Overrides Property Xml() As System.Xml.Linq.XElement
        Get
            Dim el As New XElement(XName.Get("oacControl"))
            el.Add(New XElement(XName.Get("action"), Action))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el = (From a In value.Descendants(XName.Get("action")) Select a).FirstOrDefault()
            If el IsNot Nothing Then
                ' Names or numbers parse, ignoring case. A failed parse writes 0 back through the
                ' Action setter, which IsValid then rejects, and a numeric string such as 4 is
                ' kept even though it is not listed.
                [Enum].TryParse(el.Value, True, Action)
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property HasClearAction As Boolean
        Get
            ' Only the two latching commands report a clear action; every other listed value, and
            ' any unlisted one, returns False.
            Select Case Action
                Case ActionEnum.LatchingRequestReleaseControl, ActionEnum.LatchingEnableNowPlaying
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

        'Do the assignments have the same type?
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If

        'If the assignments are the same type, are their data the same values?
        Return DirectCast(assignment, OACControl).Action = Action

    End Function

    ''' <summary>
    ''' Action stays at RequestControl.
    ''' </summary>
    Public Sub New()
        ' Empty by design, allows no initial action to be specified
    End Sub

    Public Sub New(ByVal action As ActionEnum)
        Me.Action = action
    End Sub

    Public Overrides Function ToString() As String

        Return String.Format(My.Resources.PlayoutStringResources.ValueOnAirControlText, Me.Action.EnumDescription)

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            Return [Enum].IsDefined(GetType(ActionEnum), Action)
        End Get
    End Property

#End Region

End Class
End Namespace
