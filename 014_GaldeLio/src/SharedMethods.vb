''' <summary>
''' Makes sure a directory exists, creating it when needed, and returns True when it exists or was
''' created. A single trailing backslash is stripped first, and an empty path returns False at once.
''' The existence check and the creation are each wrapped in their own Try. A failure in either is
''' passed to ___BRDebug.ReportError along with silentMode, and the method then returns False. Every
''' return path pairs the opening ___BRDebug.EnterMethod with an ExitMethod, so the debug trace
''' stays balanced. An existing directory returns True without anything being created.
''' </summary>
Public Class SharedMethods
    Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
        Dim methodDebugString As String = String.Format("Directory='{0}',SilentMode={1}", directory, silentMode.ToString)
        ___BRDebug.EnterMethod(methodDebugString)
        If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)
        If directory = "" Then
            methodDebugString = "No Directory specified (post removal of any trailing \)"
            ___BRDebug.ExitMethod(methodDebugString)
            Return False
        End If
        Try
            If System.IO.Directory.Exists(directory) Then
                methodDebugString = "Directory already exists"
                ___BRDebug.ExitMethod(methodDebugString)
                Return True
            End If
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode)
            ___BRDebug.ExitMethod()
            Return False
        End Try
        Try
            methodDebugString = "Need to create folder"
            ___BRDebug.Append(methodDebugString, DebugMode.Verbose, DebugIndent.None)
            If System.IO.Directory.CreateDirectory(directory) Is Nothing Then
                methodDebugString = "Really not sure what happened then, somehow a nothing was returned from CreateDirectory"
                ___BRDebug.ExitMethod(methodDebugString)
                Return False
            End If
            methodDebugString = "Success"
            ___BRDebug.ExitMethod(methodDebugString)
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode)
            ___BRDebug.ExitMethod()
            Return False
        End Try
    End Function
End Class
