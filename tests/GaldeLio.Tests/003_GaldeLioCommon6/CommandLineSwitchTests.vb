Imports GaldeLio.Common6
Imports Xunit

''' <summary>
''' The programs read /Profile= and /Database= from the whole command line with GetStringSection2,
''' called as they call it.
''' </summary>
Public Class CommandLineSwitchTests

    Private Shared Function ReadSwitch(commandLine As String, switchName As String) As String
        Return ModGeneral.GetStringSection2(commandLine, switchName, "=", False, " ", True)
    End Function

    <Theory>
    <InlineData("""C:\Myriad\Config.exe"" /Profile=Studio2 /silent", "Studio2")>
    <InlineData("""C:\Myriad\Config.exe"" /silent /profile=Studio2", "Studio2")>
    <InlineData("""C:\Myriad\Config.exe"" /Profile=""Studio Two"" /silent", "Studio Two")>
    <InlineData("""C:\Myriad\Config.exe"" /silent", "")>
    <InlineData("""C:\Myriad\Config.exe"" /Database=News /Profile=P1", "P1")>
    Public Sub ProfileSwitchGivesItsValueOrEmpty(commandLine As String, expected As String)
        Assert.Equal(expected, ReadSwitch(commandLine, "/Profile"))
    End Sub

    <Fact>
    Public Sub SwitchMatchesOnlyAtItsOwnStart()
        ' "/NewsDatabase=" is not read as "/Database=".
        Assert.Equal("", ReadSwitch("capture.exe /NewsDatabase=X", "/Database"))
        Assert.Equal("Y", ReadSwitch("capture.exe /NewsDatabase=X /Database=Y", "/Database"))
    End Sub

End Class
