''' <summary>
''' Exception whose constructors pass either itself or the wrapped exception to
''' ___BRDebug.AppendException2.
''' </summary>
Public Class RemoteException
    Inherits Exception

    Public Sub New()
        MyBase.New()
        ___BRDebug.AppendException2(Me)
    End Sub
    Public Sub New(ex As Exception)
        MyBase.New(ex.Message, ex)
        ___BRDebug.AppendException2(ex)
    End Sub
End Class
