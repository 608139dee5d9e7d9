' Describes a hardware line assignment that drives the media preview popup, either showing or
' hiding it, or toggling it. Its single Action setting is written as an action element under a
' mediaPreviewControl root and read back by the Xml setter. IsSame, ToString and IsValid all use
' it, and HasClearAction depends on the chosen action.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware

    Public Class MediaPreviewControl
        Inherits LineAssignmentBase

#Region "Properties"

        Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
            Get
                Return HardwareManagerBase.LineAssignmentTypeEnum.MediaPreviewControl
            End Get
        End Property

        ''' <summary>
        ''' This is the default for the parameterless constructor, which assigns nothing itself.
        ''' </summary>
        Private _Action As ActionEnum = ActionEnum.PopupVisible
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
                Dim root As New XElement("mediaPreviewControl")
                Dim xActionEnum As New XElement("action")
                ' Written as the member name, for example PopupVisible.
                xActionEnum.Add(Action)
                root.Add(xActionEnum)

                Return root
            End Get
            Set(ByVal value As XElement)
                ' Takes the first action element at any depth and parses it without regard to
                ' case, so numeric text like 2 maps to TogglePopupVisible. A missing element
                ' leaves Action unchanged.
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
            If assignment.AssignmentType = AssignmentType Then
                ' Reached only after the AssignmentType check, so the implicit cast targets a
                ' matching assignment type. Only Action is compared.
                Dim t As MediaPreviewControl = assignment
                Return t.Action = Action
            Else
                Return False
            End If
        End Function

        Public Overrides ReadOnly Property HasClearAction() As Boolean
            Get
                ' True for PopupVisible only, so TogglePopupVisible reports no clear action.
                Return Action = ActionEnum.PopupVisible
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
            Return String.Format(My.Resources.PlayoutStringResources.ValueMediaPreviewText, EnumDescription(Action))
        End Function

#End Region

#Region "Validation"

        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                ' Only the values 1 and 2 pass.
                Return [Enum].IsDefined(GetType(ActionEnum), Action)
            End Get
        End Property

#End Region

#Region "Definitions"

        Public Enum ActionEnum
            <Description("Show/Hide Popup")>
            PopupVisible = &H1
            <Description("Toggle Popup")>
            TogglePopupVisible = &H2
        End Enum

#End Region

    End Class

End Namespace
