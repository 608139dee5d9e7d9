' Declares the contract a SignalR client uses to drive a playout station: settings and database
' reads, station selection, sign-in, quick play and favourites, audio engine control, log editing,
' on-air control, smart info, splits, split player, minimal player feeds and social messages. It
' inherits IMediaEngineManager, so an implementer also carries the media engine members. Most
' calls return a Task of a result type; a few settings, station, audio engine and smart info calls
' return their result directly. Several members come as start/stop or register/unregister pairs,
' and the nested classes are the payload-carrying results that some of these calls return.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports Newtonsoft.Json.Linq

Namespace Connections.SignalR
''' <summary>
''' Every member returns a ResultBase-style wrapper rather than throwing, so callers check the
''' result's success state before reading its payload.
''' </summary>
Public Interface IPlayoutManager
    Inherits IMediaEngineManager

#Region " Classes "

    ''' <summary>
    ''' Plain settings holder with no logic, returned inside an ObjectResult by GetSettings.
    ''' </summary>
    Class Settings
        Public Property ProfileName As String
        Public Property Guid As Guid
        Public Property MediaEnginePlayersType As MyriadMediaEngineCore6.MediaEngine.PlayerTypeEnum
        Public Property MultiStationMode As Boolean
        Public Property MediaEngineInstanceGuid As Guid
        ''' <summary>
        ''' Uses the same QaeModeEnum type that QaeChangeMode accepts.
        ''' </summary>
        Public Property ForceQaeMode As DbCoreShared.QaeModeEnum
        Public Property OnAirControlSettings As PlayoutSettingsCore.OnAirControlSettings
    End Class

    ''' <summary>
    ''' Success carries the two clock values; each failure constructor leaves both of them Nothing.
    ''' </summary>
    Class CurrentTimeResult
        Inherits ResultBase

        ''' <summary>
        ''' Nullable, so a failed result shows no time rather than DateTime.MinValue.
        ''' </summary>
        Public Property CurrentTimeUtc As DateTime?
        Public Property CurrentTimeLocal As DateTime?

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Unlike the split result classes, the message is assigned to FailMessage after the
        ''' parameterless base constructor runs, not passed to a base constructor.
        ''' </summary>
        Public Sub New(failMessage As String)
            MyBase.New()
            MyBase.FailMessage = failMessage
        End Sub

        ''' <summary>
        ''' The exception is handed to the base class, which owns how it becomes failure
        ''' information.
        ''' </summary>
        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

    End Class

    ''' <summary>
    ''' Result returned from ReadSplitGroupInformation
    ''' </summary>
    Class ReadSplitGroupInformationResult
        Inherits ResultBase

        ''' <summary>
        ''' No constructor creates these lists, so they stay Nothing until the implementer assigns
        ''' them; a failure result leaves both Nothing.
        ''' </summary>
        Public Property GroupRanges As List(Of MyriadCore6.Splits.SplitGroupRange)
        Public Property Groups As List(Of MyriadCore6.Splits.SplitGroup)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Public Sub New(failMessage As String)
            ' Passes Nothing as the second base argument, so only the message describes the
            ' failure.
            MyBase.New(failMessage, Nothing)
        End Sub

    End Class

    ''' <summary>
    ''' Follows the same three-constructor pattern as ReadSplitGroupInformationResult, with the
    ''' single Breaks list as its payload.
    ''' </summary>
    Class ReadSplitBreakLengthsResult
        Inherits ResultBase

        ''' <summary>
        ''' Filled by ReadSplitBreakLengths for the dates it was given; it remains Nothing if no
        ''' constructor or caller sets it.
        ''' </summary>
        Public Property Breaks As List(Of MyriadCore6.Splits.SplitBreak)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Public Sub New(failMessage As String)
            MyBase.New(failMessage, Nothing)
        End Sub

    End Class

#End Region

#Region " Admin (CORE) "

    Function GetSettings() As ObjectResult(Of Settings)

#End Region

#Region " Database I/O "

    ''' <summary>
    ''' Along with DatabaseGetSettings, this returns its result directly rather than as a Task.
    ''' </summary>
    Function DatabaseGetDescription() As ObjectResult(Of DatabaseDescription)

    Function DatabaseGetSettings() As ObjectResult(Of DatabaseSettings)

