Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports Xunit

Namespace MyriadSchedule6

    ''' <summary>
    ''' Schedule's start, through the calls of Application_Startup that run here: without
    ''' /AzureStation= it has no cloud station and goes on from the local settings, and it ends at
    ''' the licence check, which refuses.
    ''' </summary>
    Public Class StartTests

        <Fact>
        Public Async Function WithoutAzureStationTheStartGoesOnToTheLicenceCheckWhichRefuses() As Task
            Dim stationKey = ModGeneral.GetStringSection2("GaldeLio.MyriadSchedule6.exe /Profile=Profile1 /silent", "/AzureStation", "=", False, " ", True)
            Assert.True(AzureStorage.SetStationKey(stationKey))
            Assert.Equal("", AzureStorage.StationSetKey)

            Dim stationSettings = Await AzureStorage.ReadStationSecretAsync("PlayoutSettings")
            Dim sharedSettings = Await AzureStorage.ReadSecretAsync("PlayoutSettings")
            Assert.True(String.IsNullOrWhiteSpace(stationSettings?.Result) AndAlso String.IsNullOrWhiteSpace(sharedSettings?.Result))

            Using startupLicenseManager As New LicenseManager(StationEnablerCodeManager.LIDETAILS, "MyriadPlayout5", True, True)
                Assert.False(Await startupLicenseManager.GetValidLicenseAsync(Global.GaldeLio.MyriadSchedule6.Application.LICENSE_PRODUCTID, "GaldeLio.MyriadSchedule6", False, True))
                Assert.False(startupLicenseManager.HasAuthenticatedLicense)
                Assert.False(startupLicenseManager.IsEvaluationLicense)
                Assert.True(String.IsNullOrEmpty(startupLicenseManager.FeaturesCode))
            End Using
        End Function

    End Class

End Namespace
