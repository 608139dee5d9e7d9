Namespace Songfacts
''' <summary>
''' Unknown = 0 is what an unset value holds.
''' </summary>
Public Enum FactsTypeEnum
    Unknown = 0
    Songfacts = 1
    Artistfacts = 2
    ' No facts type chosen: the engine's own type is used.
    Unassigned = Unknown
End Enum
End Namespace
