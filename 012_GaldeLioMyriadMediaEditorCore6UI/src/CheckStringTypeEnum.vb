' Names the kinds of character check a string can be tested against, numbered from one.
Imports Microsoft.VisualBasic
Imports System

Public Enum CheckStringTypeEnum
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5
End Enum
