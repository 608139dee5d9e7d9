Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Each user's preferences are one XML file in a folder of their own under the settings folder.
    ''' </summary>
    Public Class PreferencesTests
        Implements IDisposable

        Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath, "prefs-" & Guid.NewGuid.ToString("N"))

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(_Folder) Then Directory.Delete(_Folder, True)
        End Sub

        Private Function SaveFor(userName As String) As Preferences
            Dim prefs = Preferences.LoadUserPreferences(userName, _Folder, True)
            prefs.General.HideOSWarningMessage = True
            prefs.LogItems.LastExportPath = "exports"
            prefs.Players.CustomPreference("FaderStart", 0) = 12
            Assert.True(prefs.SavePreferences(True))
            Return prefs
        End Function

        <Fact>
        Public Sub SavedPreferencesLoadBackForTheUser()
            SaveFor("alice")
            Dim userFolder = Path.Combine(_Folder, "alice")
            Assert.Equal({"Preferences6.xml"}, Directory.GetFiles(userFolder).Select(Function(f) Path.GetFileName(f)))
            Assert.True(Preferences.UserPreferencesExists("alice", _Folder))

            Dim loaded = Preferences.LoadUserPreferences("alice", _Folder, True)

            Assert.True(loaded.General.HideOSWarningMessage)
            Assert.Equal("exports", loaded.LogItems.LastExportPath)
            Assert.Equal(12, loaded.Players.CustomPreference("FaderStart", 0))
            Assert.Equal(userFolder, loaded.BaseDirectory)
            Assert.Equal(userFolder, loaded.General.BaseDirectory)
            ' A second save replaces the file.
            loaded.LogItems.LastExportPath = "elsewhere"
            Assert.True(loaded.SavePreferences(True))
            Assert.Equal("elsewhere", Preferences.LoadUserPreferences("alice", _Folder, True).LogItems.LastExportPath)
        End Sub

        <Fact>
        Public Sub NewUserStartsFromTheTemplateFolder()
            SaveFor("alice")
            Directory.Move(Path.Combine(_Folder, "alice"), Path.Combine(_Folder, "_Template"))
            Assert.False(Preferences.UserPreferencesExists("bob", _Folder))

            Dim prefs = Preferences.LoadUserPreferences("bob", _Folder, True)

            Assert.True(prefs.General.HideOSWarningMessage)
            Assert.True(File.Exists(Path.Combine(_Folder, "bob", "Preferences6.xml")))
            Assert.Null(Preferences.LoadUserPreferences(" ", _Folder, True))
        End Sub

        <Fact>
        Public Sub VersionFiveFileIsConvertedOnFirstLoad()
            SaveFor("carol")
            Dim userFolder = Path.Combine(_Folder, "carol")
            Dim v6Text = File.ReadAllText(Path.Combine(userFolder, "Preferences6.xml"))
            File.Delete(Path.Combine(userFolder, "Preferences6.xml"))
            File.WriteAllText(Path.Combine(userFolder, "Preferences.xml"), v6Text.Replace("MyriadDatabaseCore6", "MyriadDatabaseCore5"))
            Assert.True(Preferences.UserPreferencesExists("carol", _Folder))

            Dim prefs = Preferences.LoadUserPreferences("carol", _Folder, True)

            Assert.Equal("exports", prefs.LogItems.LastExportPath)
            Assert.True(File.Exists(Path.Combine(userFolder, "Preferences6.xml")))
        End Sub

        <Fact>
        Public Sub FractionalCustomPreferenceReadsBackUnderACommaCulture()
            Dim previous = Threading.Thread.CurrentThread.CurrentCulture
            Try
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                Dim prefs As New Preferences
                prefs.Players.CustomPreference("Gain", 0.0) = 1.5

                Assert.Equal(1.5, prefs.Players.CustomPreference("Gain", 0.0))
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = previous
            End Try
        End Sub

        <Fact>
        Public Sub PreferencesWithoutAFolderAreNotSaved()
            Assert.False(New Preferences().SavePreferences(True))
        End Sub

    End Class

End Namespace
