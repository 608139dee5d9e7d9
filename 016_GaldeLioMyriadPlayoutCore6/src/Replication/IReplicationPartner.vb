' Declares the contract a replication partner offers: opening and closing a database or station,
' reading and writing station, media, schedule, log and directory data, and reporting what
' changed. Most members are asynchronous and wrap their outcome in a result type such as
' BooleanResult, IntegerResult, DateTimeResult or ObjectResult(Of T), so callers check the result
' before using any value. Most data kinds appear as Read and Write pairs. Several reads return
' last-modified dates or modified-since lists, which let a caller compare two partners before
' copying.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Users
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES
Imports MyriadDatabase = GaldeLio.MyriadDatabaseCore6.MyriadDatabase
Imports DirectoryDatabase = GaldeLio.Directory6.DirectoryDatabase

Namespace Replication

    Public Interface IReplicationPartner

        ''' <summary>
        ''' Synchronous, unlike most members here; the remote version arrives inside an
        ''' ObjectResult, so check the result before reading the RemoteApplicationVersion.
        ''' </summary>
        Function GetResVersion() As ObjectResult(Of RemoteApplicationVersion)

        Function OpenDatabaseAsync() As Task(Of BooleanResult)

        Function OpenStationAsync(stationId As Integer) As Task(Of BooleanResult)

        ''' <summary>
        ''' Returns a VoidResult, which carries only the outcome of closing and no value.
        ''' </summary>
        Function CloseDatabaseAsync() As Task(Of VoidResult)

        Function GetDatabaseDescriptionAsync() As Task(Of ObjectResult(Of DatabaseDescription))

#Region " Media "

#Region " Station Attributes "

        ''' <summary>
        ''' All three filters are nullable, so any of them may be passed as Nothing; the signature
        ''' alone does not fix how an absent filter affects which attributes come back.
        ''' </summary>
        Function ReadStationAttributesAsync(stationId? As Integer,
                                            itemType? As MediaItemTypes,
                                            attributeType? As Integer) _
        As Task(Of ObjectResult(Of List(Of StationAttribute)))

        ''' <summary>
        ''' Returns attribute types rather than StationAttribute values, so the result names which
        ''' kinds of attribute apply to the station, not their contents.
        ''' </summary>
        Function ReadActiveStationAttributesAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType)))

        '28/10/2016 - ReadActiveChildAttributesForParentAttribute()
        Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer)))

        Function ReadAttributeTypesAsync() As Task(Of ObjectResult(Of List(Of AttributeTypeInfo)))

        ''' <summary>
        ''' Paired with the setLastModifiedDateUtc argument of WriteStationAttributesAsync, this
        ''' date gives a caller something to compare between two partners' attribute sets.
        ''' </summary>
        Function ReadStationAttributesLastModifiedDateAsync() As Task(Of DateTimeResult)

        ''' <summary>
        ''' The last-modified UTC date is supplied by the caller, not taken from the moment of
        ''' writing, so a copied set can carry its source's date.
        ''' </summary>
        Function WriteStationAttributesAsync(stationId As Integer, attributes As List(Of StationAttribute),
                                            setLastModifiedDateUtc As Date) _
        As Task(Of BooleanResult)

#End Region

#Region " Stations "

        Function ReadStationsAsync(params As MyriadDatabaseBase.ReadStationsParams) _
        As Task(Of ObjectResult(Of List(Of StationInfo)))
        Function ReadStationInfoAsync(stationId As Integer) As Task(Of ObjectResult(Of StationInfo))

        Function CreateStationWithParamsAsync(params As MyriadDatabase.CreateStationParams) As Task(Of BooleanResult)
        Function WriteStationInfoAsync(info As StationInfo) As Task(Of BooleanResult)

        '07/02/2019 - can get the enabler codes for a station from its id
        Function ReadStationEnablerCodeAsync(stationId As Integer) As Task(Of ObjectResult(Of StationEnablerCodeInfo))

#End Region

        ''' <summary>
        ''' Read-only and synchronous, unlike ReadDatabaseSettingsAsync, which fetches the settings
        ''' inside an ObjectResult.
        ''' </summary>
        ReadOnly Property DatabaseSettings As DatabaseSettings

        ''' <summary>
        ''' Read-write, as is CanDownloadContent, so each direction can be set independently by code
        ''' holding the partner.
        ''' </summary>
        Property CanUploadContent As Boolean

        Property CanDownloadContent As Boolean

        Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of DatabaseSettings))
        ''' <summary>
        ''' Besides the settings it takes IDatabaseSr.WriteDatabaseSettingsParams; the directory
        ''' settings write mirrors this with IDirectorySr.WriteDirectorySettingsParams.
        ''' </summary>
        Function WriteDatabaseSettingsAsync(settings As DatabaseSettings,
                                            params As IDatabaseSr.WriteDatabaseSettingsParams) _
        As Task(Of BooleanResult)

        Function ReadMediaRangesAsync() As Task(Of ObjectResult(Of List(Of MediaRange)))
        Function WriteMediaRangesAsync(ranges As List(Of MediaRange)) As Task(Of BooleanResult)

#Region " StationSettings "

        Function ReadStationSettingsAsync(stationId As Integer) As Task(Of ObjectResult(Of StationSettings))

        Function WriteStationSettingsAsync(settings As StationSettings) As Task(Of BooleanResult)

#End Region

        ''' <summary>
        ''' Settable, so the MyriadUser can be replaced on an existing partner.
        ''' </summary>
        Property MyriadUser As MyriadUser

