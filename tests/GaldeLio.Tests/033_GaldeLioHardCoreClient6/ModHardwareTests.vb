Imports GaldeLio.HardCoreClient6
Imports Xunit

Public Class ModHardwareTests

    <Fact>
    Public Sub ServiceAddress_AddsPortAndVersionPath()
        Assert.Equal("http://hw1:9180/BrHardware/v6", GetServiceAddressv6("hw1", 9180, False))
        Assert.Equal("https://hw1:9180/BrHardware/v5", GetServiceAddressv5("hw1", 9180, True))
        ' A port already in the address wins over the one passed.
        Assert.Equal("http://hw1:12542/BrHardware/v6", GetServiceAddressv6("hw1:12542", 9180, False))
    End Sub

    <Fact>
    Public Sub ApiEndpoint_AppendsHardwareManagerPath()
        Assert.Equal("http://hw1:9180/BrHardware/v6/api/HardwareManager/", GetServiceApiEndpointv6("hw1", 9180, False))
        Assert.Equal("http://hw1:9180/BrHardware/v5/api/HardwareManager/", GetServiceApiEndpointv5("hw1", 9180, False))
    End Sub

    <Fact>
    Public Sub BlankAddress_GivesNoAddress()
        Assert.Null(GetServiceAddressv6("  ", 9180, False))
        Assert.Null(GetServiceAddressv5(Nothing, 9180, False))
        ' The endpoint builder then yields only its path.
        Assert.Equal("/api/HardwareManager/", GetServiceApiEndpointv6("", 9180, False))
    End Sub

End Class
