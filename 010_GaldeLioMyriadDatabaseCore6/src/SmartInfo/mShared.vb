' Where the SmartInfo engine reads Songfacts from: the platform API's artist and song facts, as URL
' templates whose {brapikey}, {artistname}, {itemtitle} and {limitcount} the caller fills in.

Friend Module mShared

    Friend Function GetSongfactsApiLocationArtists() As String
        Return $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/songfacts/artist?access_token={{brapikey}}&artist={{artistname}}&limit={{limitcount}}"
    End Function

    Friend Function GetSongfactsApiLocationSongs() As String
        Return $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/songfacts/song?access_token={{brapikey}}&artist={{artistname}}&title={{itemtitle}}&limit={{limitcount}}"
    End Function

End Module