#Region " Artists "

        Function ReadAllArtistsAsync(isInUse As MyriadMedia.MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo)))
        Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult)

#End Region

#Region " ArtistGroups"

        Function ReadAllArtistGroupsAsync(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))

        ''' <summary>
        ''' Returns an IntegerResult rather than a BooleanResult, so it hands back an integer
        ''' instead of a plain success flag. The station rules, clock, clock assignment set and
        ''' contact writes do the same.
        ''' </summary>
        Function WriteArtistGroupAsync(info As ArtistGroupInfo, flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of IntegerResult)

#End Region

#Region " Media Items "

        ''' <summary>
        ''' Returns a plain synchronous Integer with no result wrapper, so no failure can be
        ''' reported through the return value.
        ''' </summary>
        Function GetMaxMediaId() As Integer

        ''' <summary>
        ''' Keyed by a group name; WriteMediaSyncLastCheckedDateAsync stores the UTC date the caller
        ''' passes for the same name.
        ''' </summary>
        Function ReadMediaSyncLastCheckedDateAsync(groupName As String) As Task(Of DateTimeResult)

        Function WriteMediaSyncLastCheckedDateAsync(groupName As String, utcNow As Date) As Task(Of BooleanResult)

#Region " Media Item "

        '28/09/2016 - ReadMediaItemAsync() passes an extra parameter, useReadCache
        Function ReadMediaItemAsync(mediaId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, useReadCache As Boolean) As Task(Of ObjectResult(Of MediaItem))
        ''' <summary>
        ''' Takes the same MediaItemAdditionalInfoEnum as the read, so the caller states which extra
        ''' parts of the item take part, plus write flags.
        ''' </summary>
        Function WriteMediaItemAsync(mediaItem As MediaItem, additionalInfo As MediaItemAdditionalInfoEnum, flags As MyriadMedia.WriteMediaItemFlags) As Task(Of BooleanResult)
        ''' <summary>
        ''' Needs only the id, with no additional-info selector or cache flag, unlike
        ''' ReadMediaItemAsync.
        ''' </summary>
        Function ReadEntireMediaItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem))

#End Region

#Region " Media Items "

        Function ReadMediaItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))
        ''' <summary>
        ''' Reads a contiguous id range instead of a list and adds an extra-info selector. It is
        ''' awaited like the others even though its name lacks the Async suffix.
        ''' </summary>
        Function ReadMediaItemsRange(firstMediaId As Integer, lastMediaId As Integer, populateMissingSequences As Boolean, stationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum) As Task(Of ObjectResult(Of MediaItems))

#End Region

        ''' <summary>
        ''' Returns MediaItemsModifiedSinceResult lists, as do ReadMediaItemsModifiedAsync and
        ''' ReadMediaItemsModifiedSinceAsync. The three select by id range, by id list, or by date
        ''' with an optional range, so one handler can process any of them.
        ''' </summary>
        Function ReadMediaItemsModifiedByRangeAsync(startMediaId As Integer, endMediaId As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        Function ReadMediaItemsModifiedAsync(mediaIds As List(Of Integer)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        ''' <summary>
        ''' All three arguments are nullable, so the date and either range bound may be passed as
        ''' Nothing.
        ''' </summary>
        Function ReadMediaItemsModifiedSinceAsync(modifiedSinceUtc? As DateTime,
                                                  startMediaId? As Integer, endMediaId? As Integer) _
        As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

#Region " Transport Files "

        ''' <summary>
        ''' Returns its own ReadMediaItemFileInfoResult type directly rather than an ObjectResult.
        ''' </summary>
        Function ReadMediaItemFileInfoAsync(mediaId As Integer) As Task(Of MyriadMedia.ReadMediaItemFileInfoResult)

        ''' <summary>
        ''' Writes a single transport file to destFile. ExportMediaItemFilesAsync instead writes
        ''' into a folder, reports through a ProgressClass and returns a list of strings.
        ''' </summary>
        Function ExportMediaItemTransportFileAsync(mediaId As Integer, params As MyriadMedia.ExportTransportFileParams, destFile As String) As Task(Of BooleanResult)
        Function ExportMediaItemFilesAsync(mediaId As Integer, progress As ProgressClass, destFolder As String) As Task(Of ObjectResult(Of List(Of String)))

        ''' <summary>
        ''' Both imports return the resulting MediaItem: this one from a single transport file,
        ''' ImportMediaItemFilesAsync from a temporary folder with a silent-mode switch.
        ''' </summary>
        Function ImportMediaTransportFileAsync(mediaId As Integer, transportFileName As String, params As MyriadMedia.ImportTransportFileParams) As Task(Of ObjectResult(Of MediaItem))
        Function ImportMediaItemFilesAsync(mediaId As Integer, tempFolder As String, params As MyriadMedia.ImportMediaFileParams, silentMode As Boolean) As Task(Of ObjectResult(Of MediaItem))

#End Region

#Region " Search Media "

        ''' <summary>
        ''' Returns IMedia.SearchMediaResults directly instead of a result wrapper.
        ''' </summary>
        Function SearchMediaAsync(params As SearchMediaParams) As Task(Of IMedia.SearchMediaResults)

#End Region

        Function DeleteMediaItemAsync(mediaId As Integer, params As DeleteItemParams, progress As ProgressClass) As Task(Of BooleanResult)

#End Region

        '28/01/2014 - new function to read all active and inactive advert references for a media reference
        Function ReadAllAdvertLinesAsync(mediaId As Integer, stationId? As Integer) As Task(Of ObjectResult(Of List(Of AdvertLine)))

        '30/12/2019 - we can now find the future moves for a media item
        Function ReadMediaItemFutureMovesAsync(mediaId As Integer, attributesStationId? As Integer) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))

