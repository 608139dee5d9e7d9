Imports System.ComponentModel
Imports System.Transactions

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6.CopyAudioFileBase

Partial Public Class MyriadMedia
    Implements IMedia, INotifyPropertyChanged

#Region " PRIVATE ENUMS "

    Private Enum FileProcessModeEnum
        None
        ScanOnly
        ConvertFile
    End Enum

#End Region

#Region " EVENTS "

    Public Delegate Sub PreviewActionEventEventHandler(sender As MyriadMedia, e As MyriadMediaPreviewActionEventArgs)
    Public Delegate Sub ActionEventEventHandler(sender As MyriadMedia, e As MyriadMediaActionEventArgs)

#End Region

#Region " PRIVATE ENUMS "

    ''' <summary>
    ''' Failed comes first, so an unassigned result defaults to Failed.
    ''' </summary>
    Private Enum FillMediaItemResultEnum
        Failed
        Ok
        RelatedItemsRejected
    End Enum

#End Region

#Region " STRUCTURES "

    Public Structure ReadItemTypeResult
        Public MediaId As Integer
        Public MediaItem As MediaItem
        Public ItemSource As ItemSourceFlags
        Public ItemType As MediaItemTypes
        Public IsSweeper As Boolean
    End Structure

    Public Structure ReadItemTypeFromRangeResult
        Public Found As Boolean
        Public ItemType As MediaItemTypes
        Public IsSweeper As Boolean
    End Structure

    ''' <summary>
    ''' A new instance reports Success as False until it is set.
    ''' </summary>
    Public Structure DeleteExpiredMediaResult
        Public ItemsDeleted As Integer
        Public FailedCount As Integer
        Public Success As Boolean
    End Structure

#End Region

#Region " ENUMS "

    Public Enum AddItemToDeckActionEnum
        Add
        Move
    End Enum

    <Flags()>
    Public Enum WriteMediaItemFlags As Integer
        ''' <summary>
        ''' Each member is a single bit (1, 2, 4, 8, 16, 256, 8192, 32768), so callers combine them
        ''' with Or and test them with And.
        ''' </summary>
        None = 0
        InhibitWriteHistory = 2 ^ 0
        InhibitRecycle = 2 ^ 1
        BypassSecurity = 2 ^ 2
        InhibitAutoUpdateLastModified = 2 ^ 3
        InhibitTombstoning = 2 ^ 4
        TreatDestMediaItemAsEmpty = 2 ^ 8
        WriteMetadataToFile = 2 ^ 13
        SilentMode = 2 ^ 15
        ' Named by the news capture's writes: the notes are written with the types they hold, and
        ' the item is written as it stands.
        UpdateNotes = 2 ^ 16
        PreventNoteTypeReset = 2 ^ 17
        ItemIntegrityIgnore = 2 ^ 18
        WriteMetadata = WriteMetadataToFile
        ' Names the media editor's writes use: the defaults (the old version is recycled, which
        ' keeps it), no popups, no modified date, past the security check; then its own requests.
        DefaultValue = None
        KeepPreviousVersion = None
        NoPopup = SilentMode
        NoModifiedDate = InhibitAutoUpdateLastModified
        Bypass = BypassSecurity
        UpdateExistingItemsOnly = 2 ^ 19
        DontGetIngestCategoryFilename = 2 ^ 20
        DoNotSaveRelatedData = 2 ^ 21
        OnlyCheckDuplicateLibraryAndMediaItemKeys = 2 ^ 22
        ' The segue editor's writes of a voice link it recorded: the item is new, and its peak
        ' waveform is to be checked for silence.
        NewItem = TreatDestMediaItemAsEmpty
        DetectBlankPeakWaveform = 2 ^ 23
        ' A voice link recording abandoned: its audio is taken out of the local cache.
        DeleteFromCache = 2 ^ 24
        ' The media library's deletes: one by the user online, and the mass delete of items
        ' already checked against the user's rights.
        OnlineStatus = 2 ^ 25
        IgnorePermissions = BypassSecurity
    End Enum

    <Flags()>
    Public Enum WriteArtistGroupFlags As Integer
        None = 0
        ''' <summary>
        ''' Same bit value (8) as WriteMediaItemFlags.InhibitAutoUpdateLastModified.
        ''' </summary>
        InhibitAutoUpdateLastModified = 2 ^ 3
        ReplicationUpdate = 2 ^ 4
        ' A group restored from an export keeps its own last-modified time.
        Restore = InhibitAutoUpdateLastModified
    End Enum

    Public Enum MediaFieldInUseEnum
        All
        InUse
        InUseInSongs
        InUseInGroup
        NotInUse
        NoneButCanEditTobOnlyShowTitle
        ' The names the item title view's choices use.
        AllField = All
        PrimaryField = InUse
        FilterField = InUseInSongs
        NotActivatedField = NotInUse
    End Enum

    <Flags()>
    Public Enum ItemSourceFlags
        Unknown = 0
        MediaItemType = 2 ^ 1
        ''' <summary>
        ''' Ranges is 3, so it also carries the MediaItemType bit, and a test for MediaItemType
        ''' alone succeeds for Ranges too.
        ''' </summary>
        Ranges = 2 ^ 0 Or MediaItemType
    End Enum

#End Region

End Class
