' Declares the media-library operations offered through this connection: media items and ranges,
' item titles, artists and artist groups, adverts, future moves, packets, images, imports, jumps
' and statistics. Most members return a Task of a result wrapper such as ObjectResult,
' BooleanResult, IntegerResult or GuidResult. About two dozen, including ReadMediaItem, the image
' readers and the version checks, return synchronously. Each ByTask member hands back a GuidResult
' instead of the finished data, and all of them except the publishing one also take a callbackId.
' A nested parameter class for image reads and an enum for advert-break views are declared inside
' the interface, so callers and implementers share them.
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.PromoOnly
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Reports.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared
Imports GaldeLio.MyriadMediaEngineCore6.MediaImage
Imports GaldeLio.MyriadPublicData.Core.Artists
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Models.NotesList
Imports GaldeLio.MyriadDatabaseCore6.MediaCustomFieldsWriter
Imports System.Threading


Namespace Connections.RES
    ''' <summary>
    ''' Operations are grouped by subject rather than by sync or async, so check each signature's
    ''' return type before calling. The Async suffix does not mark asynchrony here: many
    ''' Task-returning members lack it.
    ''' </summary>
    Public Interface IMediaSr

        ''' <summary>
        ''' This is the one single-item reader, and it is synchronous, unlike the range and list
        ''' readers below. additionalInfo takes the same MediaItemAdditionalInfoEnum those readers
        ''' use, so a caller can ask for the same detail level in either form.
        ''' </summary>
        Function ReadMediaItem(mediaId As Integer,
                               additionalInfo As MediaItemAdditionalInfoEnum,
                               useReadCache As Boolean) As ObjectResult(Of MediaItem)

        ''' <summary>
        ''' Read a range of media items.
        ''' </summary>
        ''' <param name="firstMediaId">The first media id, inclusive, to read.</param>
        ''' <param name="lastMediaId">The last media id, inclusive, to read.</param>
        ''' <param name="populateMissingSequences">Always populate missing items in the read range.</param>
        ''' <param name="additionalInfo">The additional info to populate for each media item.</param>
        ''' <returns>The result of the operation.</returns>
        Function ReadMediaItemsRange(firstMediaId As Integer,
                                     lastMediaId As Integer,
                                     populateMissingSequences As Boolean,
                                     additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))

        ''' <summary>
        ''' Read a range of media items, with optional extra station specific media items
        ''' </summary>
        ''' <param name="firstMediaId">The first media id, inclusive, to read.</param>
        ''' <param name="lastMediaId">The last media id, inclusive, to read.</param>
        ''' <param name="populateMissingSequences">Always populate missing items in the read range.</param>
        ''' <param name="additionalInfo">The additional info to populate for each media item.</param>
        ''' <param name="extraInfo">The extra info to populate for each media item.</param>
        ''' <returns>The result of the operation.</returns>
        Function ReadMediaItemsRangeWithExtraInfo(firstMediaId As Integer,
                                                  lastMediaId As Integer,
                                                  populateMissingSequences As Boolean,
                                                  stationId As Integer,
                                                  additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum,
                                                  extraInfo As MyriadCore6.MediaItemExtraInfoEnum) As Task(Of ObjectResult(Of MediaItems))

        ''' <summary>
        ''' This is the explicit-id counterpart of ReadMediaItemsRange and returns the same
        ''' MediaItems collection. populateMissingItems plays the part that populateMissingSequences
        ''' plays for the range readers.
        ''' </summary>
        Function ReadMediaItems(mediaIds As List(Of Integer),
                                     populateMissingItems As Boolean,
                                     additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))

        ''' <summary>
        ''' This is one of four modified-item queries, and all four return List(Of
        ''' MediaItemsModifiedSinceResult). This one is bounded only by an id range, with no time
        ''' filter.
        ''' </summary>
        Function ReadMediaItemsModifiedByRange(startMediaId As Integer, endMediaId As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        ''' <summary>
        ''' This variant takes explicit ids instead of bounds. It suits callers that already hold
        ''' the ids they care about.
        ''' </summary>
        Function ReadMediaItemsModified(mediaIds As List(Of Integer)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        ''' <summary>
        ''' This variant filters by time alone, and the cutoff is nullable.
        ''' </summary>
        Function ReadMediaItemsModifiedSince(modifiedSinceUtc As DateTime?) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        ''' <summary>
        ''' This variant combines the time cutoff with id bounds. All three parameters are nullable,
        ''' so a caller can supply any subset of the filters.
        ''' </summary>
        Function ReadMediaItemsModifiedSinceByRange(modifiedSinceUtc As DateTime?,
                                                    startMediaId As Integer?,
                                                    endMediaId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))

        ''' <summary>
        ''' This call is synchronous and returns its own result type directly, not an ObjectResult
        ''' wrapper.
        ''' </summary>
        Function ReadMediaItemFileInfo(mediaId As Integer) As MyriadMedia.ReadMediaItemFileInfoResult

        ''' <summary>
        ''' SearchMediaParams carries every search option, so adding a criterion changes that class
        ''' rather than this signature.
        ''' </summary>
        Function SearchMediaAsync(params As SearchMediaParams) As Task(Of ObjectResult(Of Media.IMedia.SearchMediaResults))

        ''' <summary>
        ''' The filename is chosen by AudioFormat.FormatTypeEnum, so one media id can map to
        ''' different names per format.
        ''' </summary>
        Function GetMediaItemFilename(mediaId As Integer, formatType As AudioFormat.FormatTypeEnum) As ObjectResult(Of String)

        ''' <summary>
        ''' includeSubFolders widens the listing beyond the item's own folder. The result holds
        ''' plain path strings.
        ''' </summary>
        Function ReadMediaItemFiles(mediaId As Integer, includeSubFolders As Boolean) As ObjectResult(Of List(Of String))

        ''' <summary>
        ''' This is the only free-id finder that returns a Task. It selects by item type, a sweeper
        ''' flag and whether the reservation system is used.
        ''' </summary>
        Function FindFirstAvailableMediaIdByItemType(itemType As MyriadItemTypes, isSweeper As Boolean, useReservationSystem As Boolean) As Task(Of IntegerResult)

        ''' <summary>
        ''' This is a synchronous, parameterless finder for personal media ids.
        ''' </summary>
        Function FindFirstAvailablePersonalMediaId() As IntegerResult

        ''' <summary>
        ''' The search starts from fromId, which lets a caller resume from a known position.
        ''' </summary>
        Function FindFirstAvailableMediaId(fromId As Integer) As IntegerResult

        ''' <summary>
        ''' This reads the single range that contains mediaId, whereas ReadMediaRanges returns every
        ''' range.
        ''' </summary>
        Function ReadMediaRangeForId(mediaId As Integer) As ObjectResult(Of MediaRange)

        Function ReadMediaRanges() As Task(Of ObjectResult(Of List(Of MediaRange)))

        ''' <summary>
        ''' This takes a list of the same shape that ReadMediaRanges returns, which allows a read,
        ''' edit and write round trip.
        ''' </summary>
        Function WriteMediaRanges(ranges As List(Of MediaRange)) As Task(Of BooleanResult)

        Function ReadMediaCustomFieldTypes() As Task(Of ObjectResult(Of List(Of MediaCustomFieldType)))

        ''' <summary>
        ''' This mirrors ReadMediaCustomFieldTypes, taking back the same List(Of
        ''' MediaCustomFieldType).
        ''' </summary>
        Function WriteMediaCustomFieldTypes(fields As List(Of MediaCustomFieldType)) As Task(Of BooleanResult)

        Function ReadNoteTypes() As Task(Of ObjectResult(Of List(Of NoteType)))

        ''' <summary>
        ''' The caller chooses notificationReference. The same integer must be passed to
        ''' RemoveMediaChangeNotification to cancel this registration.
        ''' </summary>
        Function RequestMediaChangeNotificationAsync(startMediaId As Integer,
                                                     endMediaId As Integer,
                                                     notificationReference As Integer) As Task(Of BooleanResult)

        ''' <summary>
        ''' This call is synchronous and returns VoidResult, unlike the asynchronous request it
        ''' undoes.
        ''' </summary>
        Function RemoveMediaChangeNotification(notificationReference As Integer) As VoidResult

        ''' <summary>
        ''' This is the first of three overloads, each adding one parameter: a nullable validity
        ''' time, then a random seed.
        ''' </summary>
        Function ResolveActualMediaToPlay(item As MediaItem) As ObjectResult(Of ResolveActualMediaToPlayResults)

        Function ResolveActualMediaToPlay(item As MediaItem, validForDateTimeUtc As DateTime?) As ObjectResult(Of ResolveActualMediaToPlayResults)

        ''' <summary>
        ''' randomGeneratorSeed is an explicit integer, so two calls with the same item, time and
        ''' seed can be compared by the caller.
        ''' </summary>
        Function ResolveActualMediaToPlay(item As MediaItem,
                                          validForDateTimeUtc As DateTime?,
                                          randomGeneratorSeed As Integer) As ObjectResult(Of ResolveActualMediaToPlayResults)

        ''' <summary>
        ''' This cheap boolean check pairs with ReadMediaItemPreviousVersions; both are synchronous.
        ''' </summary>
        Function ReadMediaItemHasPreviousVersions(mediaId As Integer) As BooleanResult

        Function ReadMediaItemPreviousVersions(mediaId As Integer) As ObjectResult(Of List(Of MyriadMedia.DeletedItemInfo))

        ''' <summary>
        ''' deletedDateUtc picks which previous version to restore, so it should come from a
        ''' DeletedItemInfo entry returned by ReadMediaItemPreviousVersions. callerReference is a
        ''' Double, the same type used by copy, move and delete.
        ''' </summary>
        Function RestorePreviousVersion(sourceMediaId As Integer,
                                        destMediaId As Integer,
                                        deletedDateUtc As DateTime,
                                        callerReference As Double) As Task(Of BooleanResult)

        ''' <summary>
        ''' All publishing options travel in one params object. Unlike every other ByTask member,
        ''' this one takes no callbackId.
        ''' </summary>
        Function PublishMediaItemToMixcloudByTask(params As PublishItemToMixcloudMyriadTask.PublishItemToMixcloudTaskParams) As Task(Of GuidResult)

        ''' <summary>
        ''' forcePeakFileScan is passed alongside callbackId. GetMediaPeakFileDownloadPath then
        ''' gives a synchronous way to locate the peak file by media id.
        ''' </summary>
        Function CreateMediaPeakFileByTask(mediaId As Integer,
                                           forcePeakFileScan As Boolean,
                                           callbackId As Integer) As Task(Of GuidResult)

        Function GetMediaPeakFileDownloadPath(mediaId As Integer) As StringResult

        ''' <summary>
        ''' This takes a title string and returns an IntegerResult id, so callers can turn free text
        ''' into an item-title id in one call.
        ''' </summary>
        Function ReadOrInsertItemTitle(itemTitle As String) As Task(Of IntegerResult)

        ''' <summary>
        ''' MediaFieldInUseEnum filters by usage. The same filter appears on ReadAllArtists.
        ''' </summary>
        Function ReadAllItemTitles(isInUse As MyriadMedia.MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ItemTitleInfo)))

        Function ReadIsItemTitleInUse(itemTitleId As Integer) As Task(Of BooleanResult)

        Function RenameItemTitle(info As ItemTitleInfo) As Task(Of BooleanResult)

        Function DeleteItemTitle(itemTitleId As Integer) As Task(Of BooleanResult)

        Function DeleteAllUnusedItemTitles() As Task(Of IntegerResult)

        ''' <summary>
        ''' The source titles are passed as ItemTitleInfo objects, not bare ids. The IntegerResult
        ''' return mirrors MergeArtists and the bulk delete.
        ''' </summary>
        Function MergeItemTitles(itemTitleIds As List(Of ItemTitleInfo),
                                 destinationItemTitleInfo As ItemTitleInfo) As Task(Of IntegerResult)

        ''' <summary>
        ''' This works on bare ids, unlike MergeItemTitles, and returns an IntegerResult.
        ''' </summary>
        Function TitleCaseItemTitles(itemTitleIds As List(Of Integer)) As Task(Of IntegerResult)

        Function ReadItemsByItemTitle(itemTitleId As Integer) As Task(Of ObjectResult(Of MediaItems))

        ''' <summary>
        ''' The artist members mirror the item-title block above, member for member.
        ''' </summary>
        Function ReadOrInsertArtist(artistName As String) As Task(Of IntegerResult)

        Function ReadAllArtists(isInUse As MyriadMedia.MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo)))

        Function ReadIsArtistInUse(artistId As Integer) As Task(Of BooleanResult)

        Function RenameArtist(info As ArtistInfo) As Task(Of BooleanResult)

        ''' <summary>
        ''' Unlike DeleteItemTitle, this delete takes the artist name as well as the id.
        ''' </summary>
        Function DeleteArtist(artistId As Integer, artistName As String) As Task(Of BooleanResult)

        Function DeleteAllUnusedArtists() As Task(Of IntegerResult)

        Function MergeArtists(artistIds As List(Of ArtistInfo), destinationArtistInfo As ArtistInfo) As Task(Of IntegerResult)

        Function TitleCaseArtists(artistIds As List(Of Integer)) As Task(Of IntegerResult)

        Function ReadItemsByArtist(artistId As Integer) As Task(Of ObjectResult(Of MediaItems))

        Function ReadArtistExternalInfo(artistId As Integer) As Task(Of ObjectResult(Of List(Of ArtistExternalInfo)))

        ''' <summary>
        ''' Each call writes one piece of external info, selected by ExternalInfoTypesEnum.
        ''' ReadArtistExternalInfo returns the whole list for an artist.
        ''' </summary>
        Function WriteArtistExternalInfo(artistId As Integer, infoType As ArtistExternalInfo.ExternalInfoTypesEnum, info As String) As Task(Of BooleanResult)

        ''' <summary>
        ''' includeDeleted pairs with DeleteArtistGroup and RestoreArtistGroup. readMembers controls
        ''' whether group members are read as well.
        ''' </summary>
        Function ReadAllArtistGroups(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))

        ''' <summary>
        ''' This returns an IntegerResult rather than a BooleanResult. The flags type here is
        ''' written unqualified, while the add and remove members below qualify it with MyriadMedia.
        ''' </summary>
        Function WriteArtistGroup(info As ArtistGroupInfo, flags As WriteArtistGroupFlags) As Task(Of IntegerResult)

        Function DeleteArtistGroup(artistGroupId As Integer) As Task(Of BooleanResult)

        Function RestoreArtistGroup(artistGroupId As Integer) As Task(Of BooleanResult)

        Function AddArtistToArtistGroup(artistGroupId As Integer,
                                        artistId As Integer,
                                        flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of BooleanResult)

        Function RemoveArtistFromArtistGroup(artistGroupId As Integer,
                                             artistId As Integer,
                                             flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of BooleanResult)

        Function ReadAvailableArtistGroupCollections() As Task(Of ObjectResult(Of List(Of MPDArtistGroupCollectionInfo)))

        Function ReadArtistGroupCollection(collectionId As Integer) As Task(Of ObjectResult(Of MPDArtistGroupCollection))

        ''' <summary>
        ''' forceUpload is the only option. BackgroundUploadArtistGroups is the synchronous,
        ''' parameterless form, returning a BooleanResult.
        ''' </summary>
        Function UploadArtistGroups(forceUpload As Boolean) As Task(Of BooleanResult)

        Function BackgroundUploadArtistGroups() As BooleanResult

        ''' <summary>
        ''' stationId is nullable here and in ReadAllAdvertLines, so a caller can read without a
        ''' station. readMediaItem controls whether the linked MediaItem is read too.
        ''' </summary>
        Function ReadAdvert(mediaId As Integer, stationId As Integer?, readMediaItem As Boolean) As Task(Of ObjectResult(Of Advert))

        Function ReadAdverts(params As ReadAdvertsParams) As Task(Of ObjectResult(Of List(Of Advert)))

        Function ReadAllAdvertLines(mediaId As Integer, stationId As Integer?) As Task(Of ObjectResult(Of List(Of AdvertLine)))

        ''' <summary>
        ''' This shares ReadAdvertsParams with ReadAdverts but returns AdvertViewModel objects for
        ''' display.
        ''' </summary>
        Function ReadAdvertsDisplay(params As ReadAdvertsParams) As Task(Of ObjectResult(Of List(Of AdvertViewModel)))

        Function ReadAllAdvertisers() As Task(Of ObjectResult(Of List(Of Advertiser)))

        ''' <summary>
        ''' WriteAdvertLines takes no stationId, unlike the readers.
        ''' </summary>
        Function WriteAdvertLines(mediaId As Integer, lines As List(Of AdvertLine)) As Task(Of BooleanResult)

        ''' <summary>
        ''' viewType takes the nested LogAdvertBreaksInformationEnum declared at the end of this
        ''' interface.
        ''' </summary>
        Function ReadLogAdvertBreaksInformation(stationId As Integer,
                                                searchParams As MyriadDatabaseCore6.Adverts.ReadAdvertsParams,
                                                viewType As IMediaSr.LogAdvertBreaksInformationEnum) _
            As Task(Of ObjectResult(Of LogAdvertInformationResult))

        ''' <summary>
        ''' This is the only member that takes a CancellationToken or a ProgressClass, so it is the
        ''' one long read that a caller can cancel and watch while it runs.
        ''' </summary>
        Function ReadLogAdvertSchedulingAchievedInformation(stationId As Integer,
                                                            searchParams As MyriadDatabaseCore6.Adverts.ReadAdvertsParams,
                                                            progress As ProgressClass,
                                                            ct As CancellationToken) As Task(Of ObjectResult(Of List(Of AdvertReportDay)))

        ''' <summary>
        ''' This is a synchronous yes or no check. Its asynchronous counterpart,
        ''' ReadMediaItemFutureMoves, returns the full list.
        ''' </summary>
        Function ReadMediaItemHasFutureMoves(mediaId As Integer) As BooleanResult

        Function ReadMediaItemFutureMoves(mediaId As Integer, attributesStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))

        ''' <summary>
        ''' Future moves are addressed by an integer reference here and in the delete and
        ''' status-update members, not by media id.
        ''' </summary>
        Function ReadMediaItemFutureMove(reference As Integer) As Task(Of ObjectResult(Of MediaItemFutureMove))

        Function ReadMediaItemFutureMoveInfo(mediaId As Integer,
                                             mediaItemType As MediaItemTypes,
                                             attributesStationId As Integer?) As Task(Of MyriadMedia.MediaItemFutureMoveInfoResult)

        ''' <summary>
        ''' WriteMediaItemFutureMove returns a BooleanResult, while WriteNewMediaItemFutureMove
        ''' returns an IntegerResult. The integer is what later calls use as the reference.
        ''' </summary>
        Function WriteMediaItemFutureMove(futureMove As MediaItemFutureMove) As Task(Of BooleanResult)

        Function WriteNewMediaItemFutureMove(futureMove As MediaItemFutureMove) As Task(Of IntegerResult)

        Function DeleteMediaItemFutureMove(reference As Integer) As Task(Of BooleanResult)

        Function UpdateMediaItemFutureMoveStatus(reference As Integer, status As FutureMoveStatusEnum) As Task(Of BooleanResult)

        ''' <summary>
        ''' attributeStationId is nullable here but required in ReadStationMediaItemFutureMoves,
        ''' which also takes a cutoff date.
        ''' </summary>
        Function ReadPendingStationMediaItemFutureMoves(attributeStationId As Integer?) _
            As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))

        Function ReadStationMediaItemFutureMoves(attributeStationId As Integer, itemsOnOrBeforeDateUtc As Date) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))

        Function RunMediaFutureMovesReport(params As Reports.Media.MediaFutureMovesReport.MediaFutureMovesReportParams) _
            As Task(Of ObjectResult(Of List(Of ReportItem)))

        ''' <summary>
        ''' moveFromCategoryNumber is passed alongside AddItemToDeckActionEnum. The action value
        ''' decides its role.
        ''' </summary>
        Function AddMediaItemToDeck(mediaId As Integer,
                                    actualStationId As Integer,
                                    newCategoryNumber As Integer,
                                    action As AddItemToDeckActionEnum,
                                    moveFromCategoryNumber As Integer) As Task(Of BooleanResult)

        Function ReadMediaPacketsForItem(stationId As Integer, mediaId As Integer) As Task(Of ObjectResult(Of List(Of ReadMediaPacketsForItemResult)))

        ''' <summary>
        ''' This takes the same filters as ReadAllMediaPacketsViewModel. The two differ only in
        ''' returning MediaPacket versus MediaPacketViewModel.
        ''' </summary>
        Function ReadAllMediaPackets(stationId As Integer,
                                     itemType As MediaItemTypes?,
                                     categoryNumber As Integer?,
                                     readPacketItems As Boolean) As Task(Of ObjectResult(Of List(Of MediaPacket)))

        ''' <summary>
        ''' MediaPacketInfo is the header form. ReadMediaPacket returns the full MediaPacket for the
        ''' same reference.
        ''' </summary>
        Function ReadMediaPacketInfo(packetReference As Integer) As Task(Of ObjectResult(Of MediaPacketInfo))

        Function ReadMediaPacket(packetReference As Integer) As Task(Of ObjectResult(Of MediaPacket))

        Function ReadAllMediaPacketsViewModel(stationId As Integer,
                                              itemType As MediaItemTypes?,
                                              categoryNumber As Integer?,
                                              readPacketItems As Boolean) As Task(Of ObjectResult(Of List(Of MediaPacketViewModel)))

        Function ReadMediaPacketViewModel(packetReference As Integer) As Task(Of ObjectResult(Of MediaPacketViewModel))

        ''' <summary>
        ''' This returns an IntegerResult, which makes it usable for new packets whose reference is
        ''' not yet known.
        ''' </summary>
        Function WriteMediaPacketInfo(packet As MediaPacketInfo) As Task(Of IntegerResult)

        Function AddItemToMediaPacket(stationId As Integer, item As MediaPacketItem) As Task(Of IntegerResult)

        ''' <summary>
        ''' Removal takes the packet info object and a media id. Adding takes a stationId and a
        ''' MediaPacketItem, so the two calls are not symmetric.
        ''' </summary>
        Function RemoveItemFromMediaPacket(packet As MediaPacketInfo, mediaId As Integer) As Task(Of BooleanResult)

        Function UpdateMediaPacketItemPlayTargetAndCount(item As MediaPacketItem) As Task(Of BooleanResult)

        ''' <summary>
        ''' The required item type and category are passed explicitly, together with the MediaItem
        ''' itself and a station.
        ''' </summary>
        Function EnsureMediaItemIsCorrectCategory(item As MediaItem,
                                                  stationId As Integer,
                                                  requiredItemType As MediaItemTypes,
                                                  requiredCategory As Integer) As Task(Of BooleanResult)

        Function DeleteMediaPacket(packetReference As Integer) As Task(Of BooleanResult)

        Function ClearDeckItemPlayCount(stationId As Integer, mediaId As Integer, categoryNumber As Integer) As Task(Of BooleanResult)

        ''' <summary>
        ''' The nullable ignoreMediaId is passed with the reference string, and the result is a list
        ''' because several ids may carry the same external reference.
        ''' </summary>
        Function ReadMediaIdsByExternalReferenceAsync(externalReference As String,
                                                      ignoreMediaId As Integer?) As Task(Of ObjectResult(Of List(Of Integer)))

        Function SetMediaItemExternalReferenceAsync(mediaId As Integer, externalReference As String) As Task(Of BooleanResult)

        ''' <summary>
        ''' This takes a whole MediaItem, not an id, and returns a suggested reference string.
        ''' </summary>
        Function GetMediaItemSuggestedUniqueExternalReferenceAsync(item As MediaItem) As Task(Of StringResult)

        ''' <summary>
        ''' This overload returns a single image as raw bytes. ReadMediaImageWithParams carries the
        ''' same inputs plus an image number in a ReadMediaImageParams object.
        ''' </summary>
        Function ReadMediaImage(mediaId As Integer, imageType As MediaImage.ImageTypeEnum) As ObjectResult(Of Byte())

        Function ReadMediaImageWithParams(params As ReadMediaImageParams) As ObjectResult(Of Byte())

        ''' <summary>
        ''' This returns one byte array per image of the requested type.
        ''' </summary>
        Function ReadMediaImages(mediaId As Integer, imageType As MediaImage.ImageTypeEnum) As ObjectResult(Of List(Of Byte()))

        Function ReadMediaImageInfo(mediaId As Integer, imageNumber As Integer) As ObjectResult(Of MediaImage)

        ''' <summary>
        ''' This returns image metadata as MediaImage objects rather than bytes. firstOnly limits
        ''' the list.
        ''' </summary>
        Function ReadMediaImagesInfo(mediaId As Integer, firstOnly As Boolean) As ObjectResult(Of List(Of MediaImage))

        ''' <summary>
        ''' This is a synchronous import taking an explicit image number. The matching removal,
        ''' RemoveMediaImageAsync, is asynchronous.
        ''' </summary>
        Function ImportMediaImageFromStaging(filename As String,
                                             mediaId As Integer,
                                             imageNumber As Integer) As ObjectResult(Of MediaImage)

        Function RemoveMediaImageAsync(mediaId As Integer, imageNumber As Integer) As Task(Of BooleanResult)

        ''' <summary>
        ''' Copy, move and delete share a Double callerReference parameter. Copy and move take a
        ''' source and a destination id.
        ''' </summary>
        Function CopyMediaItem(sourceMediaId As Integer,
                               destMediaId As Integer,
                               callerReference As Double) As Task(Of BooleanResult)

        Function MoveMediaItem(sourceMediaId As Integer,
                               destMediaId As Integer,
                               callerReference As Double) As Task(Of BooleanResult)

        Function DeleteMediaItem(mediaId As Integer,
                                 flags As WriteMediaItemFlags,
                                 callerReference As Double) As Task(Of BooleanResult)

        ''' <summary>
        ''' This is the params-object form of DeleteMediaItem, taking Media.DeleteItemParams in
        ''' place of WriteMediaItemFlags.
        ''' </summary>
        Function DeleteMediaItemWithParams(mediaId As Integer,
                                           params As Media.DeleteItemParams,
                                           callerReference As Double) As Task(Of BooleanResult)

        Function RemoveMediaItemContent(mediaId As Integer) As Task(Of BooleanResult)

        ''' <summary>
        ''' This shares MediaItemAdditionalInfoEnum with the readers and WriteMediaItemFlags with
        ''' DeleteMediaItem.
        ''' </summary>
        Function WriteMediaItem(mediaItem As MediaItem,
                                additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum,
                                flags As WriteMediaItemFlags) As Task(Of BooleanResult)

        ''' <summary>
        ''' The synchronous import returns the resulting MediaItem. ImportMediaFileFromStagingByTask
        ''' takes the same arguments plus callbackId and returns a GuidResult instead.
        ''' </summary>
        Function ImportMediaFileFromStaging(filename As String,
                                            mediaId As Integer,
                                            params As ImportMediaFileParams) As Task(Of ObjectResult(Of MediaItem))

        Function ImportTransportFileFromStaging(filename As String,
                                                mediaId As Integer,
                                                params As ImportTransportFileParams) As Task(Of ObjectResult(Of MediaItem))

        Function ImportMediaFileFromStagingByTask(filename As String,
                                                  mediaId As Integer,
                                                  params As ImportMediaFileParams,
                                                  callbackId As Integer) As Task(Of GuidResult)

        Function ImportTransportFileFromStagingByTask(filename As String,
                                                      mediaId As Integer,
                                                      params As ImportTransportFileParams,
                                                      callbackId As Integer) As Task(Of GuidResult)

        ''' <summary>
        ''' The audio replacement comes in the same pair of forms: a direct MediaItem result, or
        ''' ReplaceMediaItemAudioFromStagingByTask with a callbackId.
        ''' </summary>
        Function ReplaceMediaItemAudioFromStaging(mediaId As Integer, filename As String) As Task(Of ObjectResult(Of MediaItem))

        Function ReplaceMediaItemAudioFromStagingByTask(mediaId As Integer,
                                                        filename As String,
                                                        callbackId As Integer) As Task(Of GuidResult)

        Function ReadMassChangeMediaDisplayInfo(attributesStationId As Integer) As Task(Of ObjectResult(Of MassChangeMediaDisplayInfo))

        ''' <summary>
        ''' This takes the same MassChangeMediaParams as MassChangeMediaByTask, so the check and the
        ''' change can be run on one params object.
        ''' </summary>
        Function PreMassChangeCheck(attributesStationId As Integer, params As MassChangeMediaParams) As Task(Of BooleanResult)

        Function MassChangeMediaByTask(attributesStationId As Integer, params As MassChangeMediaParams, callbackId As Integer) As Task(Of GuidResult)

        ''' <summary>
        ''' This returns CopyResult directly, not a wrapped result. MassCopyMediaItemAttributes
        ''' returns the same type for a list of ids.
        ''' </summary>
        Function CopyMediaItemAttributes(mediaItem As MediaItem,
                                         selectedAttributes As List(Of AttributeTypeInfo.AttributesTypeEnum),
                                         sourceStationId As Integer,
                                         destStationIds As List(Of Integer)) As Task(Of MyriadDatabaseCore6.MediaItemAttributeCopier.CopyResult)

        Function MassCopyMediaItemAttributes(mediaIds As List(Of Integer),
                                              selectedAttributes As List(Of AttributeTypeInfo.AttributesTypeEnum),
                                              sourceStationId As Integer,
                                              destStationIds As List(Of Integer)) As Task(Of MyriadDatabaseCore6.MediaItemAttributeCopier.CopyResult)

        Function EmptyRecycleBin() As Task(Of BooleanResult)

        ''' <summary>
        ''' Track ids in this block are Integer. RequestPoolPreviewUrl and ImportPoolTrackByTask
        ''' take Long ids instead.
        ''' </summary>
        Function RequestPoolTrackInfo(poolTrackId As Integer) As Task(Of ObjectResult(Of TrackListingBase))

        ''' <summary>
        ''' All three paging arguments are nullable, so any of them can be omitted.
        ''' </summary>
        Function RequestPoolLatestTracksByDatePaged(startDate As Date?, page As Integer?, count As Integer?) As Task(Of ObjectResult(Of List(Of TrackDay)))

        Function RequestPoolQuickSearch(query As String, params As MyriadDatabaseCore6.MyriadMedia.PoolSearchParams) As Task(Of ObjectResult(Of QuickSearchResponse))

        Function RequestPoolPreviewUrl(titleId As Long) As Task(Of StringResult)

        Function ImportPoolTrackByTask(trackId As Long,
                                       mediaId As Integer,
                                       params As MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams,
                                       callbackId As Integer) As Task(Of GuidResult)

        ''' <summary>
        ''' The Ilm members take an IlmTrackIdentifier rather than a plain number, and the search
        ''' returns AssetsResultDto objects.
        ''' </summary>
        Function RequestIlmUserInfo() As Task(Of ObjectResult(Of IlmClient.UserInfo))

        Function RequestIlmTrackInfo(ilmId As IlmTrackIdentifier) As Task(Of ObjectResult(Of AssetsResultDto))

        Function RequestIlmTrackSearch(query As String, params As SearchCommercialParameters _
                                       ) As Task(Of ObjectResult(Of List(Of AssetsResultDto)))

        Function ImportIlmTrackByTask(ilmId As IlmTrackIdentifier,
                                      mediaId As Integer,
                                      params As MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams,
                                      callbackId As Integer) As Task(Of GuidResult)

        ''' <summary>
        ''' startMediaId and attributesStationId go with the URL, and the result is a GuidResult
        ''' like the other ByTask members.
        ''' </summary>
        Function InstallMediaPackFromURLByTask(startMediaId As Integer,
                                       url As String,
                                       attributesStationId As Integer,
                                       callbackId As Integer) As Task(Of GuidResult)

        ''' <summary>
        ''' Personal and shared jumps each have a read and write pair of the same List(Of
        ''' MediaJumpItem) shape.
        ''' </summary>
        Function ReadPersonalMediaJumps() As Task(Of ObjectResult(Of List(Of MediaJumpItem)))

        Function ReadSharedMediaJumps() As Task(Of ObjectResult(Of List(Of MediaJumpItem)))

        Function WritePersonalMediaJumps(jumps As List(Of MediaJumpItem)) As Task(Of BooleanResult)

        Function WriteSharedMediaJumps(jumps As List(Of MediaJumpItem)) As Task(Of BooleanResult)

        Function ReadMediaUsedByReport(mediaId As Integer) As Task(Of ObjectResult(Of List(Of ReportItem)))

        ''' <summary>
        ''' fullDetails appears on both statistics readers. The advanced one returns ReportItem rows
        ''' rather than a MediaStatistics object.
        ''' </summary>
        Function ReadMediaStatistics(fullDetails As Boolean) As Task(Of ObjectResult(Of MediaStatistics))

        Function ReadAdvancedMediaStatistics(fullDetails As Boolean) As Task(Of ObjectResult(Of List(Of ReportItem)))

        Function ReadStationsItemAllAttributesCounts(stationId As Integer) As Task(Of ObjectResult(Of List(Of ItemCountByAttributeStructure)))

        Function ReadStationsItemCountsByAttribute(stationId As Integer,
                                                   params As ReadStationsItemCountsByAttributesParams) As Task(Of ObjectResult(Of List(Of ItemCountByAttributeStructure)))

        ''' <summary>
        ''' includeRecycledMedia decides whether recycled items count toward the total TimeSpan.
        ''' </summary>
        Function ReadMediaTotalDuration(includeRecycledMedia As Boolean) As Task(Of TimeSpanResult)

        Function ParseCueFileContents(params As ParseCueFileParams) As Task(Of ObjectResult(Of List(Of MediaNowPlayingItem)))

        ''' <summary>
        ''' This is a synchronous call taking only a media id.
        ''' </summary>
        Function NormaliseMediaItem(mediaId As Integer) As BooleanResult

        ''' <summary>
        ''' Both summary members return MediaImportSummary. This one works from a list of
        ''' MediaImportItem, while GetImportItemsSummary works from a filename.
        ''' </summary>
        Function GetMediaImportDestinationSummary(stationId As Integer,
                                                  items As List(Of MediaImportItem),
                                                  settings As RemoteMediaImporterSettings) As Task(Of ObjectResult(Of MediaImportSummary))

        Function GetImportItemsSummary(stationId As Integer,
                                       filename As String,
                                       settings As RemoteMediaImporterSettings) As Task(Of ObjectResult(Of MediaImportSummary))

        ''' <summary>
        ''' This takes the same stationId, items and settings as GetMediaImportDestinationSummary,
        ''' so a summary can be produced before the import runs.
        ''' </summary>
        Function RunMediaImport(stationId As Integer,
                                items As List(Of MediaImportItem),
                                settings As RemoteMediaImporterSettings) As Task(Of BooleanResult)

        ''' <summary>
        ''' The report names returned here feed GetMediaImportReportFile, which reads one report by
        ''' station and filename.
        ''' </summary>
        Function GetMediaImportReportFilenames(stationId As Integer) As Task(Of ObjectResult(Of List(Of String)))

        Function GetMediaImportReportFile(stationId As Integer, filename As String) As Task(Of ObjectResult(Of String))

        ''' <summary>
        ''' This groups the inputs of ReadMediaImageWithParams. Its properties have public setters,
        ''' so it can be filled through either constructor or by setting properties.
        ''' </summary>
        Class ReadMediaImageParams
            ''' <summary>
            ''' The parameterless constructor leaves MediaId and ImageNumber at 0 and ImageType at
            ''' the enum's zero value.
            ''' </summary>
            Public Sub New()

            End Sub

            Public Sub New(mediaId As Integer,
                           imageType As MediaImage.ImageTypeEnum,
                           Optional ByVal imageNumber As Integer? = Nothing)

                Me.MediaId = mediaId
                Me.ImageType = imageType
                ' GetValueOrDefault maps an omitted or Nothing image number to 0. For example,
                ' New(5, t) sets ImageNumber to 0, and New(5, t, 3) sets it to 3. Because the
                ' property is a plain Integer, an explicit 0 and an omitted value cannot be told
                ' apart afterwards.
                Me.ImageNumber = imageNumber.GetValueOrDefault()

            End Sub

            Public Property MediaId As Integer
            Public Property ImageType As ImageTypeEnum
            Public Property ImageNumber As Integer

        End Class

        ''' <summary>
        ''' This is the view selector for ReadLogAdvertBreaksInformation. Its values start at 101,
        ''' not 0, so a default or uninitialised value of this enum matches neither member.
        ''' </summary>
        Enum LogAdvertBreaksInformationEnum
            ''' <summary>
            ''' The System.ComponentModel Description attribute carries the display text for each
            ''' member, separate from its identifier.
            ''' </summary>
            <Description("Number of Advert Breaks in Log")>
            BreaksInLog = 101
            <Description("Number of Adverts in Log")>
            AdvertsInLog = 102
        End Enum


    End Interface

End Namespace
