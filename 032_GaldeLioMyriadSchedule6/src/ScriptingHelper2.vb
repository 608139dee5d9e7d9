Imports System.IO
Imports GaldeLio.MyriadPlayoutCore6.Commands

''' <summary>
''' What scripts and command items may call, written once at startup to a file in the data folder
''' so that editors of scripts and macros can list it without a running processor: one command a
''' line, area, verb and format separated by tabs.
''' </summary>
Friend NotInheritable Class ScriptingHelper2

    ''' <summary>
    ''' Writes the cache; a failure only leaves the previous file, so it is logged and ignored.
    ''' </summary>
    Friend Shared Sub CacheScriptObjectTypes(fileName As String)
        Try
            Dim lines = From c In ProcessorBase.GetAllCommands() Order By c.Area, c.Verb Select $"{c.Area}{vbTab}{c.Verb}{vbTab}{c.Format}"
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.WriteAllLines(fileName, lines)
        Catch ex As Exception
            ___BRDebug.AppendException(ex)
        End Try
    End Sub

End Class
