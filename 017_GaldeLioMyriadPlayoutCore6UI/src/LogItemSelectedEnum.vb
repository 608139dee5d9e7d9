''' <summary>
''' Selection state of a log item: none, selected, or cut.
''' </summary>
Public Enum LogItemSelectedEnum
  None = 0
  Selected = 1
  Cut = 2
End Enum
