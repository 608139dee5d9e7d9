' Caption-only filter entry that passes construction straight to FilterItemBase.
Imports GaldeLio.MyriadDatabaseCore6

Public Class MediaFilterScript
    Inherits FilterItemBase


    Public Sub New()
    End Sub

    Public Sub New(caption As String)
        MyBase.New(caption)
    End Sub
End Class
