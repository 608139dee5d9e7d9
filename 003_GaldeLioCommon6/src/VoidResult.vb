''' <summary>
''' A ResultBase with no payload, holding only a fail message and exception. The constructors
''' forward to ResultBase, and ToString gives the fail message, else the exception message, else an
''' empty string.
''' </summary>
Public Class VoidResult
    Inherits ResultBase

    Public Sub New()
    End Sub

    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
    End Sub

    Public Sub New(failMessage As String)
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(ex As Exception)
        MyBase.New(ex)
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function
End Class
