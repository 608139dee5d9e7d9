''' <summary>
''' Kinds of character check a string can be tested against, numbered from 1.
''' </summary>
Public Enum CheckStringTypeEnum
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5

End Enum
