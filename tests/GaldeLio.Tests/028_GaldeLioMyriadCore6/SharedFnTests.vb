Imports GaldeLio.MyriadCore6.Connections
Imports Xunit

Public Class SharedFnTests

    <Fact>
    Public Sub PlayoutServiceAddress_AddsPortAndStationSuffix()
        Assert.Equal("http://studio1:9180/BrMyriadPlayout/v6", GetPlayoutServiceAddress("studio1", 9180, False))
        ' "host/suffix": the suffix goes after the base path; a port already given is kept.
        Assert.Equal("https://studio1:9000/BrMyriadPlayout/v6/3", GetPlayoutServiceAddress("studio1:9000/3", 9180, True))
        Assert.Null(GetPlayoutServiceAddress(" ", 9180, False))
    End Sub

    <Fact>
    Public Sub OpenApiEndpoint_FallsBackToDefaultPort()
        Assert.Equal("http://studio1:9180/BrMyriadPlayout/v6/api/", GetPlayoutOpenApiEndpoint("studio1", Nothing, False))
        Assert.Equal("http://studio1:7000/BrMyriadAutoImporter/v6/api/", GetAutoImporterOpenApiEndpoint("studio1", 7000, False))
    End Sub

    <Fact>
    Public Sub RemoteEditServerAddress_SchemeFollowsPort()
        Assert.Equal("http://res:6946/BrMyriadRES/v6", GetRemoteEditServerv6ServiceAddress("res", 6946, False))
        Assert.Equal("https://res:443/BrMyriadRES/v6", GetRemoteEditServerv6ServiceAddress("res", 443, False))
        Assert.Equal("http://res:443/BrMyriadRES/v6", GetRemoteEditServerv6ServiceAddress("res", 443, True))
    End Sub

    <Fact>
    Public Sub GroupNames_MapNegativeStationToShared()
        Assert.Equal("ME:S", GetMediaEngineGroupName(-1, False))
        Assert.Equal("MEC:4", GetMediaEngineGroupName(4, True))
        Assert.Equal("ST:S", GetStationGroupName(-1))
        Assert.Equal("SM:-1", GetSplitManagerGroupName(-1))
        Assert.Equal("SP:2", GetSplitPlayerGroupName(2))
    End Sub

End Class
