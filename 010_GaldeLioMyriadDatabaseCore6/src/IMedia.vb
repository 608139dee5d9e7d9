' Defines the media-item operations that callers can use without depending on a concrete store:
' reading items singly, by ID range or by ID list, writing and deleting them, resolving file
' names, finding free IDs, managing external references, searching, and listing artist groups.
' Synchronous members return values directly, while the Async ones return Tasks, some wrapping
' results in ObjectResult or BooleanResult. Search results come back in the nested
' SearchMediaResults class, which is marked for data-contract serialization.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadPublicData.Core.File
Imports System.Runtime.Serialization

''' <summary>
''' I needed an interface to MyriadMedia so I can strip MySQL from everything except MyriadMedia and I don't
''' have time to double check all the calls. The interface makes sure there are no compile errors and all functions are defined.
''' </summary>
Public Interface IMedia
    Function ReadItem(mediaId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, useReadCache As Boolean, silentMode As Boolean) As MediaItem
    Function ReadItem(mediaId As Integer, silentMode As Boolean) As MediaItem
    Function ReadEntireItem(mediaId As Integer, silentMode As Boolean) As MediaItem
    Function ReadItemsRangeAsync(firstMediaId As Integer, lastMediaId As Integer, attributesStationId As Integer, populateMissingSequences As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, silentMode As Boolean) As Task(Of MediaItems)
    ''' <summary>
    ''' Results come wrapped in ObjectResult rather than as bare MediaItems.
    ''' </summary>
    Function ReadItemsAsync(mediaIds As List(Of Integer), attributesStationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))
    Function GetItemFilename(mediaId As Integer, formatType As AudioFormat.FormatTypeEnum) As String
    Function FindFirstAvailableIdByItemType(itemType As MyriadItemTypes, isSweeper As Boolean, useReservationSystem As Boolean, silentMode As Boolean) As Integer
    Function ReadMediaIdsByExternalReferenceAsync(externalReference As String, ignoreMediaId As Integer?, silentMode As Boolean) As Task(Of List(Of Integer))
    Function SetItemExternalReferenceAsync(mediaId As Integer, externalReference As String, silentMode As Boolean) As Task(Of Boolean)
    Function GetSuggestedUniqueExternalReferenceAsync(item As MediaItem) As Task(Of String)
    ''' <summary>
    ''' Omitting additionalInfo passes Nothing, which for an enum parameter becomes its zero value,
    ''' and omitting flags asks for WriteMetadataToFile.
    ''' </summary>
    Function WriteItem(mediaItem As MediaItem, Optional additionalInfo As MediaItemAdditionalInfoEnum = Nothing, Optional flags As MyriadMedia.WriteMediaItemFlags = MyriadMedia.WriteMediaItemFlags.WriteMetadataToFile) As Boolean

    Function DeleteItemAsync(mediaId As Integer, progress As ProgressClass, flags As MyriadMedia.WriteMediaItemFlags) As Task(Of BooleanResult)
    Function ReadMediaRangeForId(mediaId As Integer) As MediaRange
    Function SearchMediaAsync(params As SearchMediaParams) As Task(Of SearchMediaResults)
    Function ReadAllArtistGroupsAsync(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))

    ''' <summary>
    ''' Only properties tagged DataMember are serialized by a data-contract serializer, so a new
    ''' property needs the attribute to be carried.
    ''' </summary>
    <DataContract> Class SearchMediaResults
        <DataMember> Property Items As MediaItems
        ''' <summary>
        ''' Stays 0 unless an implementation sets it.
        ''' </summary>
        <DataMember> Property NumberOfResultsLimitedTo As Integer = 0
    End Class

End Interface
