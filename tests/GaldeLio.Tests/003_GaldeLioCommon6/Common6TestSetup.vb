Imports System.IO
Imports GaldeLio.Common6

''' <summary>
''' As the programs do at startup, sets the debug log up before the classes that log are used,
''' with its files in the temporary folder.
''' </summary>
Friend Module Common6TestSetup
    Friend Sub InitDebugForTests()
        ___BRDebug.InitDebug(New DebugConfig("", Nothing, Nothing, Path.Combine(Path.GetTempPath(), "GaldeLioTestsDebug")), False)
    End Sub
End Module