#End Region

#Region " Schedule "

#Region " Schedule Items "

        ''' <summary>
        ''' modifiedSinceUtc is Optional and defaults to Nothing, so it can be omitted; results are
        ''' scoped to one station and one schedule element type.
        ''' </summary>
        Function ReadScheduleItemsModifiedSinceAsync(stationId As Integer, itemType As IScheduleElement.ScheduleElementType,
                                                     Optional modifiedSinceUtc? As Date = Nothing) _
        As Task(Of ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult)))

#End Region

#Region " Station Rules "

        ''' <summary>
        ''' Returns summary information per station, while ReadStationRulesAsync loads one full
        ''' StationRules by its reference.
        ''' </summary>
        Function ReadStationRulesInformationAsync(stationId As Integer, includeDeleted As Boolean) _
        As Task(Of ObjectResult(Of List(Of StationRulesInformation)))

        Function ReadStationRulesAsync(rulesReference As Integer) _
        As Task(Of ObjectResult(Of StationRules))

        Function WriteStationRulesAsync(rules As StationRules, flags As Schedule.Storage.WriteFlags) _
        As Task(Of IntegerResult)

        '26/04/2018 - defining the default station rule scheme
        Function SetStationRulesAsDefaultAsync(stationId As Integer, rulesReference As Integer) As Task(Of BooleanResult)

#End Region

#Region " Clocks "

        Function ReadClockInfosAsync(stationId As Integer, includeDeleted As Boolean) _
        As Task(Of ObjectResult(Of List(Of ClockInfo)))

        ''' <summary>
        ''' Besides the clock reference, it takes a station id for attributes and a flag for
        ''' expanding clock-in-clock entries.
        ''' </summary>
        Function ReadClockAsync(clockReference As Integer, attributesStationId As Integer, expandClockInClock As Boolean) _
        As Task(Of ObjectResult(Of Clock))

        Function WriteClockAsync(clock As Clock, flags As Schedule.Storage.WriteFlags) _
        As Task(Of IntegerResult)

#End Region

#Region " Clock Assignment Sets "

        ''' <summary>
        ''' Follows the same pattern as clocks and rules: an info list per station, a full read by
        ''' reference, and a write returning an IntegerResult.
        ''' </summary>
        Function ReadClockAssignmentSetInfosAsync(stationId As Integer, includeDeleted As Boolean) _
        As Task(Of ObjectResult(Of List(Of ClockAssignmentSetInfo)))

        Function ReadClockAssignmentSetAsync(setReference As Integer, stationId As Integer) _
        As Task(Of ObjectResult(Of ClockAssignmentSet))

        Function WriteClockAssignmentSetAsync(assignmentSet As ClockAssignmentSet, flags As Schedule.Storage.WriteFlags) _
        As Task(Of IntegerResult)

        '06/06/2018 - can now set a Clock Assignment Set as the default
        Function SetClockAssignmentSetAsDefaultAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult)

