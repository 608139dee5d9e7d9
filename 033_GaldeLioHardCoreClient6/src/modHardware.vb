' Builds the version 5 and version 6 service URLs from a server address, a TCP port and an SSL
' flag. The endpoint functions add the HardwareManager API path to the base address, and the two
' versions differ only in their base path.
Imports System.Globalization

Friend Module modHardware
    ''' <summary>
    ''' Key of client registration.
    ''' </summary>
    Friend Const RegistrationKey As String = "{ECECA602-9DAB-46F8-8E46-62B24AF38E18}"

    Friend Property LogFileAgeDays As Integer = 10

    Public ReadOnly Property ServiceBasePathv5 As String = "BrHardware/v5"
    Public ReadOnly Property ServiceBasePathv6 As String = "BrHardware/v6"

    Public Function GetServiceAddressv5(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
        ' A blank address gives Nothing. The endpoint functions then concatenate Nothing with the
        ' API path, which returns just "/api/HardwareManager/".
        If String.IsNullOrWhiteSpace(serverAddress) Then
            Return Nothing
        End If

        ' The port is added only when the address has no colon, so any address that already
        ' contains a colon is used unchanged and serverTcpPort is ignored.
        If Not serverAddress.Contains(":") Then
            serverAddress &= String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
        End If
        Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, ServiceBasePathv5)
    End Function

    Public Function GetServiceApiEndpointv5(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
        Return GetServiceAddressv5(serverAddress, serverTcpPort, useSsl) & "/api/HardwareManager/"
    End Function


    Public Function GetServiceAddressv6(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
        If String.IsNullOrWhiteSpace(serverAddress) Then
            Return Nothing
        End If

        If Not serverAddress.Contains(":") Then
            serverAddress &= String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
        End If
        ' Uses the same steps as the v5 builder, with only the base path changed to
        ' "BrHardware/v6".
        Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, ServiceBasePathv6)
    End Function

    Public Function GetServiceApiEndpointv6(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
        Return GetServiceAddressv6(serverAddress, serverTcpPort, useSsl) & "/api/HardwareManager/"
    End Function

End Module