#End Region

#Region " Stations "

    ''' <summary>
    ''' Unlike StationGetSelectedInformation, this lists every open station and is asynchronous.
    ''' </summary>
    Function StationGetOpenStations() As Task(Of ObjectResult(Of List(Of StationInfo)))

    Function GetCurrentTime() As Task(Of CurrentTimeResult)

    ''' <summary>
    ''' StationSelect and StationSelectBySplitExternalReference both return a plain BooleanResult,
    ''' while ChangeStation takes the same kind of id but is asynchronous.
    ''' </summary>
    Function StationSelect(stationId As Integer) As BooleanResult

    Function StationSelectBySplitExternalReference(externalReference As String) As BooleanResult

    Function StationGetSelectedInformation() As ObjectResult(Of StationInfo)

    Function StationGetSelectedEnablerCodeInfo() As Task(Of ObjectResult(Of MyriadDatabaseCore6.Stations.StationEnablerCodeInfo))

    Function StationGetSelectedSettings() As ObjectResult(Of StationSettings)

#End Region

#Region " User "

    Function ChangeStation(stationId As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' The password argument is passed under the name passwordMd5; AuthenticateWithApplicationType
    ''' adds the client application type to the same two credentials.
    ''' </summary>
    Function Authenticate(username As String, passwordMd5 As String) As Task(Of BooleanResult)

    Function AuthenticateWithApplicationType(username As String, passwordMd5 As String, appType As MyriadCore6.Connections.ClientApplicationTypeEnum) As Task(Of BooleanResult)

    Function GetCurrentUser() As ObjectResult(Of MyriadUser)

    Function MediaReadImage(mediaId As Integer, imageType As MyriadMediaEngineCore6.MediaImage.ImageTypeEnum) As ObjectResult(Of Byte())

    ''' <summary>
    ''' QuickPlayMediaItem and QuickCueMediaItem share one signature and both return an
    ''' IntegerResult instead of a BooleanResult.
    ''' </summary>
    Function QuickPlayMediaItem(mediaId As Integer, params As QuickPlayParams) As Task(Of IntegerResult)

    Function QuickCueMediaItem(mediaId As Integer, params As QuickPlayParams) As Task(Of IntegerResult)

    Function FavouritesGetCurrentSet() As Task(Of ObjectResult(Of FavouritesSet))
    Function FavouritesGetSetsList(setsType As DbCoreShared.FavouritesTypeEnum) As Task(Of ObjectResult(Of FavouritesSetList))
    Function FavouritesReadSet(setsType As DbCoreShared.FavouritesTypeEnum, title As String) As Task(Of ObjectResult(Of FavouritesSet))
    ''' <summary>
    ''' Takes both the favourite slot index and the media id, with the play mode from
    ''' FavouritesPreferences.
    ''' </summary>
    Function FavouritesPlayItem(favouriteIndex As Integer, mediaId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of IntegerResult)
    Function FavouritesCueItem(favouriteIndex As Integer, mediaId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of IntegerResult)
    ''' <summary>
    ''' Split group favourites are addressed by group id alone and return only success or failure.
    ''' </summary>
    Function FavouritesPlaySplitGroup(groupId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of BooleanResult)
    Function FavouritesCueSplitGroup(groupId As Integer, playMode As FavouritesPreferences.PlayModeEnum) As Task(Of BooleanResult)
    Function FavouritesSetItem(setType As DbCoreShared.FavouritesTypeEnum, title As String, favouriteIndex As Integer, mediaId As Integer) As Task(Of BooleanResult)

#End Region

