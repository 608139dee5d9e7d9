''' <summary>
''' Chooses whether an item's history is dated from now or from its scheduled log position.
''' </summary>
Public Enum MediaItemInfoHistoryDateTypeEnum
  CurrentTime
  ScheduledLogPosition
End Enum
