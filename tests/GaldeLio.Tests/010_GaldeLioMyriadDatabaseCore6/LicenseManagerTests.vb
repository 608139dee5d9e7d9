Imports System.IO
Imports GaldeLio.Licensing6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The licence check stays in force: without a licence its provider validates, and with no
    ''' evaluation that passes, no licence is found and no key installs.
    ''' </summary>
    Public Class LicenseManagerTests

        ' The encoded parameters the programs pass, as they stand.
        Private Const Parameters As String = Global.GaldeLio.MyriadDatabaseCore6.Stations.StationEnablerCodeManager.LIDETAILS

        Private Class FolderLicenseManager
            Inherits LicenseManager

            Public Sub New(folder As String)
                StartupEncoded(Parameters, "TestLicense", True, folder)
            End Sub
        End Class

        <Fact>
        Public Async Function AnInstalledKeyThatDoesNotValidateIsRefused() As Task
            Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Try
                File.WriteAllText(Path.Combine(folder, "TestLicense.lic"), "ABCD-EFGH-IJKL")
                Using manager As New FolderLicenseManager(folder)
                    Assert.False(Await manager.GetValidLicenseAsync(1, "Test", False, True))
                    Assert.False(manager.HasAuthenticatedLicense)
                    Assert.False(manager.IsEvaluationLicense)
                    Assert.Equal(LicenseTypeEnum.None, manager.LicenseType)
                End Using
            Finally
                Directory.Delete(folder, True)
            End Try
        End Function

        <Fact>
        Public Sub AKeyThatDoesNotValidateIsNotInstalled()
            Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
            Try
                Using manager As New FolderLicenseManager(folder)
                    Assert.Null(manager.InstallLicenseKey("ABCD-EFGH-IJKL"))
                    Assert.False(manager.HasAuthenticatedLicense)
                End Using
                Assert.False(File.Exists(Path.Combine(folder, "TestLicense.lic")))
            Finally
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            End Try
        End Sub
    End Class
End Namespace
