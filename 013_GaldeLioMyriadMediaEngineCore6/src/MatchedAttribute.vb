' Holds a remote and a local StationAttribute together as one matched pair.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Public Class MatchedAttribute

    Public Property RemoteAttribute As StationAttribute
    Public Property LocalAttribute As StationAttribute

End Class
