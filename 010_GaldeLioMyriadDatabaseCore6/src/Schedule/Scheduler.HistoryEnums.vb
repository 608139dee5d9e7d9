' Declares two enums nested in the partial Scheduler class: one records where a history record was
' obtained, the other names the kind of history or protection check applied.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Rules.Scripting
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Wizard
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule

Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    Friend Enum HistorySourceEnum
        ''' <summary>
        ''' Zero is the default for an unassigned HistorySourceEnum value, so a source that was
        ''' never set reads as Unknown.
        ''' </summary>
        Unknown = 0
        FromDatabase = 1
        FromSchedulingHours = 2
        FromCache = 3

        ''' <summary>
        ''' Denotes a history that is read from the cache also storing the original info from database
        ''' </summary>
        FromArtistGroupCache = 4

        ''' <summary>
        ''' No history was looked at, so the check is left out of the metrics.
        ''' </summary>
        NotChecked = 5


    End Enum
    ''' <summary>
    ''' Members carry explicit numbers with gaps, so they are not ordinal positions.
    ''' </summary>
    Enum HistoryTypeEnum
        MediaItemHistory = 1
        ItemTitleHistory = 2
        ArtistHistory = 3
        ItemAlbumHistory = 6

        ''' <summary>
        ''' Variant blocks follow the base kinds: media items in 101 to 116, titles in 151 to 176,
        ''' artists in 201 to 226, albums in 351 to 376.
        ''' </summary>
        MediaItemAdjacentDayHistory = 101
        MediaItemNearestPlayHistory = 106
        MediaItemHourProtection = 111
        MediaItemNearestPlayHourProtection = 116

        ItemTitleAdjacentDayHistory = 151
        ItemTitleNearestPlayHistory = 156
        ItemTitleHourProtection = 171
        ItemTitleNearestPlayHourProtection = 176

        ArtistAdjacentDayHistory = 201
        ArtistNearestPlayHistory = 206
        ArtistHourProtection = 221
        ArtistNearestPlayHourProtection = 226

        ItemAlbumAdjacentDayHistory = 351
        ItemAlbumNearestPlayHistory = 356
        ItemAlbumHourProtection = 371
        ItemAlbumNearestPlayHourProtection = 376
        ''' <summary>
        ''' These three continue directly after 376, so a new album variant cannot take 377 without
        ''' a clash.
        ''' </summary>
        Play = 377
        PlaysByArtists = 378
        PlaysYesterdayTomorrow = 379
    End Enum

End Class
End Namespace
