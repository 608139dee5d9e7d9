' Holds the data for a split action aimed at a break. It adds the break's UTC time to the base
' fields and appends it to the base text.
Namespace Splits

Public Class SplitBreakActionEventArgs
	Inherits SplitActionEventArgsBase

  Public BreakDateUtc As DateTime
  Public Sub New()

  End Sub
  Public Sub New(stationId As Integer, actionType As SplitActionEventArgsBase.ActionTypeEnum, breakDateUtc As DateTime, reference As Integer)
    ' The base receives 0 for the reference, which the next lines overwrite, so the result matches
    ' passing the reference directly.
    MyBase.New(stationId, actionType, 0)
    Me.BreakDateUtc = breakDateUtc
    Me.Reference = reference
  End Sub
	Public Overrides Function ToString() As String
    Return String.Format(My.Resources.PlayoutStringResources.ValueBreakDateUtc1Reference2Text, MyBase.ToString, BreakDateUtc, Reference)
  End Function
End Class

End Namespace
