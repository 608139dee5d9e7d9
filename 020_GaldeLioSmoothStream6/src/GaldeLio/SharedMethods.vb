' Creates a folder if it does not already exist, returning True when the folder exists on exit and
' False otherwise. Existence checks and creation are wrapped in separate Try blocks, so an
' exception from either is passed to ReportError with the caller's silentMode and turned into
' False. Every return is preceded by an ExitMethod call matching the EnterMethod at the start.
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6

Namespace Global.GaldeLio

    Public Class SharedMethods

        Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean

            Dim info = $"Directory='{directory}',SilentMode={silentMode.ToString()}"
            EnterMethod(info)

            ' Only one trailing backslash is removed, so "C:\Temp\" becomes "C:\Temp" and a lone
            ' "\" becomes "", which the next check rejects.
            If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)

            If directory = "" Then
                ExitMethod("No Directory specified (post removal of any trailing \)")
                Return False
            End If

            Try

                ' An existing folder returns True without trying to create it again.
                If System.IO.Directory.Exists(directory) Then
                    ExitMethod("Directory already exists")
                    Return True
                End If

            Catch ex As Exception
                ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode)
                ExitMethod()
                Return False
            End Try

            Try

                Append("Need to create folder")
                If System.IO.Directory.CreateDirectory(directory) Is Nothing Then
                    ExitMethod("Really not sure what happened then, somehow a nothing was returned from CreateDirectory")
                    Return False
                Else
                    ExitMethod("Success")
                    Return True
                End If

            Catch ex As Exception
                ReportError($"checking to see if the folder '{directory}' exists", ex, silentMode)
                ExitMethod()
                Return False
            End Try

        End Function

    End Class

End Namespace
