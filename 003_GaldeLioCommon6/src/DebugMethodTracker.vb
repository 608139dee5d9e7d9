Imports System.Runtime.CompilerServices

''' <summary>
''' Marks a method's entry in the debug log when it is made and its exit when it is disposed, so a
''' Using block brackets the method's own messages.
''' </summary>
Public Class DebugMethodTracker
    Implements IDisposable

    Private ReadOnly _MemberName As String
    Private ReadOnly _SourceFilePath As String
    Private _Disposed As Boolean

    Public Sub New(<CallerMemberName> Optional memberName As String = Nothing,
                   <CallerFilePath> Optional sourceFilePath As String = Nothing)
        _MemberName = memberName
        _SourceFilePath = sourceFilePath
        ___BRDebug.EnterMethod2(DebugMode.User, "", memberName, sourceFilePath)
    End Sub

    ''' <summary>
    ''' Appends a message within the tracked method.
    ''' </summary>
    Public Sub DebugInfo(message As String)
        ___BRDebug.Append(message, DebugMode.User)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Disposed Then
            _Disposed = True
            ___BRDebug.ExitMethod2(DebugMode.User, "", _MemberName, _SourceFilePath)
        End If
    End Sub
End Class
