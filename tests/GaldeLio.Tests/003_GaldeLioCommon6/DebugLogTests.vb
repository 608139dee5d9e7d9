Imports System.IO
Imports GaldeLio.Common6
Imports Xunit

<Collection("Common6 debug log")>
Public Class DebugLogTests

    <Fact>
    Public Sub LogKeepsLevelAndIndentOfEntries()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "GaldeLioDebugLogTests", Guid.NewGuid().ToString("N"))
        Dim part As String = "run" & Guid.NewGuid().ToString("N")
        Try
            ___BRDebug.InitDebug(New DebugConfig(part, Nothing, DebugMode.Normal, folder), True)
            Assert.True(___BRDebug.DebugEnabled)

            ___BRDebug.EnterMethod2(DebugMode.Normal, "start")
            ___BRDebug.Append("inside entry", DebugMode.Normal, DebugIndent.None)
            ___BRDebug.Append("verbose entry", DebugMode.Verbose, DebugIndent.None)
            ___BRDebug.ExitMethod2(DebugMode.Normal, "end")

            Dim logFile As String = Directory.GetFiles(folder, "*." & part & ".*.log", SearchOption.AllDirectories).Single()
            Dim lines As String() = File.ReadAllLines(logFile)
            Dim enter As String = lines.Single(Function(l) l.Contains("=> DebugLogTests.LogKeepsLevelAndIndentOfEntries start"))
            Dim inside As String = lines.Single(Function(l) l.Contains("inside entry"))
            Dim leave As String = lines.Single(Function(l) l.Contains("<= DebugLogTests.LogKeepsLevelAndIndentOfEntries end"))
            Assert.DoesNotContain(lines, Function(l) l.Contains("verbose entry"))
            ' entries inside a method are indented one level (4 spaces) more than its enter and exit
            Assert.Equal(enter.IndexOf("=>") + 4, inside.IndexOf("inside entry"))
            Assert.Equal(enter.IndexOf("=>"), leave.IndexOf("<="))
        Finally
            ___BRDebug.DebugMode = DebugMode.Off
            Try
                Directory.Delete(folder, True)
            Catch ex As Exception
            End Try
        End Try
    End Sub

End Class
