' Holds the data for a split action aimed at a group. It adds the group id, an optional forced
' media id and the expected UTC play time.
Namespace Splits

Public Class SplitGroupActionEventArgs
  Inherits SplitActionEventArgsBase

  Public GroupId As Integer
  Public ForceMediaId As Integer?
  Public ExpectedPlayDateUtc As DateTime
  Public Sub New()

  End Sub
  ''' <summary>
  ''' ForceMediaId is left Nothing here and in the parameterless constructor, so callers must set it
  ''' afterwards.
  ''' </summary>
  Public Sub New(stationId As Integer, actionType As ActionTypeEnum, groupId As Integer, reference As Integer, expectedPlayDateUtc As DateTime)
    MyBase.New(stationId, actionType, reference)
    Me.GroupId = groupId
    Me.ExpectedPlayDateUtc = expectedPlayDateUtc
  End Sub
	''' <summary>
	''' Only GroupId is added to the base text; ExpectedPlayDateUtc and ForceMediaId do not appear.
	''' </summary>
	Public Overrides Function ToString() As String
    Return String.Format(My.Resources.PlayoutStringResources.ValueGroupId1Text, MyBase.ToString, GroupId)
  End Function
End Class

End Namespace
