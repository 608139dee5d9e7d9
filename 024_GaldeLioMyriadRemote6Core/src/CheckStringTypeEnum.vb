''' <summary>
''' Kinds of character content a string can be checked against, numbered from one.
''' </summary>
Public Enum CheckStringTypeEnum
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5
End Enum
