Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Linq
Namespace Hardware
''' <summary>
''' Navigation of the media wall
''' </summary>
''' <remarks></remarks>
Public Class MediaWallNavigationControl
    Inherits LineAssignmentBase
#Region " Actions "
    ''' <summary>
    ''' Available to perform on the media wall
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionEnum
        ''' <summary>
        ''' Play is 1, so PlayHook is 2 and Home is 3 by position, and 0 is not a member. Saved XML
        ''' holds member names, so renaming a member breaks loading.
        ''' </summary>
        Play = 1
        PlayHook
        [Home]
        ScrollLeft = 17
        ScrollRight = 18
        ScrollUp = 19
        ScrollDown = 20
        ScrollPageUp = 21
        ScrollPageDown = 22
        InsertIntoLog = 49
    End Enum
#End Region

#Region " Private Variables "

    ''' <summary>
    ''' The media wall navigation action to be performed 1=play. 
    ''' </summary>
    ''' <remarks></remarks>
    Private _Action As ActionEnum = MediaWallNavigationControl.ActionEnum.Play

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
            Return HardwareManagerBase.LineAssignmentTypeEnum.MediaWallNavigationControl
        End Get
    End Property
    ''' <summary>
    ''' The media wall navigation action to be performed 1=play. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Action() As ActionEnum
        Get
            Return Me._Action
        End Get
        Set(ByVal value As ActionEnum)
            If Not Me._Action.Equals(value) Then
                Me._Action = value
                Me.NotifyPropertyChanged("Action")
            End If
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
            Dim xElement As New XElement(XName.Get("mediaWallNavigationControl", ""))
            ' Written as the member name, which the setter's TryParse reads back
            ' case-insensitively.
            xElement.Add(New XElement(XName.Get("action", ""), Me.Action))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            Dim xElement = (From c In value.Descendants(XName.Get("action", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' A failed TryParse sets the result to 0, not to this seed. Since 0 is not a
                ' member, the assignment becomes invalid.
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
        Dim mediaWallControl = DirectCast(assignment, MediaWallNavigationControl)
        ' Only the action is compared.
        Return mediaWallControl.Action = Me.Action

    End Function
#End Region

#Region " ToString "
    ''' <summary>
    ''' Outputs the string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.ValueOnMediaWallText, EnumFunctions.EnumDescription(Action))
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
            ' This rejects the 0 left by a failed parse and any numeric text outside the members,
            ' such as "4".
            Return [Enum].IsDefined(GetType(ActionEnum), Me.Action)
        End Get
    End Property

#End Region

End Class
End Namespace