#Region " QNXT Audio Engine "

    ''' <summary>
    ''' QaeStartEvents and QaeStopEvents are a synchronous pair, while the other audio engine calls
    ''' return a Task.
    ''' </summary>
    Function QaeStartEvents() As BooleanResult

    Function QaeStopEvents() As BooleanResult

    Function QaeGetState() As Task(Of ObjectResult(Of QaeState))

    Function QaeGo() As Task(Of BooleanResult)

    Function QaeChangeMode(mode As DbCoreShared.QaeModeEnum) As Task(Of BooleanResult)

    ''' <summary>
    ''' Parameter-object form of QaeChangeMode, taking IQae.ChangeModeParams instead of a single
    ''' mode value.
    ''' </summary>
    Function QaeChangeModeParams(params As IQae.ChangeModeParams) As Task(Of BooleanResult)

    Function QaeRequestCueItem(itemIndex As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' Unlike QaeRequestCueItem, a play request also carries a QaeGoReasonEnum value.
    ''' </summary>
    Function QaeRequestPlayItem(itemIndex As Integer, reason As QnxtAudioEngine.QaeGoReasonEnum) As Task(Of BooleanResult)

    Function QaeDumpItem(itemIndex As Integer, dumpType As QaeBase.DumpTypeEnum) As Task(Of BooleanResult)

    Function QaeToggleItemChainType(itemIndex As Integer) As Task(Of BooleanResult)

    Function QaeGetCurrentItems() As ObjectResult(Of QaeItems)

    ''' <summary>
    ''' Only the start call names a destination location; QaeCancelSmartTransfer and
    ''' QaeCompleteSmartTransfer take no arguments.
    ''' </summary>
    Function QaeStartSmartTransfer(destinationLocationId As Integer) As Task(Of BooleanResult)

    Function QaeCancelSmartTransfer() As Task(Of BooleanResult)

    Function QaeCompleteSmartTransfer() As Task(Of BooleanResult)
#End Region

#Region " Log "

    ''' <summary>
    ''' Bounds are LogItemSequence values, whereas LogReadDisplayItemsForHours takes integer
    ''' sequence bases and can fill missing sequences.
    ''' </summary>
    Function LogReadDisplayItems(startSequence As LogItemSequence, endSequence As LogItemSequence) As Task(Of ObjectResult(Of ILog.ReadDisplayItemsResult))

    ''' <summary>
    ''' Read all log items for a period of hours
    ''' </summary>
    '''<param name="startSequenceBase"></param>
    '''<param name="endSequenceBase"></param>
    '''<param name="populateMissingSequences"></param>
    ''' <returns></returns>
    Function LogReadDisplayItemsForHours(startSequenceBase As Integer, endSequenceBase As Integer, populateMissingSequences As Boolean) As Task(Of ObjectResult(Of LogItems))

    ''' <summary>
    ''' Set the specified item to the newly specified Chain Type
    ''' </summary>
    ''' <param name="itemSequence"></param>
    ''' <param name="newChainType"></param>
    Function LogSetItemChainType(itemSequence As LogItemSequence, newChainType As LogItemChainTypeEnum) As Task(Of BooleanResult)

    ''' <summary>
    ''' Delete a log item - optionally soft-deleting or deleting voice link automatically
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <param name="softDelete"></param>
    ''' <param name="deleteVoiceLink"></param>
    ''' <returns></returns>
    Function LogDeleteLogItem(reference As Integer, softDelete As Boolean, deleteVoiceLink As Boolean) As Task(Of BooleanResult)

    ''' <summary>
    ''' Attempt to restore a deleted log item
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <returns></returns>
    Function LogRestoreLogItem(reference As Integer) As Task(Of BooleanResult)

#End Region

#Region " OnAirControl "

    ''' <summary>
    ''' Status, request and release make up the on-air control group; request and release report
    ''' only success or failure.
    ''' </summary>
    Function OnAirControlGetStatus() As Task(Of ObjectResult(Of StatusEnum))

    Function OnAirControlRequest() As Task(Of BooleanResult)

    Function OnAirControlRelease() As Task(Of BooleanResult)

#End Region

#Region " Smart Info "

    Function SmartInfoGetCurrentItem() As ObjectResult(Of SmartInfo.SmartInfoItem)

    Function SmartInfoGetCurrentWeather() As ObjectResult(Of SmartInfo.Weather.WeatherReport)

    Function SmartInfoGetCurrentTraffic() As ObjectResult(Of SmartInfo.Traffic.TrafficReport)

    ''' <summary>
    ''' The custom report is chosen by tab number, while weather and traffic take no argument.
    ''' </summary>
    Function SmartInfoGetCurrentCustomReport(tabNumber As Integer) As ObjectResult(Of SmartInfo.Custom.CustomTabReport)

#End Region

#Region " Splits "

    Function SplitsGetSplitStatus() As Task(Of ObjectResult(Of MyriadCore6.Connections.SplitStatus))

    ''' <summary>
    ''' The controller and slave registrations take the same SplitsRegisterInformation type and each
    ''' has a matching parameterless unregister call.
    ''' </summary>
    Function SplitsRegisterAsController(info As MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager.SplitsRegisterInformation) As Task(Of BooleanResult)

    Function SplitsUnRegisterAsController() As Task(Of BooleanResult)

    Function SplitsRegisterAsSlave(info As MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager.SplitsRegisterInformation) As Task(Of BooleanResult)

    Function SplitsUnRegisterAsSlave() As Task(Of BooleanResult)

    ''' <summary>
    ''' Group and break actions arrive as event-args objects.
    ''' </summary>
    Function SplitsPerformSplitGroupAction(e As SplitGroupActionEventArgs) As Task(Of BooleanResult)
    Function SplitsPerformSplitBreakAction(e As SplitBreakActionEventArgs) As Task(Of BooleanResult)

    Function SplitsSetSplitStatus(e As MyriadCore6.Connections.SplitStatus) As Task(Of BooleanResult)

    ''' <summary>
    ''' Group and break notifications use the MyriadNetwork event-args types.
    ''' </summary>
    Function SplitsSplitGroupNotification(e As MyriadPlayoutCore6.Connections.MyriadNetwork.SplitGroupNotificationEventArgs) As Task(Of BooleanResult)

    Function SplitsSplitBreakNotification(e As MyriadPlayoutCore6.Connections.MyriadNetwork.SplitBreakNotificationEventArgs) As Task(Of BooleanResult)

#End Region

#Region " SplitPlayer "

    Function ReadSplitGroupInformation() As Task(Of ReadSplitGroupInformationResult)
    ''' <summary>
    ''' Takes a list of break dates and returns a ReadSplitBreakLengthsResult whose Breaks list
    ''' holds the matching lengths.
    ''' </summary>
    Function ReadSplitBreakLengths(breakDates As List(Of DateTime)) As Task(Of ReadSplitBreakLengthsResult)
    ''' <summary>
    ''' SplitPlayerStartEvents and SplitPlayerStopEvents form an asynchronous pair, unlike the
    ''' synchronous audio engine event pair.
    ''' </summary>
    Function SplitPlayerStartEvents() As Task(Of BooleanResult)
    Function SplitPlayerStopEvents() As Task(Of BooleanResult)
    Function ReadCurrentSplitPlayerBreaks() As Task(Of ObjectResult(Of List(Of AdvertBreaks.AdvertBreak)))

#End Region

#Region " MinimalPlayer "

    ''' <summary>
    ''' The awaitCompletion flag is passed alongside the item list.
    ''' </summary>
    Function SetCurrentAndNextLogItems(currentItems As List(Of LogItem), awaitCompletion As Boolean) As Task(Of BooleanResult)
    Function SetCurrentShowInformation(info As MyriadCore6.NowPlaying.ShowInformation) As Task(Of BooleanResult)

#End Region

#Region " Social Media "

    ''' <summary>
    ''' Send a social media message
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <param name="message"></param>
    ''' <param name="source"></param>
    ''' <returns></returns>
    Function SendSocialMessage(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of BooleanResult)

#End Region

End Interface
End Namespace
