' Holds the event data shared by every split action: station, action kind and an integer
' reference, formatted as text through a resource string.
Namespace Splits

Public MustInherit Class SplitActionEventArgsBase
  Inherits EventArgs

  Public StationId As Integer
  Public ActionType As ActionTypeEnum
  Public Reference As Integer
  ''' <summary>
  ''' The parameterless constructor leaves every field at its default: zero ids and the first enum
  ''' member, Cue.
  ''' </summary>
  Sub New()
  End Sub
  Protected Sub New(stationId As Integer, actionType As ActionTypeEnum, reference As Integer)
    Me.StationId = stationId
    Me.ActionType = actionType
    Me.Reference = reference
  End Sub
	Public Overrides Function ToString() As String
    Return String.Format(My.Resources.PlayoutStringResources.StationId0Action1ReferenceColon2Text, StationId, ActionType.ToString, Reference)
  End Function
	Public Enum ActionTypeEnum
    Cue
    Play
    Dump
    DumpAll
  End Enum

End Class
End Namespace
