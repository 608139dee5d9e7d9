Option Explicit On
Option Strict On
Option Infer On


Namespace FutureMoves
''' <summary>
''' Values are implicit (Pending 0, Completed 1), so reordering the members swaps their numbers.
''' </summary>
Public Enum FutureMoveStatusEnum
    Pending
    Completed
    ' A move that is set and waiting to run.
    Current = Pending
End Enum

End Namespace
