' Makes sure a directory exists, creating it when needed, and reports the outcome as a Boolean
' rather than throwing. The path first loses one trailing backslash. An empty result is rejected,
' and an existing folder counts as success. Any exception while checking or creating is passed to
' ___BRDebug.ReportError along with silentMode, and False is returned.
Imports GaldeLio.Common6
Imports System.IO

Namespace Global.GaldeLio
Public Class SharedMethods
    ''' <summary>
    ''' Attempts to create the directory specified and returns false if it couldn't.
    ''' </summary>
    ''' <param name="directory"></param>
    ''' <param name="silentMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
        ___BRDebug.EnterMethod($"Directory='{directory}',SilentMode={silentMode.ToString}")

        ' remove final \ if there is one
        If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)

        ' Only one trailing backslash is stripped. So "C:\Temp\" becomes "C:\Temp", and a bare "\"
        ' becomes empty and is rejected here.
        If directory = "" Then
            ___BRDebug.ExitMethod("No Directory specified (post removal of any trailing \)")
            Return False
        End If

        ' The existence check has its own Try, so a failure while probing returns False before any
        ' creation is tried.
        Try
            If IO.Directory.Exists(directory) Then
                ___BRDebug.ExitMethod("Directory already exists")
                Return True
            End If
        Catch ex As Exception
            ___BRDebug.ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ___BRDebug.ExitMethod()
            Return False
        End Try

        ' Directory.CreateDirectory also creates any missing parent folders, so a nested path
        ' needs only this one call.
        Try
            ___BRDebug.Append("Need to create folder", DebugMode.Normal, DebugIndent.None)
            Dim di As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(directory)
            If di Is Nothing Then
                ___BRDebug.ExitMethod("Really not sure what happened then, somehow a nothing was returned from CreateDirectory")
                Return False
            End If
            ___BRDebug.ExitMethod("Success")
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ___BRDebug.ExitMethod()
            Return False
        End Try
    End Function
End Class
End Namespace
