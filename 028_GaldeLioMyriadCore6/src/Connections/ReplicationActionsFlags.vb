Namespace Connections

    ''' <summary>
    ''' Which replication actions can be performed
    ''' </summary>
    ''' <remarks></remarks>
    <Flags>
    Public Enum ReplicationActionsFlags As Long

        ''' <summary>
        ''' None is 0, so HasFlag(None) is true for every value; test for it with equality.
        ''' </summary>
        None = 0

        ''' <summary>
        ''' Download all categories, labels, etc. from the remote server, and overwrite the local database.
        ''' Risky: local changes will be lost.
        ''' </summary>
        ForceDownload = 1

        ''' <summary>
        ''' Upload all categories, labels, etc. from this local database, and overwrite the remote database.
        ''' Risky: remote changes will be lost.
        ''' </summary>
        ForceUpload = 2

        ''' <summary>
        ''' Download categories, labels, etc. from the remote server, and overwrite the local database. Even if it means deleting data referred to by local media, scheduled events, etc.
        ''' </summary>
        HardForceDownload = ForceDownload + 16

        ''' <summary>
        ''' Upload categories, labels, etc. from this local database, and overwrite the remote database. Even if it means deleting data referred to by remote media, scheduled events, etc.
        ''' </summary>
        HardForceUpload = ForceUpload + 16

        ''' <summary>
        ''' Each hard variant above includes its plain bit, e.g. HardForceDownload = 1 + 16 = 17, so
        ''' HasFlag(ForceDownload) is also true for it.
        ''' </summary>
        ArtistGroups = 128

        ''' <summary>
        ''' Separate bits, so both media options can be set together.
        ''' </summary>
        AllMedia = 256
        ChangedMedia = 512

        Scheduling = 1024

        Log = 2048

        DownloadStations = 4096

        UploadStations = 8192

        DownloadDatabaseSettings = 16384

        DownloadStationSettings = 32768

        UploadDatabaseSettings = 65536
        UploadStationSettings = 131072

        DownloadDirectorySettings = 1048576
        UploadDirectorySettings = 2097152

        DirectoryItems = 4194304

        ' Members the callers use, numbered on from the ones above.
        DeleteTargetRange = 4
        FromMyriad = ForceDownload
        ReadSourceBackup = 32
        ReplicateAllOrChangedMedia = 64
        ReplicateArtistGroups = 262144
        ReplicateArtistGroupsAllDirections = ArtistGroups
        ReplicateChangedMediaItems = ChangedMedia
        ReplicateConfigurationFromRemoteServer = 16777216
        ReplicateConfigurationToRemoteServer = 33554432
        ReplicateDatabaseSettingsFromRemoteOnly = DownloadDatabaseSettings
        ReplicateDatabaseSettingsFromRemoteServer = 134217728
        ReplicateDatabaseSettingsToRemoteOnly = UploadDatabaseSettings
        ReplicateDatabaseSettingsToRemoteServer = 536870912
        ReplicateDirItemsAllDirections = DirectoryItems
        ReplicateDirSettingsFromRemoteOnly = DownloadDirectorySettings
        ReplicateDirSettingsToRemoteOnly = UploadDirectorySettings
        ReplicateDirectory = 8589934592L
        ReplicateFromRemoteServerOnly = ForceDownload
        ReplicateLog = 34359738368L
        ReplicateLogHour = 68719476736L
        ReplicateMediaItem = 137438953472L
        ReplicateMediaItemsAllDirections = AllMedia
        ReplicateOnlyChangedMedia = 549755813888L
        ReplicateScheduleAllDirections = Scheduling
        ReplicateScheduled = 2199023255552L
        ReplicateSourceBackup = 4398046511104L
        ReplicateStationSettingsFromRemoteOnly = DownloadStationSettings
        ReplicateStationSettingsToRemoteOnly = UploadStationSettings
        ReplicateStationsFromRemoteServer = 35184372088832L
        ReplicateStationsToRemoteServer = 70368744177664L
        ReplicateToRemoteServerOnly = ForceUpload
        ToRemote = ForceUpload
        WhereSpecified = Log
        CreateLocalArtistGroup = 1125899906842624L
        CreateRemoteArtistGroup = 2251799813685248L

    End Enum

End Namespace
