Imports GaldeLio.Common6

Namespace DataLocations

    ''' <summary>
    ''' The type of data store being accessed
    ''' </summary>
    Public Enum LocationTypeEnum

        ''' <summary>
        ''' The single copy of the data source - usually a remote SQL database, but for Playout Remote this could be the local file
        ''' </summary>
        Primary

        ''' <summary>
        ''' An local copy of data from a master source, which will periodically be synchronized with the source
        ''' </summary>
        LocalCache

        ' Members the callers use, numbered on from the ones above.
        Audio = 2
        Cached = 3
        Local = 4
        LocalPrimary = 5
        LocationMedia = 6
        Media = 7

        ' Names callers give the primary store: the shared media folders, as against the local cache.
        Permanent = Primary
        Network = Primary
        Import = Primary
        libraryLocation = Primary

    End Enum


End Namespace
