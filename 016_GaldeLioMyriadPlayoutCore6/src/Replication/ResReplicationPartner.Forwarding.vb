Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES

Namespace Replication

''' <summary>
''' The partner's database, directory, media, log and rules members, each passed on to the Remote
''' Edit Server through the client.
''' </summary>
Partial Public Class ResReplicationPartner

#Region " Database "

    Public Async Function OpenDatabaseAsync() As Task(Of BooleanResult) Implements IReplicationPartner.OpenDatabaseAsync
        Return Await _ResClient.OpenDatabaseAsync()
    End Function

#End Region

#Region " Directory "

    Public Async Function ReadDirectorySettingsAsync() As Task(Of ObjectResult(Of DirectorySettings)) Implements IReplicationPartner.ReadDirectorySettingsAsync
        Return Await _ResClient.ReadDirectorySettingsAsync()
    End Function

    Public Async Function WriteDirectorySettingsAsync(settings As DirectorySettings, params As IDirectorySr.WriteDirectorySettingsParams) As Task(Of BooleanResult) Implements IReplicationPartner.WriteDirectorySettingsAsync
        Return Await _ResClient.WriteDirectorySettingsAsync(settings, params)
    End Function

    Public Async Function ReadDirectoryElementsModifiedSinceAsync(elementType As DirectoryElementTypeEnum, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))) Implements IReplicationPartner.ReadDirectoryElementsModifiedSinceAsync
        Return Await _ResClient.ReadContactsModifiedSinceAsync(elementType, modifiedSinceUtc)
    End Function

    Public Async Function ReadContactInfosAsync(params As DirectoryDatabase.ReadContactsParams) As Task(Of ObjectResult(Of List(Of FilteredContact))) Implements IReplicationPartner.ReadContactInfosAsync
        Return Await _ResClient.ReadContactsAsync(New MyriadCore6.Connections.RES.IConnectionBase.ReadContactsParams With {.IncludeDeleted = If(params?.IncludeDeleted, False)})
    End Function

    Public Async Function ReadContactAsync(contactReference As Integer) As Task(Of ObjectResult(Of Contact)) Implements IReplicationPartner.ReadContactAsync
        Return Await _ResClient.ReadContactAsync(contactReference)
    End Function

    Public Async Function ReadContactByGuidAsync(contactGuid As Guid) As Task(Of ObjectResult(Of Contact)) Implements IReplicationPartner.ReadContactByGuidAsync
        Return Await _ResClient.ReadContactByGuidAsync(contactGuid)
    End Function

    Public Async Function WriteContactAsync(contact As Contact, params As DirectoryDatabase.WriteParams) As Task(Of IntegerResult) Implements IReplicationPartner.WriteContactAsync
        Return Await _ResClient.WriteContactAsync(contact, params)
    End Function

    Public Async Function ReadUserParametersAsync(contactReference As Integer) As Task(Of ObjectResult(Of DirectoryDatabase.UserParameters)) Implements IReplicationPartner.ReadUserParametersAsync
        Return Await _ResClient.ReadUserParametersAsync(contactReference)
    End Function

    Public Async Function WriteUserParametersAsync(params As DirectoryDatabase.UserParameters) As Task(Of BooleanResult) Implements IReplicationPartner.WriteUserParametersAsync
        Return Await _ResClient.WriteUserParametersAsync(params)
    End Function

    Public Async Function TombstoneContactAsync(reference As Integer, params As DirectoryDatabase.TombstoneParams) As Task(Of BooleanResult) Implements IReplicationPartner.TombstoneContactAsync
        Return Await _ResClient.TombstoneContactAsync(reference, params)
    End Function

    Public Async Function ReadContactCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements IReplicationPartner.ReadContactCategoriesAsync
        Return Await _ResClient.ReadContactCategoriesAsync()
    End Function

    Public Async Function ReadContactCategoriesLastModifiedDateAsync() As Task(Of DateTimeResult) Implements IReplicationPartner.ReadContactCategoriesLastModifiedDateAsync
        Return Await _ResClient.ReadContactCategoriesLastModifiedDateAsync()
    End Function

    Public Async Function WriteContactCategoriesAsync(categories As List(Of Category), setLastModifiedDateUtc As Date) As Task(Of BooleanResult) Implements IReplicationPartner.WriteContactCategoriesAsync
        Return Await _ResClient.WriteContactCategoriesAsync(categories, New IDirectorySr.WritePropertiesParams With {.LastModifiedDateUtc = setLastModifiedDateUtc})
    End Function

    Public Async Function ReadSecurityGroupsAsync() As Task(Of ObjectResult(Of List(Of SecurityGroup))) Implements IReplicationPartner.ReadSecurityGroupsAsync
        Return Await _ResClient.ReadSecurityGroupsAsync()
    End Function

    Public Async Function ReadSecurityGroupsLastModifiedDateAsync() As Task(Of DateTimeResult) Implements IReplicationPartner.ReadSecurityGroupsLastModifiedDateAsync
        Return Await _ResClient.ReadSecurityGroupsLastModifiedDateAsync()
    End Function

    Public Async Function WriteSecurityGroupsAsync(groups As List(Of SecurityGroup), setLastModifiedDateUtc As Date) As Task(Of BooleanResult) Implements IReplicationPartner.WriteSecurityGroupsAsync
        Return Await _ResClient.WriteSecurityGroupsAsync(groups, New IDirectorySr.WritePropertiesParams With {.LastModifiedDateUtc = setLastModifiedDateUtc})
    End Function

    Public Async Function ReadSecurityGroupPermissionsAsync(groupReference As Integer) As Task(Of ObjectResult(Of PermissionsList)) Implements IReplicationPartner.ReadSecurityGroupPermissionsAsync
        Return Await _ResClient.ReadSecurityGroupPermissionsAsync(groupReference)
    End Function

    Public Async Function WriteSecurityGroupPermissionsAsync(securityGroupReference As Integer, thePermissions As PermissionsList) As Task(Of BooleanResult) Implements IReplicationPartner.WriteSecurityGroupPermissionsAsync
        Return Await _ResClient.WriteSecurityGroupPermissionsAsync(securityGroupReference, thePermissions)
    End Function

