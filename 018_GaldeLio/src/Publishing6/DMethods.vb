Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6

Namespace Publishing6
''' <summary>
''' The debug log of one method call. EnterMethod writes its ENTER line; the first ExitMethod or
''' PopulateResult writes the matching EXIT line and later ones write nothing, so a Finally may
''' close the method again after an early exit.
''' </summary>
Friend Class DMethods
    Private _memberName As String
    Private _sourceFilePath As String
    Private _entered As Boolean

    Public Sub EnterMethod(Optional appendMessage As String = "",
                           <CallerMemberName> Optional memberName As String = Nothing,
                           <CallerFilePath> Optional sourceFilePath As String = Nothing)
        _memberName = memberName
        _sourceFilePath = sourceFilePath
        _entered = True
        ___BRDebug.EnterMethod2(DebugMode.User, appendMessage, memberName, sourceFilePath)
    End Sub

    Public Sub ExitMethod(Optional appendMessage As String = "")
        If Not _entered Then Exit Sub
        _entered = False
        ___BRDebug.ExitMethod2(DebugMode.User, appendMessage, _memberName, _sourceFilePath)
    End Sub

    ''' <summary>
    ''' Exits the method with the result's message and hands the result back.
    ''' </summary>
    Public Function PopulateResult(Of T As ResultBase)(result As T) As T
        ExitMethod(result.FailOrExceptionMessage)
        Return result
    End Function

    Public Sub AppendException(ex As Exception)
        ___BRDebug.AppendException2(ex)
    End Sub
End Class
End Namespace
