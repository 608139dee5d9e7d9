Namespace ThirdParty

    ''' <summary>
    ''' A playout system's database that media is imported from: it reads its storages (the places
    ''' its audio files live) before tracks are matched to them.
    ''' </summary>
    Public Interface IThirdPartyDatabase

        Function ReadStoragesAsync() As Task

    End Interface

End Namespace
