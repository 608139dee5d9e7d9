''' <summary>
''' Carries a string Result alongside the fail message and exception data held by ResultBase.
''' Building from another ResultBase copies its exception and fail message, plus its Result when the
''' source is also a StringResult.
''' </summary>
Public Class StringResult
    Inherits ResultBase

    Public Property Result As String

    Public Sub New()
    End Sub

    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        Dim fromStringResult = TryCast(fromResult, StringResult)
        If fromStringResult IsNot Nothing Then
            Me.Result = fromStringResult.Result
        End If
    End Sub

    Public Sub New(result As String)
        Me.Result = result
    End Sub

    Public Sub New(result As String, failMessage As String)
        Me.Result = result
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(result As String, ex As Exception)
        MyBase.New(ex)
        Me.Result = result
    End Sub

    Public Overrides Function ToString() As String
        ' For example, Result "abc" with no messages gives "abc " with a trailing space.
        Return $"{If(Me.Result, "")} " & MyBase.ToString()
    End Function
End Class
