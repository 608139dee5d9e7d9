Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Linq
Namespace Hardware
''' <summary>
''' Log Navigation Control
''' </summary>
''' <remarks></remarks>
Public Class LogControl
    Inherits LineAssignmentBase
#Region " Actions "
    ''' <summary>
    ''' Available to perform on the log
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionEnum
        ''' <summary>
        ''' The values are explicit. Saved XML holds the member name, so renaming a member stops
        ''' older settings from loading it, while renumbering changes what a numeric entry means.
        ''' </summary>
        Home = 3
        SoftDelete = 8
    End Enum
#End Region

#Region " Private Variables "
    ''' <summary>
    ''' The log navigation action to be performed
    ''' </summary>
    ''' <remarks></remarks>
    Private _Action As ActionEnum
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The assignment type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.LogControl
        End Get
    End Property
    ''' <summary>
    ''' The log action to perform
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Action() As ActionEnum
        Get
            Return Me._Action
        End Get
        Set(ByVal value As ActionEnum)
            ' Unlike the other assignments, setting Action raises no PropertyChanged.
            Me._Action = value
        End Set
    End Property
    ''' <summary>
    ''' The xml representation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Xml() As XElement
        Get
            Dim xElement As New XElement(XName.Get("logControl", ""))
            ' An enum given as element content is written with ToString, which gives the member
            ' name such as "Home", not the number.
            xElement.Add(New XElement(XName.Get("action", ""), Me.Action))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            Dim xElement = (From c In value.Descendants(XName.Get("action", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' On failure TryParse sets the result to 0, replacing this seed. Since 0 is not a
                ' member, unreadable text leaves an Action that IsValid rejects.
                Dim parsedAction As ActionEnum = Me.Action
                [Enum].TryParse(Of ActionEnum)(xElement.Value, True, parsedAction)
                Me.Action = parsedAction
            End If
        End Set
    End Property
#End Region

#Region " IsSame "
    ''' <summary>
    ''' Returns true if the assignment is the same as this one
    ''' </summary>
    ''' <param name="assignment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> Me.AssignmentType Then Return False
        Dim logAssignment = DirectCast(assignment, LogControl)
        Return logAssignment.Action = Me.Action
    End Function
#End Region

#Region " New "
    ''' <summary>
    ''' Creates a new instance of the class with the home action
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        ' The field starts at 0, which is not a member, so both constructors set Home.
        Me.Action = ActionEnum.Home
    End Sub
    ''' <summary>
    ''' Creates a new instance of the class with the selected action
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal action As ActionEnum)
        MyBase.New()
        Me.Action = ActionEnum.Home
        Me.Action = action
    End Sub
#End Region

#Region " ToString "
    ''' <summary>
    ''' Outputs the string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.InterpolatedValueText, EnumFunctions.EnumDescription(Action))
    End Function
#End Region

#Region " Is Valid "
    ''' <summary>
    ''' Is the assignment valid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            ' TryParse also accepts numbers that are not members, such as "5". This check is what
            ' catches them.
            Return [Enum].IsDefined(GetType(ActionEnum), Me.Action)
        End Get
    End Property
#End Region

End Class
End Namespace