#End Region

#Region " Media "

    Public Async Function SearchMediaAsync(params As SearchMediaParams) As Task(Of IMedia.SearchMediaResults) Implements IReplicationPartner.SearchMediaAsync
        Dim result = Await _ResClient.SearchMediaAsync(params)
        If result?.Result IsNot Nothing Then Return result.Result
        Return New IMedia.SearchMediaResults With {.FailMessage = result?.FailOrExceptionMessage}
    End Function

    Public Async Function DeleteMediaItemAsync(mediaId As Integer, params As DeleteItemParams, progress As ProgressClass) As Task(Of BooleanResult) Implements IReplicationPartner.DeleteMediaItemAsync
        Return Await _ResClient.DeleteMediaItemAsync(mediaId, params, 0)
    End Function

    Public Async Function ReadAllAdvertLinesAsync(mediaId As Integer, stationId As Integer?) As Task(Of ObjectResult(Of List(Of AdvertLine))) Implements IReplicationPartner.ReadAllAdvertLinesAsync
        Return Await _ResClient.ReadAllAdvertLinesAsync(mediaId, stationId)
    End Function

    Public Async Function ReadMediaItemFutureMovesAsync(mediaId As Integer, attributesStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove))) Implements IReplicationPartner.ReadMediaItemFutureMovesAsync
        Return Await _ResClient.ReadMediaItemFutureMovesAsync(mediaId, attributesStationId)
    End Function

    Public Async Function ReadMediaItemFileInfoAsync(mediaId As Integer) As Task(Of MyriadMedia.ReadMediaItemFileInfoResult) Implements IReplicationPartner.ReadMediaItemFileInfoAsync
        Return Await _ResClient.ReadMediaItemFileInfoAsync(mediaId)
    End Function

    Public Async Function ExportMediaItemTransportFileAsync(mediaId As Integer, params As MyriadMedia.ExportTransportFileParams, destFile As String) As Task(Of BooleanResult) Implements IReplicationPartner.ExportMediaItemTransportFileAsync
        Return Await _ResClient.DownloadMediaItemTransportFileAsync(mediaId, params, destFile)
    End Function

    Public Async Function ExportMediaItemFilesAsync(mediaId As Integer, progress As ProgressClass, destFolder As String) As Task(Of ObjectResult(Of List(Of String))) Implements IReplicationPartner.ExportMediaItemFilesAsync
        Return Await _ResClient.DownloadMediaItemFilesAsync(mediaId, progress, destFolder)
    End Function

    Public Async Function ImportMediaTransportFileAsync(mediaId As Integer, transportFileName As String, params As MyriadMedia.ImportTransportFileParams) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ImportMediaTransportFileAsync
        Return Await _ResClient.ImportTransportFileAsync(mediaId, transportFileName, params, Nothing)
    End Function

    ''' <summary>
    ''' Sends the item's audio from the files another partner exported into the folder.
    ''' </summary>
    Public Async Function ImportMediaItemFilesAsync(mediaId As Integer, tempFolder As String, params As MyriadMedia.ImportMediaFileParams, silentMode As Boolean) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ImportMediaItemFilesAsync
        Dim audioFile As String = Nothing
        If IO.Directory.Exists(tempFolder) Then
            audioFile = IO.Directory.GetFiles(tempFolder).FirstOrDefault(Function(f) Multimedia6.MultimediaMethods.GetAudioFormatTypeFromFileExtension(f) <> Multimedia6.AudioFormat.FormatTypeEnum.Unknown)
        End If
        If audioFile Is Nothing Then Return New ObjectResult(Of MediaItem)($"No audio file for media item {mediaId} in {tempFolder}")
        Return Await _ResClient.ImportMediaFileAsync(mediaId, audioFile, params, params?.Progress)
    End Function

#End Region

#Region " Log and rules "

    Public Async Function AddLogHourAsync(params As AddLogHourParams) As Task(Of BooleanResult) Implements IReplicationPartner.AddLogHourAsync
        Return Await _ResClient.AddLogHourAsync(params)
    End Function

    Public Async Function DeleteLogHoursAsync(params As MyriadLog.DeleteHoursParams) As Task(Of BooleanResult) Implements IReplicationPartner.DeleteLogHoursAsync
        Return Await _ResClient.DeleteHoursFromLogAsync(params)
    End Function

    Public Async Function ReadClockInfosAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockInfo))) Implements IReplicationPartner.ReadClockInfosAsync
        Return Await _ResClient.ReadClockInfosAsync(stationId, includeDeleted)
    End Function

    Public Async Function ReadStationRulesInformationAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of StationRulesInformation))) Implements IReplicationPartner.ReadStationRulesInformationAsync
        Return Await _ResClient.ReadStationRulesInformationAsync(stationId, includeDeleted)
    End Function

    Public Async Function ReadStationRulesAsync(rulesReference As Integer) As Task(Of ObjectResult(Of StationRules)) Implements IReplicationPartner.ReadStationRulesAsync
        Return Await _ResClient.ReadStationRulesAsync(rulesReference)
    End Function

    Public Async Function SetStationRulesAsDefaultAsync(stationId As Integer, rulesReference As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.SetStationRulesAsDefaultAsync
        Return Await _ResClient.SetStationRulesAsDefaultAsync(stationId, rulesReference)
    End Function

#End Region

End Class

End Namespace
