' Describes a hardware line assignment that sends one media editor action, such as play/pause or
' setting intro, hook and extro points. Action is the only setting. The Xml property stores it as
' an action element under a mediaEditorControl root, IsSame compares it, ToString shows its
' Description and IsValid checks it against ActionEnum. HasClearAction always reports False for
' this assignment.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware

    Public Class MediaEditorControl
        Inherits LineAssignmentBase

#Region "Properties"

        Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
            Get
                Return HardwareManagerBase.LineAssignmentTypeEnum.MediaEditorControl
            End Get
        End Property

        ''' <summary>
        ''' The parameterless constructor sets nothing, so new instances start on PlayPause from
        ''' this initialiser.
        ''' </summary>
        Private _Action As ActionEnum = ActionEnum.PlayPause
        ''' <summary>
        ''' Gets or sets an Action.
        ''' </summary>
        ''' <value>The selected action.</value>
        ''' <returns>The action.</returns>
        Public Property Action As ActionEnum
            Get
                Return _Action
            End Get
            Set
                If Not _Action.Equals(Value) Then
                    _Action = Value
                    NotifyPropertyChanged("Action")
                End If
            End Set
        End Property

#End Region

#Region "Overrides"

        Public Overrides Property Xml As XElement
            Get
                Dim root As New XElement("mediaEditorControl")
                Dim xActionEnum As New XElement("action")
                ' The enum is stored as its member name text, for example SetHookStart.
                xActionEnum.Add(Action)
                root.Add(xActionEnum)

                Return root
            End Get
            Set(ByVal value As XElement)
                ' The first action element anywhere below the given element is used, and without
                ' one Action is left as it was. TryParse ignores case and also accepts numeric
                ' text, such as 17 for SetIntroStart (&H11).
                Dim xActionEnum = (From x In value.Descendants("action")).FirstOrDefault()
                If (xActionEnum IsNot Nothing) Then
                    Dim parsedAction As ActionEnum = Action

                    [Enum].TryParse(xActionEnum.Value, True, parsedAction)
                    Action = parsedAction
                End If
            End Set
        End Property

#End Region

#Region "Implementation"

        Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
            ' The type check guards the implicit cast to MediaEditorControl, and equality rests on
            ' Action alone.
            If assignment.AssignmentType = AssignmentType Then
                Dim t As MediaEditorControl = assignment
                Return t.Action = Action
            Else
                Return False
            End If
        End Function

        Public Overrides ReadOnly Property HasClearAction() As Boolean
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Initialise"

        Public Sub New()
            ' Initialise default setting.
        End Sub

        Public Sub New(ByVal action As ActionEnum)
            ' Initialise stream setting.
            Me.Action = action
        End Sub

#End Region

#Region "UI"

        Public Overrides Function ToString() As String
            Return String.Format(My.Resources.PlayoutStringResources.ValueMediaEditorText, EnumDescription(Action))
        End Function

#End Region

#Region "Validation"

        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                ' Values between the declared members, such as 2 or &H10, fail this check.
                Return [Enum].IsDefined(GetType(ActionEnum), Action)
            End Get
        End Property

#End Region

#Region "Definitions"

        ''' <summary>
        ''' The members carry explicit, non-contiguous values, so anything that stores or compares
        ''' them numerically depends on these exact numbers.
        ''' </summary>
        Public Enum ActionEnum
            <Description("Play/Pause")>
            PlayPause = &H1
            <Description("Play Hook")>
            PlayHook = &H5
            <Description("Set Intro Start")>
            SetIntroStart = &H11
            <Description("Set Intro End")>
            SetIntroEnd = &H15
            <Description("Set Hook Start")>
            SetHookStart = &H21
            <Description("Set Hook End")>
            SetHookEnd = &H25
            <Description("Set Extro")>
            SetExtro = &H31
        End Enum

#End Region

    End Class

End Namespace
