''' <summary>
''' An artist as the station cloud's JSON gives it within a media item.
''' </summary>
Public Class BdotRArtist
    Public Property id As Integer
    Public Property name As String
End Class
