Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6

''' <summary>
''' Adds a per-owner prefix to debug lines and forwards them to ___BRDebug. The prefix is rebuilt
''' whenever the reference changes. Append uses the prefix and checks only DebugEnabled.
''' EnterMethod2 and ExitMethod2 also check the global DebugMode threshold and build "=&gt;" or
''' "&lt;=" lines from the caller's file and member names, without the prefix. ReportError logs
''' through Append and then returns ___BRDebug.ReportError's result.
''' </summary>
Friend Class SSDebugWriter

    Private _OwnerTypeName As String = ""
    Private _Reference As Integer
    Private _LinePrefix As String = ""

    ''' <summary>
    ''' Being private, this stops other code from creating a writer without an owner and a
    ''' reference.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Public Sub New(owner As Object, reference As Integer)

        ' A Nothing owner leaves the type name empty, so only the reference can appear in the
        ' prefix.
        If owner IsNot Nothing Then _OwnerTypeName = owner.GetType().Name
        _Reference = reference
        UpdateLinePrefix()
    End Sub

    Public Sub SetReference(value As Integer)
        _Reference = value
        UpdateLinePrefix()
    End Sub

    Private Sub UpdateLinePrefix()
        Dim lp = ""
        If _OwnerTypeName > "" Then lp &= _OwnerTypeName
        ' The Integer is converted to Boolean, so a reference of 0 drops the brackets: owner type
        ' Player with reference 5 gives "Player(5):", with 0 gives "Player:", and no owner with 0
        ' gives "".
        If _Reference Then lp &= "(" & ToInvariantString(_Reference) & ")"
        If lp > "" Then lp &= ":"
        _LinePrefix = lp
    End Sub

    Public Sub EnterMethod2(Optional ByRef mode As DebugMode = DebugMode.All, Optional appendMessage As String = "",
                <CallerMemberName> Optional memberName As String = Nothing,
                <CallerFilePath> Optional sourcefilePath As String = Nothing,
                <CallerLineNumber> Optional sourceLineNumber As Integer = Nothing)

        ' Logging happens only when the global DebugMode is at least the requested mode.
        If ___BRDebug.DebugEnabled AndAlso ___BRDebug.DebugMode >= mode Then
            Dim className As String = String.Empty
            If Not String.IsNullOrEmpty(sourcefilePath) Then
                ' The class name comes from the caller's file name, so "C:\src\Foo.vb" gives
                ' "Foo".
                className = System.IO.Path.GetFileNameWithoutExtension(sourcefilePath)
            End If
            Dim msg = "=> " & className & "." & memberName & " " & appendMessage
            ___BRDebug.Append(msg, mode, DebugIndent.Upwards)
        End If

    End Sub

    Public Sub ExitMethod2(Optional mode As DebugMode = DebugMode.All, Optional appendMessage As String = "",
                <CallerMemberName> Optional memberName As String = Nothing,
                <CallerFilePath> Optional sourcefilePath As String = Nothing,
                <CallerLineNumber> Optional sourceLineNumber As Integer = Nothing)

        If ___BRDebug.DebugEnabled AndAlso ___BRDebug.DebugMode >= mode Then
            Dim className As String = String.Empty
            If Not String.IsNullOrEmpty(sourcefilePath) Then
                className = System.IO.Path.GetFileNameWithoutExtension(sourcefilePath)
            End If
            Dim msg = "<= " & className & "." & memberName & " " & appendMessage
            ___BRDebug.Append(msg, mode, DebugIndent.Downwards)
        End If

    End Sub

    Public Sub Append(info As String)
        Dim mode = DebugMode.All
        Append(mode, info)
    End Sub

    Public Sub Append(ByRef debugMode As DebugMode, ByRef info As String)
        ' Unlike the enter and exit methods, this ignores the mode threshold.
        If ___BRDebug.DebugEnabled Then
            Dim s = _LinePrefix & info
            ___BRDebug.Append(s, debugMode)
        End If
    End Sub

    Public Function ReportError(prompt As String, Optional ex As Exception = Nothing, Optional silentMode As Boolean = False) As String
        ' The exception's message is logged and forwarded. Without an exception, an empty message
        ' is sent.
        If ex IsNot Nothing Then
            Dim mess = ex.Message
            Append($"ReportError:{prompt},Exception:{mess}")
            Return ___BRDebug.ReportError(prompt, mess, silentMode)
        Else
            Append($"ReportError:{prompt}")
            Return ___BRDebug.ReportError(prompt, "", silentMode)
        End If
    End Function

End Class
