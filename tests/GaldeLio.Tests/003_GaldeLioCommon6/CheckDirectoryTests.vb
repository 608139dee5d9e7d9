Imports System.IO
Imports GaldeLio.Common6
Imports Xunit

Public Class CheckDirectoryTests

    <Fact>
    Public Sub MissingFolderIsReportedNotCreated()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "GaldeLioCheckDirectory", Guid.NewGuid().ToString("N"))
        Assert.Equal(___BRGeneral.CheckDirectoryResultsEnum.ValidButMissing, ___BRGeneral.CheckDirectoryIsValid(folder, True))
        Assert.False(Directory.Exists(folder))

        Directory.CreateDirectory(folder)
        Try
            Assert.Equal(___BRGeneral.CheckDirectoryResultsEnum.Success, ___BRGeneral.CheckDirectoryIsValid(folder, True, True))
        Finally
            Directory.Delete(folder)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyAndRelativePathsAreTold()
        Assert.Equal(___BRGeneral.CheckDirectoryResultsEnum.IsEmpty, ___BRGeneral.CheckDirectoryIsValid("  ", True, True))
        Assert.Equal(___BRGeneral.CheckDirectoryResultsEnum.InvalidPath, ___BRGeneral.CheckDirectoryIsValid("", True))
        Assert.Equal(___BRGeneral.CheckDirectoryResultsEnum.InvalidPath, ___BRGeneral.CheckDirectoryIsValid("relative" & Path.DirectorySeparatorChar & "folder", True, True))
    End Sub

End Class
