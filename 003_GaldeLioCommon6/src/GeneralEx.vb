Imports System.IO

''' <summary>
''' File helpers for media on local and network (DFS) shares.
''' </summary>
Public Class GeneralEx

    ''' <summary>
    ''' The space on the drive or share holding a folder.
    ''' </summary>
    Public Class DriveSpace
        Public Property FreeSpace As Long
        Public Property TotalSpace As Long
        Public Function GetUsedSpace() As Long
            Return TotalSpace - FreeSpace
        End Function
    End Class

    ''' <summary>
    ''' Deletes a file, clearing a read-only or temporary attribute first, as a share may refuse
    ''' otherwise. A missing file counts as deleted; failures are logged and give False.
    ''' </summary>
    Public Shared Function DFSDelete(filename As String) As Boolean
        If String.IsNullOrWhiteSpace(filename) Then Return True
        Try
            If Not File.Exists(filename) Then Return True
            File.SetAttributes(filename, File.GetAttributes(filename) And Not (FileAttributes.ReadOnly Or FileAttributes.Temporary))
            File.Delete(filename)
            Return True
        Catch ex As Exception
            ___BRDebug.Append($"Failed to delete '{filename}': {ex.Message}", DebugMode.Normal, DebugIndent.None)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks a file as temporary, e.g. while it is still being written.
    ''' </summary>
    Public Shared Function SetTemporaryFileAttribute(filename As String) As Boolean
        Try
            File.SetAttributes(filename, File.GetAttributes(filename) Or FileAttributes.Temporary)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the temporary mark once a file is complete.
    ''' </summary>
    Public Shared Function ClearTemporaryFileAttribute(filename As String) As Boolean
        Try
            If Not File.Exists(filename) Then Return False
            File.SetAttributes(filename, File.GetAttributes(filename) And Not FileAttributes.Temporary)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The space of the drive holding the folder, or Nothing when it can't be read.
    ''' </summary>
    Public Shared Function GetDriveSpace(folderPath As String) As DriveSpace
        Try
            Dim drive As New DriveInfo(Path.GetPathRoot(Path.GetFullPath(folderPath)))
            Return New DriveSpace With {.FreeSpace = drive.AvailableFreeSpace, .TotalSpace = drive.TotalSize}
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
