' Makes sure a folder exists, creating it when it is missing, and reports the outcome as a Boolean
' instead of throwing. Each exit point traces its reason through ___BRDebug.ExitMethod, and caught
' exceptions go to ReportError with the caller's silentMode.
Imports GaldeLio.MyriadRemote6.Core
Imports GaldeLio.Common.Logging.Helpers

Namespace Global.GaldeLio
Public Class SharedMethods


#Region "Methods"

#Region "File/Directory"

    ''' <summary>
    ''' Returns True if the folder already existed or was just created, and False for an empty path
    ''' or any caught exception.
    ''' </summary>
    Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
        Dim whereAmI As String = $"Directory='{directory}',SilentMode={silentMode.ToString()}"
        ___BRDebug.EnterMethod(whereAmI)

        ' Only one trailing backslash is stripped, so "C:\Temp\" becomes "C:\Temp", while a lone
        ' "\" becomes "" and the call returns False.
        If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)

        If directory = "" Then
            whereAmI = "No Directory specified (post removal of any trailing \)"
            ___BRDebug.ExitMethod(whereAmI)
            Return False
        End If

        Try
            ' An exception during the existence check ends the call with False, and no creation is
            ' attempted.
            If System.IO.Directory.Exists(directory) = True Then
                whereAmI = "Directory already exists"
                ___BRDebug.ExitMethod(whereAmI)
                Return True
            End If
        Catch ex As Exception
            ___BRDebug.ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ___BRDebug.ExitMethod()
            Return False
        End Try

        Try
            whereAmI = "Need to create folder"
            ___BRDebug.Append(whereAmI)
            ' The method only reaches this point when the folder is absent.
            Dim createdDir As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(directory)
            If createdDir Is Nothing Then
                whereAmI = "Really not sure what happened then, somehow a nothing was returned from CreateDirectory"
                ___BRDebug.ExitMethod(whereAmI)
                Return False
            End If
            whereAmI = "Success"
            ___BRDebug.ExitMethod(whereAmI)
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode, False)
            ___BRDebug.ExitMethod()
            Return False
        End Try

    End Function

#End Region

#End Region


End Class
End Namespace
