''' <summary>
''' Computes a SHA-256 hash of a file's full contents and returns it as 64 lowercase hex characters
''' with no separators. Any failure, such as an unreadable path, is logged and rethrown, and entry
''' and exit are traced.
''' </summary>
Public Class FileChecksum

    Public Shared Function Create(filePath As String) As String
        ___BRDebug.EnterMethod2(DebugMode.Standard, "", "Create", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\Utils\FileChecksum.vb", 15)
        Dim result As String = String.Empty

        Try
            Using sha256 As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                ' create hash from the file data
                Using fileStream As IO.FileStream = IO.File.OpenRead(filePath)
                    fileStream.Position = 0

                    ' hash the file contents
                    result = BitConverter.ToString(sha256.ComputeHash(fileStream)).Replace("-", String.Empty).ToLowerInvariant
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Standard, "", "Create", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadRESCore6\Utils\FileChecksum.vb", 32)
        End Try

        Return result
    End Function


End Class
