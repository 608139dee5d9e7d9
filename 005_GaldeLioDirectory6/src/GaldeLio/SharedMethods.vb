' Ensures a directory exists, creating it when needed, and reports the outcome as a Boolean
' instead of throwing. Every return is preceded by an ExitMethod call that pairs with the
' EnterMethod at the start. File-system exceptions go through ReportError along with silentMode.
Imports GaldeLio.Directory6
Imports System.IO
Imports GaldeLio.Common

Namespace Global.GaldeLio
Public Class SharedMethods

    Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
        Dim methodText As String = String.Format("Directory='{0}',SilentMode={1}", directory, silentMode.ToString)

        EnterMethod(methodText)

        ' Trim off any trailing "\"
        If directory.EndsWith("\") Then
            ' Only one trailing backslash is removed; for example "C:\Temp\" becomes "C:\Temp",
            ' and a lone "\" becomes empty.
            directory = directory.Substring(0, directory.Length - 1)
        End If
        ' An empty path after trimming is rejected without touching the file system.
        If directory = "" Then
            methodText = "No Directory specified (post removal of any trailing \)"
            ExitMethod(methodText)
            Return False
        End If

        ' If the directory already exists - no need to do anything
        Try
            If System.IO.Directory.Exists(directory) Then
                methodText = "Directory already exists"
                ExitMethod(methodText)
                ' An existing directory counts as success, so calling again for the same path
                ' still returns True.
                Return True
            End If
        Catch ex As Exception
            ' Exceptions from the existence check are reported and turned into a False result
            ' rather than rethrown.
            ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ExitMethod()
            Return False
        End Try

        ' OK, so the directory doesn't exists... 
        Try
            methodText = "Need to create folder"
            Append(methodText, DebugMode.FullDebugging, DebugIndent.None)
            ' Directory.CreateDirectory also creates any missing parent directories along the
            ' path.
            Dim newDir As DirectoryInfo = System.IO.Directory.CreateDirectory(directory)
            If newDir Is Nothing Then
                methodText = "Really not sure what happened then, somehow a nothing was returned from CreateDirectory"
                ExitMethod(methodText)
                Return False
            End If

            ' And we are done... return success
            methodText = "Success"
            ExitMethod(methodText)
            Return True
        Catch ex As Exception
            ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ExitMethod()
            Return False
        End Try

    End Function
End Class
End Namespace
