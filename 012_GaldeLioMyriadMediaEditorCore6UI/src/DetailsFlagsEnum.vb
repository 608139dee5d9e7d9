''' <summary>
''' How Smooth Edit clears, opens or shows an item's details: each flag is a bit, so callers
''' combine them and test them with And.
''' </summary>
<Flags>
Public Enum DetailsFlagsEnum
    None = 0
    ''' <summary>Skip the question about saving pending edits.</summary>
    NoPrompt = 1
    ''' <summary>The details are shown for the cover editor.</summary>
    CoverEditor = 2
    ''' <summary>The details are those of a new item.</summary>
    [New] = 4
End Enum
