' Numeric output type codes, each with Description display text except None at zero. The values
' are not contiguous: 4, 6 to 8 and 10 to 13 are unused.
Imports System.ComponentModel

Namespace OCP
    Public Enum OutputTypeEnum
        None = 0
        <Description("DAB")> Dab = 1
        <Description("Encoder")> Encoder = 2
        <Description("Custom")> Custom = 3
        <Description("IP or Serial")> IpSerial = 5
        <Description("OCP Relay")> OcpRelay = 9
        <Description("HTTP")> Http = 14
        <Description("File/FTP")> FileFtp = 15
        <Description("Twitter")> Twitter = 16
        <Description("Facebook")> Facebook = 17
        <Description("broadcast.radio")> GaldeLio = 18
        '32bit Heritage Outputs
        <Description("Arqiva DAB")> ArqivaDab = 19
        <Description("DABify")> DABify = 20
    End Enum
End Namespace
