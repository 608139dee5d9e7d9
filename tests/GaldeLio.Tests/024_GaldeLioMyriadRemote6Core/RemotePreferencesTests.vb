Imports System.IO
Imports GaldeLio.MyriadRemote6.Core
Imports Xunit

Public Class RemotePreferencesTests
    Implements IDisposable

    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "RemotePreferencesTests_" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_Folder) Then Directory.Delete(_Folder, True)
    End Sub

    <Fact>
    Public Sub Preferences_FlushedToFile_LoadBackIgnoringKeyCase()
        Dim fileName As String = Path.Combine(_Folder, "sub", "prefs.json")
        Dim prefs As RemotePreferences = RemotePreferences.LoadFromFile(fileName).Result
        Assert.True(prefs.SetPreferenceString("Station", "Radio One").Result)
        Assert.True(prefs.SetPreferenceNumber("Volume", 0.75).Result)

        ' The write waits five seconds after the last change; Flush writes at once.
        Assert.False(File.Exists(fileName))
        Assert.True(prefs.Flush().Result)
        Assert.True(File.Exists(fileName))

        Dim loaded As RemotePreferences = RemotePreferences.LoadFromFile(fileName).Result
        Assert.Equal(fileName, loaded.FileName)
        Assert.Equal("Radio One", loaded.GetPreferenceString("STATION").Result)
        Assert.Equal(0.75, loaded.GetPreferenceNumber("volume", 1).Result)
    End Sub

    <Fact>
    Public Sub MissingValuesAndEmptyKeys_GiveTheDefault()
        Dim prefs As New RemotePreferences(Path.Combine(_Folder, "p.json"))
        prefs.SetPreferenceString("Name", Nothing)

        Assert.Equal("", prefs.GetPreferenceString("Name", "dflt").Result)
        Assert.Equal("dflt", prefs.GetPreferenceString("Other", "dflt").Result)
        Assert.Equal(3.5, prefs.GetPreferenceNumber("Other", 3.5).Result)

        Dim emptyKey = prefs.GetPreferenceString("", "dflt")
        Assert.Equal("dflt", emptyKey.Result)
        Assert.False(String.IsNullOrEmpty(emptyKey.FailMessage))
        Dim setEmpty = prefs.SetPreferenceNumber(Nothing, 1)
        Assert.False(setEmpty.Result)
        Assert.False(String.IsNullOrEmpty(setEmpty.FailMessage))
    End Sub

    <Fact>
    Public Sub Delete_ReportsWhetherTheKeyWasThere()
        Dim prefs As New RemotePreferences(Path.Combine(_Folder, "p.json"))
        prefs.SetPreferenceNumber("Gain", 2)

        Assert.True(prefs.DeletePreferenceNumber("GAIN").Result)
        Assert.False(prefs.DeletePreferenceNumber("Gain").Result)
        Assert.False(prefs.DeletePreferenceString("Missing").Result)
    End Sub

    <Fact>
    Public Sub Flush_WithNothingPendingOrNoFileName()
        Dim fileName As String = Path.Combine(_Folder, "p.json")
        Dim prefs As New RemotePreferences(fileName)
        Assert.True(prefs.Flush().Result)
        Assert.False(File.Exists(fileName))

        Dim unnamed As New RemotePreferences()
        unnamed.SetPreferenceString("A", "B")
        Assert.False(unnamed.Flush().Result)
    End Sub

    <Fact>
    Public Sub LoadFromFile_BlankFileGivesEmptyPreferences()
        Directory.CreateDirectory(_Folder)
        Dim blank As String = Path.Combine(_Folder, "blank.json")
        File.WriteAllText(blank, "   ")
        Dim fromBlank = RemotePreferences.LoadFromFile(blank)
        Assert.Empty(fromBlank.Result.PreferenceStrings)
        Assert.Equal(blank, fromBlank.Result.FileName)
    End Sub

End Class
