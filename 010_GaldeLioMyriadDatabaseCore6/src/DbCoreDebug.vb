Imports System.Runtime.CompilerServices

' The tracing names the data layer's files call (Debug, _BRDebug, DebugOnly, BRDebug2, BrTrace,
' BrReport, the DEBUG_MODE and Debug5 levels and the DebugMode extensions). Each hands on to
' ___BRDebug, which writes the trace and reports errors.

''' <summary>
''' ___BRDebug under the name the files call; WriteLine and Assert go to the framework's Debug.
''' </summary>
Friend NotInheritable Class Debug
    Inherits ___BRDebug

    <Conditional("DEBUG")>
    Public Shared Sub WriteLine(message As String)
        System.Diagnostics.Debug.WriteLine(message)
    End Sub

    <Conditional("DEBUG")>
    Public Shared Sub Assert(condition As Boolean)
        System.Diagnostics.Debug.Assert(condition)
    End Sub

    ''' <summary>
    ''' The enter line of the calling method, its message formatted with the arguments.
    ''' </summary>
    Public Overloads Shared Sub EnterMethod(message As String, ParamArray args() As Object)
        ___BRDebug.EnterMethod(DebugMode.Database, If(args Is Nothing OrElse args.Length = 0, message, String.Format(message, args)))
    End Sub

End Class

''' <summary>
''' ___BRDebug under the name the scheduler and storage files call; Context brackets a block
''' of trace lines between an enter and an exit line.
''' </summary>
Friend NotInheritable Class _BRDebug
    Inherits ___BRDebug

    Public Shared Function Context(<CallerMemberName> Optional memberName As String = Nothing,
                                   <CallerFilePath> Optional sourceFilePath As String = Nothing) As IDisposable
        Return New DebugTraceScope(DebugMode.EntryExit, "", memberName, sourceFilePath)
    End Function

End Class

''' <summary>
''' Enter and Leave trace a method at the verbose level.
''' </summary>
Friend NotInheritable Class BRDebug2

    Public Shared Sub Enter(Optional message As String = "",
                            <CallerMemberName> Optional memberName As String = Nothing,
                            <CallerFilePath> Optional sourceFilePath As String = Nothing)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, message, memberName, sourceFilePath)
    End Sub

    Public Shared Sub Leave(Optional message As String = "",
                            <CallerMemberName> Optional memberName As String = Nothing,
                            <CallerFilePath> Optional sourceFilePath As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.Verbose, message, memberName, sourceFilePath)
    End Sub

    Public Shared Sub Append(message As String)
        ___BRDebug.Append(message, DebugMode.Verbose)
    End Sub

    Public Shared Sub Append(ex As Exception)
        ___BRDebug.AppendException2(ex)
    End Sub

End Class

''' <summary>
''' Tracing that the read paths wrap in Using: EnterMethod and ExitMethod write their line and
''' give back a scope whose disposal writes nothing more.
''' </summary>
Friend NotInheritable Class DebugOnly

    Public Shared Function EnterMethod(mode As DebugMode, Optional message As String = "",
                                       <CallerMemberName> Optional memberName As String = Nothing,
                                       <CallerFilePath> Optional sourceFilePath As String = Nothing) As IDisposable
        ___BRDebug.EnterMethod2(mode, message, memberName, sourceFilePath)
        Return New DebugTraceScope()
    End Function

    Public Shared Function ExitMethod(mode As DebugMode, Optional message As String = "",
                                      <CallerMemberName> Optional memberName As String = Nothing,
                                      <CallerFilePath> Optional sourceFilePath As String = Nothing) As IDisposable
        ___BRDebug.ExitMethod2(mode, message, memberName, sourceFilePath)
        Return New DebugTraceScope()
    End Function

    Public Shared Sub Append(message As String)
        ___BRDebug.Append(message, DebugMode.UltraVerbose)
    End Sub

    Public Shared Function ReportError(prompt As String, ex As Exception, silentMode As Boolean, Optional reportToMetrics As Boolean = False) As String
        Return ___BRDebug.ReportError(prompt, ex, silentMode, reportToMetrics)
    End Function

End Class

''' <summary>
''' Enter line of the calling method of a task (with the task's type and a caller's number) when
''' made, its exit line when disposed.
''' </summary>
Friend NotInheritable Class MethodLogger
    Implements IDisposable

    Private ReadOnly _Scope As DebugTraceScope

    Public Sub New(owner As Object, Optional id As Integer = 0,
                   <CallerMemberName> Optional memberName As String = Nothing,
                   <CallerFilePath> Optional sourceFilePath As String = Nothing)
        _Scope = New DebugTraceScope(DebugMode.EntryExit, $"{owner?.GetType.Name} {id}", memberName, sourceFilePath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Scope.Dispose()
    End Sub

End Class

''' <summary>
''' Writes the exit line of an entered block when disposed; made empty, it writes nothing.
''' </summary>
Friend NotInheritable Class DebugTraceScope
    Implements IDisposable

    Private ReadOnly _Mode As DebugMode
    Private ReadOnly _MemberName As String
    Private ReadOnly _SourceFilePath As String
    Private _Entered As Boolean

    Public Sub New()
    End Sub

    Public Sub New(mode As DebugMode, message As String, memberName As String, sourceFilePath As String)
        _Mode = mode
        _MemberName = memberName
        _SourceFilePath = sourceFilePath
        _Entered = True
        ___BRDebug.EnterMethod2(mode, message, memberName, sourceFilePath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _Entered Then
            _Entered = False
            ___BRDebug.ExitMethod2(_Mode, "", _MemberName, _SourceFilePath)
        End If
    End Sub

End Class

Friend Module DbCoreDebug

    Friend Const DEBUG_MODE As DebugMode = DebugMode.Database

    ''' <summary>
    ''' The current tracing level, under the name the files test and trace through
    ''' (DebugMode.Append(...), Append2(DebugMode, ...)); its members are the levels.
    ''' </summary>
    Friend ReadOnly Property DebugMode As Global.GaldeLio.Common6.DebugMode
        Get
            Return ___BRDebug.DebugMode
        End Get
    End Property
    Friend Const Debug5 As DebugMode = DebugMode.D5

    ''' <summary>
    ''' True while tracing is on at any level.
    ''' </summary>
    Friend ReadOnly Property isDebug As Boolean
        Get
            Return ___BRDebug.DebugMode <> DebugMode.Off
        End Get
    End Property

    ''' <summary>
    ''' A trace line at the given event's weight: errors and critical events at the error level,
    ''' the rest at the verbose level.
    ''' </summary>
    Friend Sub Debug(eventType As TraceEventType, message As String)
        ___BRDebug.Append(message, If(eventType <= TraceEventType.Error, DebugMode.Error, DebugMode.Verbose))
    End Sub

    ''' <summary>
    ''' A verbose trace line, formatted with its arguments when there are any.
    ''' </summary>
    Friend Sub Debug(message As String, ParamArray args() As Object)
        ___BRDebug.Append(If(args Is Nothing OrElse args.Length = 0, message, String.Format(message, args)), DebugMode.Verbose)
    End Sub

    ''' <summary>
    ''' The enter (entering True) or exit line of the named method, written only when enabled.
    ''' </summary>
    Friend Sub Debug(enabled As Boolean, entering As Boolean, methodName As String, Optional message As String = "")
        If Not enabled Then Return
        If entering Then
            ___BRDebug.EnterMethod2(DebugMode.Verbose, message, methodName)
        Else
            ___BRDebug.ExitMethod2(DebugMode.Verbose, message, methodName)
        End If
    End Sub

    Friend Sub Dbg(message As String)
        ___BRDebug.Append(message, DebugMode.Verbose)
    End Sub

    ''' <summary>
    ''' A trace line naming a value.
    ''' </summary>
    Friend Sub Dbg(label As String, value As Object)
        ___BRDebug.Append($"{label}: {value}", DebugMode.Verbose)
    End Sub

    ''' <summary>
    ''' A trace line at the given level.
    ''' </summary>
    Friend Sub Trace(message As String, mode As DebugMode)
        ___BRDebug.Append(message, mode)
    End Sub

    ''' <summary>
    ''' The exit line of the calling method, at the verbose level its entry line was written at.
    ''' </summary>
    Friend Sub EndMethod(<CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.Verbose, "", memberName)
    End Sub

    Friend Sub BrErrorDebug(message As String)
        ___BRDebug.Append(message, DebugMode.Error)
    End Sub

    ''' <summary>
    ''' The level the media library's housekeeping traces at.
    ''' </summary>
    Friend Const _DebugMode As DebugMode = DebugMode.Database

    ''' <summary>
    ''' The last trace text a read path built; kept for the debugger to show.
    ''' </summary>
    Friend __DebugText As String

    ''' <summary>
    ''' Levels named by area; each is the DebugMode level it traces at.
    ''' </summary>
    Friend Enum DebugModes
        DataAccess = DebugMode.Database
    End Enum

    ''' <summary>
    ''' Levels named by what a trace line shows; each is the DebugMode level it traces at.
    ''' </summary>
    Friend Enum DebugIDs
        DBG1_Parameter = DebugMode.Detail
    End Enum

    Friend Sub BrTrace(message As String)
        ___BRDebug.Append(message, DebugMode.Verbose)
    End Sub

    Friend Sub BrAppend(message As String)
        ___BRDebug.Append(message, DebugMode.Verbose)
    End Sub

    Friend Sub BrAppendException(ex As Exception)
        ___BRDebug.AppendException2(ex)
    End Sub

    ''' <summary>
    ''' A trace line naming the calling method, marking that it ran.
    ''' </summary>
    Friend Sub BrTraceNotice(<CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.Append(memberName, DebugMode.Verbose)
    End Sub

    Friend Function BrReport(prompt As String, ex As Exception, silentMode As Boolean) As String
        Return ___BRDebug.ReportError(prompt, ex, silentMode)
    End Function

    Friend Function BrReport(prompt As String, description As String, silentMode As Boolean) As String
        Return ___BRDebug.ReportError(prompt, description, silentMode)
    End Function

End Module

Namespace Tracing

    ''' <summary>
    ''' Extensions on a level: Method.EnterMethod2(...), Method.ExitMethod2(...), DebugMode.Maximum.Append(...).
    ''' A namespace of their own, so unqualified calls still reach ___BRDebug.
    ''' </summary>
    Friend Module DebugModeExtensions

    <Extension>
    Friend Sub EnterMethod2(mode As DebugMode, Optional message As String = "",
                            <CallerMemberName> Optional memberName As String = Nothing,
                            <CallerFilePath> Optional sourceFilePath As String = Nothing,
                            <CallerLineNumber> Optional sourceLineNumber As Integer = 0)
        ___BRDebug.EnterMethod2(mode, message, memberName, sourceFilePath, sourceLineNumber)
    End Sub

    <Extension>
    Friend Function ExitMethod2(mode As DebugMode, Optional message As String = "",
                                <CallerMemberName> Optional memberName As String = Nothing,
                                <CallerFilePath> Optional sourceFilePath As String = Nothing,
                                <CallerLineNumber> Optional sourceLineNumber As Integer = 0) As String
        Return ___BRDebug.ExitMethod2(mode, message, memberName, sourceFilePath, sourceLineNumber)
    End Function

    <Extension>
    Friend Sub EnterMethod(mode As DebugMode, message As String, ParamArray args() As Object)
        ___BRDebug.EnterMethod(mode, If(args Is Nothing OrElse args.Length = 0, message, String.Format(message, args)))
    End Sub

    ''' <summary>
    ''' Enter and exit lines of a method named by the caller, at an area's level.
    ''' </summary>
    Friend Sub EnterMethod(methodName As String, message As String, mode As DbCoreDebug.DebugModes)
        ___BRDebug.EnterMethod2(CType(mode, DebugMode), message, methodName)
    End Sub

    Friend Sub ExitMethod(methodName As String, message As String, mode As DbCoreDebug.DebugModes)
        ___BRDebug.ExitMethod2(CType(mode, DebugMode), message, methodName)
    End Sub

    Friend Sub ExitMethod(methodName As String, mode As DbCoreDebug.DebugModes)
        ___BRDebug.ExitMethod2(CType(mode, DebugMode), "", methodName)
    End Sub

    ''' <summary>
    ''' Enter, exit and trace lines of the media library's writers, which name the depth of their
    ''' detail as a number; each is traced at the database level.
    ''' </summary>
    Friend Sub EnterMethod(indent As Integer, Optional message As String = "", Optional methodName As String = Nothing)
        ___BRDebug.EnterMethod2(DebugMode.Database, message, methodName)
    End Sub

    Friend Sub ExitMethod(indent As Integer, Optional message As String = "", <CallerMemberName> Optional methodName As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.Database, message, methodName)
    End Sub

    Friend Sub AppendDebugLine(message As String, indent As Integer)
        ___BRDebug.Append(message, DebugMode.Database)
    End Sub

    ''' <summary>
    ''' Enter, exit and trace lines of the calling method at the verbose level, under the names
    ''' the station, news and notification code calls.
    ''' </summary>
    Friend Sub DebugEnter(Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, message, memberName)
    End Sub

    Friend Sub DebugExit(Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.Verbose, message, memberName)
    End Sub

    Friend Sub DebugMethodEntry(mode As DebugMode, Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.EnterMethod2(mode, message, memberName)
    End Sub

    Friend Sub DebugMethodExit(Optional message As String = "", <CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.Verbose, message, memberName)
    End Sub

    Friend Sub DebugAppend(message As String)
        ___BRDebug.Append(message, DebugMode.Verbose)
    End Sub

    <Extension>
    Friend Sub EnterMethod(mode As DebugMode)
        ___BRDebug.EnterMethod(mode)
    End Sub

    <Extension>
    Friend Sub ExitMethod(mode As DebugMode, Optional message As String = "")
        ___BRDebug.ExitMethod(mode, message)
    End Sub

    <Extension>
    Friend Sub Append(mode As DebugMode, message As String)
        ___BRDebug.Append(message, mode)
    End Sub

    <Extension>
    Friend Sub AppendException(mode As DebugMode, ex As Exception)
        ___BRDebug.AppendException2(ex)
    End Sub

    <Extension>
    Friend Function ReportError(mode As DebugMode, prompt As String, ex As Exception, silentMode As Boolean, Optional reportToMetrics As Boolean = False) As String
        Return ___BRDebug.ReportError(prompt, ex, silentMode, reportToMetrics)
    End Function

    End Module

End Namespace
