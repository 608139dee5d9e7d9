' Declares no members of its own, so it serializes and raises change notifications exactly as its
' base does.
Namespace MyriadTasks

    Public Class EmptyMyriadTaskParams
        Inherits MyriadTaskParamsBase


    End Class
End Namespace
