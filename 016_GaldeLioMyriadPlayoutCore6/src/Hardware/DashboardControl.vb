' Describes a hardware line assignment that drives a dashboard action, currently only showing an
' item in SmartInfo, for a chosen item number and, optionally, a station id. The settings
' round-trip through the Xml property. It writes four child elements under a dashboardControl root
' and reads them back by name from anywhere below the element it is given. IsSame, ToString and
' IsValid all use Action, and ToString also shows ItemNumber.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware

    ''' <summary>
    ''' Dashboard Control
    ''' </summary>
    Public Class DashboardControl
        Inherits LineAssignmentBase

#Region "Properties"

        Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
            Get
                Return HardwareManagerBase.LineAssignmentTypeEnum.DashboardControl
            End Get
        End Property

        Private _UseStationId As Boolean
        Public Property UseStationId As Boolean
            Get
                Return _UseStationId
            End Get
            Set
                If Not _UseStationId.Equals(Value) Then
                    _UseStationId = Value
                    NotifyPropertyChanged("UseStationId")
                End If
            End Set
        End Property

        Private _StationId As Integer = 0
        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set
                If Not _StationId.Equals(Value) Then
                    _StationId = Value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _ItemNumber As Integer = 1
        Public Property ItemNumber As Integer
            Get
                Return _ItemNumber
            End Get
            Set
                ' The value goes through ToRange with limits 1 and 99 before the change test, so
                ' the equality check and the notification see the limited value rather than the
                ' raw one.
                Value = ToRange(Value, 1, 99)
                If Not _ItemNumber.Equals(Value) Then
                    _ItemNumber = Value
                    NotifyPropertyChanged("ItemNumber")
                End If
            End Set
        End Property

        Private _Action As ActionEnum
        Public Property Action As ActionEnum
            Get
                Return _Action
            End Get
            Set
                _Action = Value
            End Set
        End Property

#End Region

#Region "Overrides"

        Public Overrides Property Xml As XElement
            Get
                Dim root As New XElement("dashboardControl")
                root.Add(XmlFn.ToXElement(Me.Action, "action"))
                root.Add(XmlFn.ToXElement(Me.UseStationId, "useStationId"))
                root.Add(XmlFn.ToXElement(Me.StationId, "stationId"))
                root.Add(XmlFn.ToXElement(Me.ItemNumber, "itemNumber"))

                Return root
            End Get
            Set(ByVal value As XElement)
                ' Descendants searches the whole subtree, so the first action element at any depth
                ' is used, and Action keeps its current value when there is none. TryParse ignores
                ' case and accepts either a member name or a numeric string.
                Dim xAction = (From x In value.Descendants("action")).FirstOrDefault()
                If (xAction IsNot Nothing) Then
                    Dim parsedAction As ActionEnum = Me.Action
                    [Enum].TryParse(xAction.Value, True, parsedAction)
                    Me.Action = parsedAction
                End If
                ' A missing useStationId element reads as False.
                Me.UseStationId = XmlFn.ReadSettingFromXml(Of Boolean)(value, "useStationId", False)
                Dim xStationId = (From x In value.Descendants("stationId")).FirstOrDefault()
                If (xStationId IsNot Nothing) Then
                    ' CInt throws when the element text is not numeric. A missing element leaves
                    ' StationId unchanged.
                    Me.StationId = CInt(xStationId.Value)
                End If
                ' A missing itemNumber element reads as 0, and the ItemNumber setter then passes
                ' that 0 through ToRange with limits 1 and 99.
                Me.ItemNumber = XmlFn.ReadSettingFromXml(Of Integer)(value, "itemNumber", 0)
            End Set
        End Property

#End Region

#Region "Implementation"

        Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
            ' The AssignmentType test comes first, so the implicit cast below only runs when the
            ' other assignment reports the dashboard type. Only Action is compared, so two
            ' instances with different item numbers or station ids count as the same.
            If assignment.AssignmentType = AssignmentType Then
                Dim t As DashboardControl = assignment
                Return t.Action = Action
            Else
                Return False
            End If
        End Function

#End Region

#Region "Initialise"

        Public Sub New()
            ' Initialise default setting.
            Action = ActionEnum.ShowItemInSmartInfo
        End Sub

        Public Sub New(ByVal action As ActionEnum, ByVal itemNumber As Integer)
            ' Initialise connection setting.
            Me.Action = ActionEnum.ShowItemInSmartInfo
            Me.Action = action
            Me.ItemNumber = itemNumber
        End Sub

#End Region

#Region "UI"

        Public Overrides Function ToString() As String
            ' Fills the resource template with the Description text of Action and the item number,
            ' for example "Show item in SmartInfo" and 3.
            Return String.Format(My.Resources.PlayoutStringResources.Dashboard0ForItem1Text,
                                 EnumDescription(Me.Action),
                                 Me.ItemNumber)
        End Function

#End Region

#Region "Validation"

        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                ' True only for values declared in ActionEnum, and with its single member only &H1
                ' passes.
                Return [Enum].IsDefined(GetType(ActionEnum), Action)
            End Get
        End Property

#End Region

#Region "Definitions"

        ''' <summary>
        ''' Action enumeration definition.
        ''' </summary>
        Public Enum ActionEnum
            <Description("Show item in SmartInfo")>
            ShowItemInSmartInfo = &H1
        End Enum

#End Region

    End Class

End Namespace