#End Region

#End Region

#Region " Player Log "

#Region " Log Items "

        ''' <summary>
        ''' Both hour bounds are UTC dates, and the read covers one station.
        ''' </summary>
        Function ReadLogHourStartItemsAsync(stationId As Integer, startHourUtc As Date, endHourUtc As Date) As Task(Of ObjectResult(Of List(Of ILog.HourStartItem)))

        '02/02/2014 - add an extra parameter, additionalWhereSQL so we can select certain column values
        Function ReadLogItemsFromSequenceAsync(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of LogItems))

        '02/02/2014 - can now delete log items if required
        Function DeleteLogHoursAsync(params As MyriadLog.DeleteHoursParams) As Task(Of BooleanResult)

        '26/02/2020 - can add log hours to the log database
        Function AddLogHourAsync(params As AddLogHourParams) As Task(Of BooleanResult)

#End Region

#End Region

#Region " Directories "

#Region " Directory Data "

        '04/03/2016 - can now read and set the directory settings
        Function ReadDirectorySettingsAsync() As Task(Of ObjectResult(Of DirectorySettings))
        Function WriteDirectorySettingsAsync(settings As DirectorySettings, params As IDirectorySr.WriteDirectorySettingsParams) As Task(Of BooleanResult)

        '03/05/2016 - can read the items that have been modified since the passed date
        Function ReadDirectoryElementsModifiedSinceAsync(elementType As DirectoryElementTypeEnum,
                                                         modifiedSinceUtc? As Date) _
        As Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult)))

#Region " Contacts "

        '=== Contacts =======================================================================================================

        Function ReadContactInfosAsync(params As DirectoryDatabase.ReadContactsParams) As Task(Of ObjectResult(Of List(Of FilteredContact)))
        ''' <summary>
        ''' A contact can be read either by its integer reference or by its Guid.
        ''' </summary>
        Function ReadContactAsync(contactReference As Integer) As Task(Of ObjectResult(Of Contact))
        Function ReadContactByGuidAsync(contactGuid As Guid) As Task(Of ObjectResult(Of Contact))

        Function WriteContactAsync(contact As Contact, params As DirectoryDatabase.WriteParams) As Task(Of IntegerResult)

        Function ReadUserParametersAsync(contactReference As Integer) As Task(Of ObjectResult(Of DirectoryDatabase.UserParameters))

        Function WriteUserParametersAsync(params As DirectoryDatabase.UserParameters) As Task(Of BooleanResult)

        ''' <summary>
        ''' Tombstones a contact by reference using DirectoryDatabase.TombstoneParams; the interface
        ''' offers no separate contact delete.
        ''' </summary>
        Function TombstoneContactAsync(reference As Integer, params As DirectoryDatabase.TombstoneParams) As Task(Of BooleanResult)

#Region " Categories "

        Function ReadContactCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category)))

        ''' <summary>
        ''' Writes the whole category list with a caller-chosen last-modified UTC date, matching
        ''' ReadContactCategoriesLastModifiedDateAsync.
        ''' </summary>
        Function WriteContactCategoriesAsync(categories As List(Of Category), setLastModifiedDateUtc As Date) As Task(Of BooleanResult)

#End Region

#End Region

#Region " Security Groups "
        '=== Security Groups ================================================================================================

        Function ReadSecurityGroupsAsync() As Task(Of ObjectResult(Of List(Of SecurityGroup)))

        ''' <summary>
        ''' Same pattern as the category write: a whole list plus a last-modified UTC date, paired
        ''' with ReadSecurityGroupsLastModifiedDateAsync.
        ''' </summary>
        Function WriteSecurityGroupsAsync(groups As List(Of SecurityGroup), setLastModifiedDateUtc As Date) As Task(Of BooleanResult)

        Function ReadSecurityGroupPermissionsAsync(groupReference As Integer) As Task(Of ObjectResult(Of PermissionsList))

        ''' <summary>
        ''' Permissions are read and written per security group reference as a PermissionsList,
        ''' apart from the group list itself.
        ''' </summary>
        Function WriteSecurityGroupPermissionsAsync(securityGroupReference As Integer,
                                                    thePermissions As PermissionsList) _
        As Task(Of BooleanResult)

#End Region

        Function ReadContactCategoriesLastModifiedDateAsync() As Task(Of DateTimeResult)

        Function ReadSecurityGroupsLastModifiedDateAsync() As Task(Of DateTimeResult)

#End Region

#End Region

    End Interface

End Namespace
