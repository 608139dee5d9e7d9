''' <summary>
''' Event data naming a station and a packet reference to open.
''' </summary>
Public Class OpenMediaPacketEventArgs
    Inherits EventArgs
    Public Property StationId As Integer
    Public Property PacketReference As Integer
End Class
