Option Explicit On
Option Strict On

Imports GaldeLio.MyriadDatabaseCore6

Imports System.ComponentModel
Imports System.Xml.Linq
Namespace Hardware
''' <summary>
''' Control of a media item on the media wall
''' </summary>
''' <remarks></remarks>
Public Class MediaItemControl
    Inherits LineAssignmentBase
#Region " Actions "
    ''' <summary>
    ''' Available to perform on the media item
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionEnum
        ''' <summary>
        ''' Play is 0 and PlayPause is 1 by position, so inserting a member above them shifts both.
        ''' The other values are explicit.
        ''' </summary>
        [Play]
        PlayPause
        [Pause] = 16
        [Cue] = 32
        Close = 48
        Forward = 65
        Rewind = 66
        PreviewMode = 240
        TogglePreviewMode = 241
    End Enum
#End Region

#Region " Private Variables "
    ''' <summary>
    ''' The Media Id of the Media Item
    ''' </summary>
    ''' <remarks></remarks>
    Private _MediaId As Integer
    ''' <summary>
    ''' The media item action to be performed
    ''' </summary>
    ''' <remarks></remarks>
    Private _Action As ActionEnum = MediaItemControl.ActionEnum.Play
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
            Return HardwareManagerBase.LineAssignmentTypeEnum.MediaItemControl
        End Get
    End Property
    ''' <summary>
    ''' The Media Id of the Media Item 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MediaId() As Integer
        Get
            Return Me._MediaId
        End Get
        Set(ByVal value As Integer)
            If Not Me._MediaId.Equals(value) Then
                Me._MediaId = value
                Me.NotifyPropertyChanged("MediaId")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The media item action to be performed 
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
            Dim xElement As New XElement(XName.Get("mediaItemControl", ""))
            ' Action is written as the member name, such as "PlayPause". Element order does not
            ' matter on reading, because the setter looks each element up by name.
            xElement.Add(New XElement(XName.Get("action", ""), Me.Action))
            xElement.Add(New XElement(XName.Get("mediaId", ""), Me.MediaId))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            Dim xElement = (From c In value.Descendants(XName.Get("action", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                Dim parsedAction As ActionEnum = Me.Action
                ' A failed TryParse yields 0, which is Play. Unreadable text therefore becomes
                ' Play rather than keeping the current action.
                [Enum].TryParse(Of ActionEnum)(xElement.Value, True, parsedAction)
                Me.Action = parsedAction
            End If
            xElement = (From c In value.Descendants(XName.Get("mediaId", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' CInt throws on non-numeric text. Values of 0 or below are ignored, so a new
                ' instance keeps MediaId 0 and stays invalid.
                If CInt(xElement.Value) > 0 Then Me.MediaId = CInt(xElement.Value)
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
        Dim mediaAssignment = DirectCast(assignment, MediaItemControl)
        ' And evaluates both comparisons. The id and the action must both match.
        Return mediaAssignment.MediaId = Me.MediaId And mediaAssignment.Action = Me.Action
    End Function

#End Region

#Region " New "
    ''' <summary>
    ''' Creates a new instance of the class with the play action
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Creates a new instance of the class with the selected action
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal action As ActionEnum, ByVal mediaId As Integer)
        MyBase.New()
        Me.Action = action
        ' There is no range check here. A mediaId of 0 is stored, and IsValid then reports False.
        Me.MediaId = mediaId
    End Sub
#End Region

#Region " ToString "
    ''' <summary>
    ''' Outputs the string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.ValueMediaItem1OnMediawallText, EnumFunctions.EnumDescription(Action), Me.MediaId)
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
            ' Both conditions are needed: a defined action and a positive media id. TryParse can
            ' yield undefined numbers such as "5".
            Return [Enum].IsDefined(GetType(ActionEnum), Me.Action) AndAlso Me.MediaId > 0
        End Get
    End Property

#End Region

#Region " HasClear "
    ''' <summary>
    ''' Does the assignment has a clear action
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property HasClearAction() As Boolean
        Get
            ' Only PreviewMode has a clear action. TogglePreviewMode and all other actions return
            ' False.
            Select Case Me.Action
                Case ActionEnum.PreviewMode
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
#End Region

End Class
End Namespace
