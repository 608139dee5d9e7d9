' Holds two public integer constants declared in the Media namespace.
Namespace Media

    Public Class Declarations

        Public Const NUMBER_CHARACTERISTICS As Integer = 5
        Public Const MAX_CHARACTERISTIC_VALUE As Integer = 6

    End Class

End Namespace
