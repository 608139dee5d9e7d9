' Describes a line assignment that sends a transport or preview command to one media player,
' chosen by PlayerIndex. Both Action and PlayerIndex notify listeners only when their value
' changes. Xml writes the command by enum name and the index as a number, and its setter reads
' each one back independently through the property setters, so a missing element leaves that value
' as it was. IsSame needs the same type, index and command; IsValid needs a listed command and a
' non-negative index; HasClearAction singles out PreviewMode.
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
Public Class PlayerControl
    Inherits LineAssignmentBase

#Region " Public Enumerations "
    Public Enum ActionEnum
        ''' <summary>
        ''' Play and PlayPause take the implicit values 0 and 1; the rest are given explicitly.
        ''' </summary>
        Play
        PlayPause
        Pause = &H10
        Cue = &H20
        Close = &H30
        Forward = &H41
        Rewind = &H42
        PreviewMode = &HF0
        TogglePreviewMode = &HF1
        OpenInMediaPreview = &HF5
    End Enum

#End Region

#Region " Private Data "
    ''' <summary>
    ''' Starts at 1, so the parameterless constructor targets player 1.
    ''' </summary>
    Private _PlayerIndex As Integer = 1
    Private _Action As ActionEnum = ActionEnum.Play

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.PlayerControl
        End Get
    End Property

    Public Property PlayerIndex() As Integer
        Get
            Return _PlayerIndex
        End Get
        Set(ByVal value As Integer)
            If Not _PlayerIndex.Equals(value) Then
                _PlayerIndex = value
                NotifyPropertyChanged("PlayerIndex")
            End If
        End Set
    End Property

    Public Property Action As ActionEnum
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
            Dim el As New XElement(XName.Get("playerControl"))
            el.Add(New XElement(XName.Get("action"), Action))
            el.Add(New XElement(XName.Get("playerIndex"), PlayerIndex))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el As XElement
            el = (From a In value.Descendants(XName.Get("action")) Select a).FirstOrDefault()
            If el IsNot Nothing Then
                ' A failed parse writes 0 back through the setter, which is Play.
                [Enum].TryParse(el.Value, True, Action)
            End If

            el = (From p In value.Descendants(XName.Get("playerIndex")) Select p).FirstOrDefault()
            If el IsNot Nothing Then
                ' Implicit string-to-Integer conversion: non-numeric text throws here, while a
                ' negative number is accepted and later fails IsValid.
                PlayerIndex = el.Value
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
        Dim another = DirectCast(assignment, PlayerControl)
        Return (another.PlayerIndex = PlayerIndex) And (another.Action = Action)

    End Function

    Public Overrides ReadOnly Property HasClearAction As Boolean
        Get
            ' Only PreviewMode (&HF0) qualifies; TogglePreviewMode (&HF1) does not.
            Return Action = ActionEnum.PreviewMode
        End Get
    End Property

    Public Sub New()
        ' Empty by design, allows optional action and an optional playerIndex.
    End Sub

    Public Sub New(ByVal action As ActionEnum, playerIndex As Integer)
        Me.Action = action
        Me.PlayerIndex = playerIndex
    End Sub

    Public Overrides Function ToString() As String

        Return String.Format(My.Resources.PlayoutStringResources.ValueMediaPlayer1Text, Me.Action.EnumDescription, Me.PlayerIndex)

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            ' An index of 0 still counts as valid, but -1 does not.
            Return [Enum].IsDefined(GetType(ActionEnum), Action) AndAlso (PlayerIndex >= 0)
        End Get
    End Property

#End Region

End Class
End Namespace
