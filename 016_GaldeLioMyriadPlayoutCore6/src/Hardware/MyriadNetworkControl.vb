' Describes a hardware line assignment for network split break events, either a completed or a
' dumped split break. Action is its only setting. The Xml property stores it as an action element
' under a myriadNetworkControl root, IsSame compares it, ToString shows its Description and
' IsValid checks it. HasClearAction is not overridden, so the base class behaviour applies.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware

    Public Class MyriadNetworkControl
        Inherits LineAssignmentBase

#Region "Properties"

        Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
            Get
                Return HardwareManagerBase.LineAssignmentTypeEnum.MyriadNetworkControl
            End Get
        End Property

        ''' <summary>
        ''' This is the default for the parameterless constructor, which assigns nothing itself.
        ''' </summary>
        Private _Action As ActionEnum = ActionEnum.SplitBreakCompleted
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
                Dim root As New XElement("myriadNetworkControl")
                Dim xActionEnum As New XElement("action")
                ' Stored as the member name text, for example SplitBreakDumped.
                xActionEnum.Add(Action)
                root.Add(xActionEnum)

                Return root
            End Get
            Set(ByVal value As XElement)
                ' The first action element at any depth is parsed without regard to case, so
                ' numeric text 4096 maps to SplitBreakCompleted (&H1000). Without such an element
                ' Action keeps its value.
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
            ' The type check comes before the implicit cast, and only Action is compared.
            If assignment.AssignmentType = AssignmentType Then
                Dim t As MyriadNetworkControl = assignment
                Return t.Action = Action
            Else
                Return False
            End If
        End Function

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
            Return String.Format(My.Resources.PlayoutStringResources.ValueMyriadNetworkControlText, EnumDescription(Action))
        End Function

#End Region

#Region "Validation"

        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                ' Only &H1000 and &H2000 pass, and a combined value such as &H3000 fails.
                Return [Enum].IsDefined(GetType(ActionEnum), Action)
            End Get
        End Property

#End Region

#Region "Definitions"

        Public Enum ActionEnum
            <Description("Split Break Completed")>
            SplitBreakCompleted = &H1000
            <Description("Split Break Dumped")>
            SplitBreakDumped = &H2000
        End Enum

#End Region

    End Class

End Namespace
