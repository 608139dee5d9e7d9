' Describes a line assignment whose only command exits any looping media items. Action holds the
' command and notifies listeners only on a change. Xml stores it by enum name under an action
' element, and its setter parses it back through the Action setter. IsSame compares the type and
' then the command, and IsValid checks that the command is the listed one.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
Public Class OtherControl
    Inherits LineAssignmentBase

#Region " Public Enumerations "
    Public Enum ActionEnum
        ''' <summary>
        ''' The single value is 1, so the field default and the parameterless constructor already
        ''' select it.
        ''' </summary>
        <Description("Exit any Looping Media Items")> ExitLoopingMedia = 1
    End Enum

#End Region

#Region " Private Data "
    Private _Action As ActionEnum = ActionEnum.ExitLoopingMedia

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.OtherControl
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
            Dim el As New XElement(XName.Get("otherControl"))
            el.Add(New XElement(XName.Get("action"), Action))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el = (From a In value.Descendants(XName.Get("action")) Select a).FirstOrDefault()
            If el IsNot Nothing Then
                ' A failed parse writes 0 back through the setter, leaving an unlisted command
                ' that IsValid reports as False.
                [Enum].TryParse(el.Value, True, Action)
            End If
        End Set
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

        'Do the assignments have the same type?
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If

        'If the assignments are the same type, are their data the same values?
        Return DirectCast(assignment, OtherControl).Action = Action

    End Function

    Public Sub New()
        ' Empty by design, allows optional action.
    End Sub

    Public Sub New(ByVal action As ActionEnum)
        Me.Action = action
    End Sub

    Public Overrides Function ToString() As String

        Return String.Format(My.Resources.PlayoutStringResources.InterpolatedValueText, Me.Action.EnumDescription)

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            ' Only 1 passes, since it is the sole listed value.
            Return [Enum].IsDefined(GetType(ActionEnum), Action)
        End Get
    End Property

#End Region

End Class
End Namespace
