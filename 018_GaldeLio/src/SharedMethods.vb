' Ensures a directory exists and returns True if it was already there or was created. It returns
' False for an empty path or when the check or the creation throws. Each exit is traced through
' the debug system, and errors are reported quietly when silentMode is set.
Imports System.IO

Public Class SharedMethods

	Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
		___BRDebug.EnterMethod($"Directory='{directory}',SilentMode={silentMode.ToString}")

		' Only one trailing backslash is removed, so "C:\Temp\" becomes "C:\Temp". A lone "\"
		' becomes "" and is rejected below.
		If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)	'remove any trailing \

		If directory = "" Then
			___BRDebug.ExitMethod("No Directory specified (post removal of any trailing \)")
			Return False
		End If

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

		Try
			___BRDebug.Append("Need to create folder", DebugMode.Info, DebugIndent.None)
			' Creation is attempted only after the existence check succeeds.
			Dim result As DirectoryInfo = (IO.Directory.CreateDirectory(directory))
			If result Is Nothing Then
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
