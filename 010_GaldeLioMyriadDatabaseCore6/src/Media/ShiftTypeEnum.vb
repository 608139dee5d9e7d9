' Kick (0) and Shuffle (1), each with a plural alias.
Option Explicit On
Option Strict On
Option Infer On

Namespace Media

Public Enum ShiftTypeEnum
    Kick = 0
    Shuffle = 1
    Kicks = Kick
    Shuffles = Shuffle
End Enum

End Namespace
