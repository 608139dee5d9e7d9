' Shared constants, enums and static helpers for the media engine. Item types are derived from
' media items, turned into display names, parsed back from text and sorted into playable,
' sweepable and media-item classes. Artist strings are split into separate names, and local data
' folders are located. The file also builds gRPC keepalive options and resolves a media item into
' one playable item or a list. The only shared state is one AppLog instance and two public flags
' that any caller can change.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports System.IO
Imports System.Windows.Media
Imports Grpc.Core

Public Class MediaEngCoreShared

    Public Const MYRIADPLAYOUT6_APPINSIGHTS_CONNSTRING As String = "InstrumentationKey=00000000-0000-0000-0000-000000000000;IngestionEndpoint=https://northeurope-2.in.applicationinsights.azure.com/;LiveEndpoint=https://northeurope.livediagnostics.monitor.azure.com/"

    ''' <summary>
    ''' Must stay equal to MAXIMUM_NUMBER_PLAYERS, since the Double copy is declared by hand rather
    ''' than derived from it.
    ''' </summary>
    Public Const MAXIMUM_NUMBER_PLAYERS As Integer = 32
    Public Const MAXIMUM_NUMBER_PLAYERS_AS_DOUBLE As Double = 32.0

    ''' <summary>
    ''' The largest media id that fits in eight digits.
    ''' </summary>
    Public Const MAXIMUM_MEDIAITEM_NUMBER As Integer = 99999999 '8 chars

    Public Const FAVOURITES_NUMBER_PER_SET As Integer = 400
    ''' <summary>
    ''' Derived from the Integer constant, so changing FAVOURITES_NUMBER_PER_SET updates this value
    ''' as well.
    ''' </summary>
    Public Const FAVOURITES_NUMBER_PER_SET_AS_DOUBLE As Double = CDbl(FAVOURITES_NUMBER_PER_SET)

    Public Const LOG_DATE_BASE As Integer = 36525 '100 years + 25 leap days
    Public Const ITEM_PREEXTRO_FIRSTSTAGE As Integer = 10
    Public Const ITEM_PREEXTRO_SECONDSTAGE As Integer = 5

    Public Const MEDIALIST_OVERLAP_SECS As Single = 0.25F

    ''' <summary>
    ''' The negative ids below are distinct, so a media id under zero tells which kind of special
    ''' list entry it is.
    ''' </summary>
    Public Const MEDIALIST_MEDIAID As Integer = -1 '-1 indicates mediaid is generated from reference
    Public Const MEDIALIST_PAUSE_MEDIAID As Integer = -2
    Public Const MEDIALIST_PAUSE_REFERENCE As String = "<PAUSE>"
    Public Const MEDIALIST_PAUSE_CAPTION As String = "(Pause)"
    Public Const MEDIALIST_CLIP_MEDIAID As Integer = -3
    Public Const MEDIALIST_CLIP_REFERENCE As String = "<CLIP>"
    Public Const MEDIALIST_CLIP_CAPTION As String = "(Clip)"
    Public Const MEDIAFILE_MEDIAID As Integer = -4
    Public Const MEDIALIST_FALLBACKLIST_MEDIAID As Integer = -99
    Public Const NEW_RECORDING_MESSAGE As String = "Recording"
    Public Const NEW_EDITING_MESSAGE As String = "Editing"
    Public Const SPLITS_NUMBER_RANGES As Integer = 20
    Public Const SPLITS_NUMBER_GROUPS_PER_RANGE As Integer = 20
    ''' <summary>
    ''' 20 ranges times 20 groups per range gives 400 split groups.
    ''' </summary>
    Public Const SPLITS_NUMBER_GROUPS As Integer = SPLITS_NUMBER_RANGES * SPLITS_NUMBER_GROUPS_PER_RANGE

    Public Const MEDIA_CUE_DELAY As Single = 0.5F

    Public Const OCP_NET_CONTROL_BASE As Integer = 6900
    Public Const OCP_MAX_NUMBER_PORTS As Short = 20
    Public Const MYRIAD_NETWORK4_DEFAULT_CONTROL_PORT As Integer = 6969

    ''' <summary>
    ''' Every name after v5 has the value 6, so they all compare equal. Calling ToString on such a
    ''' value may return any of those names, so compare the numbers rather than the strings.
    ''' </summary>
    Public Enum MyriadVersionEnum
        v5 = 5
        v6 = 6
        Version6 = v6
        Six = v6
        MyriadPlayout6 = v6
        Current = v6
    End Enum

    ''' <summary>
    ''' A null config is ignored. Otherwise the multimedia layer gets the config first, then this
    ''' layer initialises its debug output and logs that it is ready.
    ''' </summary>
    Public Shared Sub SetDebugMode(ByVal config As DebugConfig)
        If config IsNot Nothing Then
            MultimediaCoreShared.SetDebugMode(config)
            Call InitDebug(config, True)
            Append("Myriad Media Engine Debug Initialised", DebugMode.Info, DebugIndent.None)
        End If
    End Sub


    ''' <summary>
    ''' Values count up from Unknown = 0 in order, so MediaList and AnyNonUser take the two numbers
    ''' after AutoPlayer. Inserting a member in the middle shifts every value after it.
    ''' </summary>
    Public Enum PlayMediaSourceEnum
        Unknown = 0
        ''' <summary>Media has been dragged onto player from a dockable media wall</summary>
        MediaWall
        ''' <summary>Media has been dragged onto player from the Media Library list or tree</summary>
        MediaLibrary
        ''' <summary>Media has been dragged onto player from the Favourites window</summary>
        Favourites
        ''' <summary>Media has been dragged onto player from the Log view</summary>
        LogView
        ''' <summary>Media has been dragged onto player from the QAE dialog</summary>
        Qae
        ''' <summary>Item has been dragged from one player to another</summary>
        Player
        ''' <summary>Player started by external command</summary>
        Command
        ''' <summary>Player started by Remote Studio</summary>
        Remote
        ''' <summary>Player started by physically button press</summary>
        Hardware
        ''' <summary>Player started by clock autoplayer clock event</summary>
        ClockAutoPlay
        ''' <summary>Player started from the splits dialog</summary>
        Splits
        ''' <summary>Player started from an autoplayer rule</summary>
        AutoPlayer
        MediaList
        AnyNonUser
        ''' <summary>
        ''' An alias with the same value as LogView, so the two cannot be told apart once stored.
        ''' </summary>
        ScheduledLog = LogView
    End Enum

    Public Enum LoggingLevelEnum
        Basic = 0
        Full = 10
        ''' <summary>
        ''' Has no explicit value, so it takes the one after Full: 10 + 1 = 11.
        ''' </summary>
        Off
    End Enum

    ''' <summary>
    ''' The content types the item type mapping below tests, as values of MediaContentTypesEnum.
    ''' </summary>
    Public Enum MediaItemContentTypes
        ctNewsStory = MediaContentTypesEnum.News
        ctRotatorGroup = MediaContentTypesEnum.MediaListRotate
        ctSocial = 32940
    End Enum

    ''' <summary>
    ''' Tests in the same order as GetMyriadItemTypeFromMediaItem, but returns Nothing when no
    ''' override applies. It yields Script where that function yields Presenter, and Nothing where
    ''' that function falls back to Hook or the item's own type.
    ''' </summary>
    Public Shared Function GetMyriadItemTypeOverrideFromMediaItem(mediaItem As MediaItem) As MyriadItemTypes?
        If mediaItem Is Nothing Then Return Nothing

        With mediaItem
            ' Content type is checked before item type, so a sound-track item whose content type
            ' is news still gives News.
            If .EffectiveContentType = MediaItemContentTypes.ctNewsStory Then
                Return MyriadItemTypes.News
            ElseIf .EffectiveContentType = MediaItemContentTypes.ctSocial Then
                Return MyriadItemTypes.Social
            ElseIf .ItemType = MediaItemTypes.mtSoundTrack Then
                Return MyriadItemTypes.VoiceTrack
            Else
                Dim songLength As TimeSpan = .TotalLength

                ' A negative length has no override here, so it falls through to the Nothing at
                ' the end.
                If songLength < TimeSpan.Zero Then

                ElseIf songLength = TimeSpan.Zero Then
                    'Whilst the media item has no length if the item has a presenter note than set it to a presenter item type...
                    If .Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.Presenter).Count > 0 Then
                        Return MyriadItemTypes.Script
                    ElseIf .Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.SocialMediaLong).Count > 0 Then
                        Return MyriadItemTypes.Social
                    ElseIf .HasNotes Then
                        Return MyriadItemTypes.Script
                    Else
                        Return Nothing 'is icon is only to be displayed in conjunction with other notes and will have some ignored/do not display notes
                    End If
                Else

                End If
            End If

            ' Reached for negative and positive lengths, where no override applies.
            Return Nothing
        End With
    End Function

    ''' <summary>
    ''' Returns Null for a missing item. Otherwise it tests content type, then item type, then
    ''' length and notes, and the first match wins.
    ''' </summary>
    Public Shared Function GetMyriadItemTypeFromMediaItem(mediaItem As MediaItem) As MyriadItemTypes
        If mediaItem Is Nothing Then Return MyriadItemTypes.Null

        With mediaItem
            If .EffectiveContentType = MediaItemContentTypes.ctNewsStory Then
                Return MyriadItemTypes.News
            ElseIf .EffectiveContentType = MediaItemContentTypes.ctSocial Then
                Return MyriadItemTypes.Social
            ElseIf .ItemType = MediaItemTypes.mtSoundTrack Then
                Return MyriadItemTypes.VoiceTrack
            Else
                Dim songLength As TimeSpan = .TotalLength
                Dim retVal As MyriadItemTypes
                ' A negative total length marks the item as a hook.
                If songLength < TimeSpan.Zero Then
                    retVal = MyriadItemTypes.Hook
                ElseIf songLength = TimeSpan.Zero Then
                    'Whilst the media item has no length if the item has a presenter note than set it to a presenter item type...
                    If .Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.Presenter).Count > 0 Then
                        retVal = MyriadItemTypes.Presenter
                    ElseIf .Notes.Where(Function(n) n.NoteType = NoteType.NotesTypeEnum.SocialMediaLong).Count > 0 Then
                        retVal = MyriadItemTypes.Social
                    ElseIf .HasNotes Then
                        retVal = MyriadItemTypes.Presenter
                    Else
                        ' With no length and no notes, the item's own MediaItemTypes value is
                        ' kept, converted to MyriadItemTypes by its numeric value.
                        retVal = .ItemType
                    End If
                Else
                    retVal = .ItemType
                End If
                Return retVal
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns a string with the item type name
    ''' </summary>
    ''' <param name="itemType">The type of Myriad item that the name is to be returned for.</param>
    ''' <param name="descriptionType">Determines the name of the Myriad item name returned.</param>
    ''' <returns></returns>
    Public Shared Function GetItemTypeName(itemType As MyriadItemTypes, Optional descriptionType As ItemDescriptionTypeEnum = ItemDescriptionTypeEnum.Long) As String
        ' Choose counts from 1, so the zero-based enum value is moved up by one. For example, an
        ' incoming 2 becomes 3 and Time returns "Absolute time". If the index is past the end,
        ' Choose returns Nothing.
        descriptionType += 1
        Select Case itemType
            Case MyriadItemTypes.Null : Return Choose(descriptionType, "", "", "", "empty")
            Case MyriadItemTypes.Time : Return Choose(descriptionType, "Time", "Ab. Time", "Absolute time", "time")
            Case MyriadItemTypes.SoftTime : Return Choose(descriptionType, "Soft", "Sft. Time", "Soft time", "soft")
            Case MyriadItemTypes.ResetTime : Return Choose(descriptionType, "Reset", "Res. Time", "Reset time", "reset")
            Case MyriadItemTypes.Gap : Return Choose(descriptionType, "Gap", "Gap Time", "Gap time", "gaptime")
            Case MyriadItemTypes.Wait : Return Choose(descriptionType, "Wait", "Wait", "Wait", "wait")
            Case MyriadItemTypes.Cart : Return Choose(descriptionType, "Media", "Media", "Media item", "media")
            Case MyriadItemTypes.Link : Return Choose(descriptionType, "Link", "Link", "Link", "link")
            ' The array is indexed with descriptionType - 1, which is the original zero-based
            ' value. An index past its five entries throws instead of returning Nothing.
            Case MyriadItemTypes.Ad : Return {My.Resources.ItemTypeResources.AdText, My.Resources.ItemTypeResources.AdvertText, My.Resources.ItemTypeResources.AdvertBreakText, "advert", "Advert"}(descriptionType - 1)
            Case MyriadItemTypes.NewsStory : Return Choose(descriptionType, "News", "News Story", "News story", "news")
            Case MyriadItemTypes.NewsMedia : Return Choose(descriptionType, "NewsMed", "News Media", "News Media item", "newsMedia")
            Case MyriadItemTypes.NewsBulletin : Return Choose(descriptionType, "Bul.", "Bulletin", "News bulletin", "newsBulletin")
            Case MyriadItemTypes.Hardware : Return Choose(descriptionType, "Hdwr", "Hardware", "Hardware", "hardware")
            Case MyriadItemTypes.Clock : Return Choose(descriptionType, "Clock", "Clock", "Clock", "clock")
            Case MyriadItemTypes.Rule : Return Choose(descriptionType, "Rule", "Station Rules", "Station Rules", "stationRules")
            Case MyriadItemTypes.Song : Return Choose(descriptionType, "Song", "Song", "Song", "song")
            Case MyriadItemTypes.Script : Return Choose(descriptionType, "Scr.", "Script", "Script", "script")
            Case MyriadItemTypes.VoiceTrack : Return Choose(descriptionType, "Voice", "Voice Track", "Voice Track", "voiceLink")
            Case MyriadItemTypes.Command : Return Choose(descriptionType, "Cmd", "Command", "Command", "command")
            Case MyriadItemTypes.Social : Return Choose(descriptionType, "Social", "Social", "Social", "social")
            Case MyriadItemTypes.Hook : Return Choose(descriptionType, "Hook", "AutoHook", "AutoHook", "autoHook")
            Case MyriadItemTypes.SplitAdvert : Return {My.Resources.ItemTypeResources.SplitAdText, My.Resources.ItemTypeResources.SplitAdvertText, My.Resources.ItemTypeResources.SplitAdvertBreakText, "splitAdvert", "SplitAdvert"}(descriptionType - 1)
            Case MyriadItemTypes.SplitCartGroup : Return Choose(descriptionType, "S.Gr", "Spl. Group", "Split Group", "splitCartGroup")
            Case MyriadItemTypes.HourStart : Return Choose(descriptionType, "H-St", "HourStart", "Hour Start", "hourStart")
            ' Unknown types embed their number, so type 99 gives "?99?", or "<Unknown>:99" for the
            ' second form.
            Case Else : Return Choose(descriptionType, "?" & CInt(itemType) & "?", "<Unknown>:" & CInt(itemType), "?" & CInt(itemType) & "?", "?" & CInt(itemType) & "?")
        End Select
    End Function

    ''' <summary>
    ''' Matching is case-insensitive because the input is lower-cased with the current culture
    ''' first. Unmatched text returns Null, and a null string throws on ToLower.
    ''' </summary>
    Public Shared Function ParseItemType(ByVal newValue As String) As MyriadItemTypes
        Select Case newValue.ToLower()
            Case "time", "ab. time", "absolutetime" : Return MyriadItemTypes.Time
            Case "soft", "sft. time", "softtime", "soft time" : Return MyriadItemTypes.SoftTime
            Case "reset", "res. time", "reset time" : Return MyriadItemTypes.ResetTime
            Case "gap", "gap time", "gaptime" : Return MyriadItemTypes.Gap
            Case "wait" : Return MyriadItemTypes.Wait
            ' Many generic media words all collapse to Cart, so the parsed type cannot tell audio,
            ' video and stream apart.
            Case "cart", "hditem", "mediaitem", "audio", "media", "video", "stream" : Return MyriadItemTypes.Cart
            Case "link", "random link", "jingle", "sweeper" : Return MyriadItemTypes.Link
            Case "advert", "ad", "ad. break", "spot" : Return MyriadItemTypes.Ad
            Case "news", "newsstory", "news story" : Return MyriadItemTypes.NewsStory
            Case "newsaud", "newsaudio", "news audio", "newsmed", "newsmedia", "news media" : Return MyriadItemTypes.NewsMedia
            Case "bul.", "bulletin", "news bulletin", "newsbulletin" : Return MyriadItemTypes.NewsBulletin
            Case "hdwr", "hardware" : Return MyriadItemTypes.Hardware
            Case "rule", "rul", "showrule", "showrules", "show rules", "clockrule", "clockrules", "clock rule", "clock rules", "stationrules", "station rules", "station rule" : Return MyriadItemTypes.Rule
            Case "clock", "clk" : Return MyriadItemTypes.Clock
            Case "song", "music" : Return MyriadItemTypes.Song
            Case "script", "text" : Return MyriadItemTypes.Script
            Case "vc", "voicelink", "voice link", "voicetrack", "voice track" : Return MyriadItemTypes.VoiceTrack
            Case "cmd", "command" : Return MyriadItemTypes.Command
            Case "social", "twitter", "facebook" : Return MyriadItemTypes.Social
            Case "hook", "autohook", "auto-hook" : Return MyriadItemTypes.Hook
            Case "s.ad", "splitadvert" : Return MyriadItemTypes.SplitAdvert
            Case "s.gr", "splitcartgroup", "spl. group" : Return MyriadItemTypes.SplitCartGroup
            Case "h-st", "hourstart", "hour start" : Return MyriadItemTypes.HourStart
            Case Else : Return MyriadItemTypes.Null
        End Select
    End Function

    ''' <summary>
    ''' Builds a Category attribute with id 0 and a transparent background, used to show an item as
    ''' held.
    ''' </summary>
    Public Shared Function GetHeldAttribute(stationId As Integer, itemType As MediaItemTypes) As StationAttribute
        Return New StationAttribute(stationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, 0, "<None/held>") With {.BackColor = Colors.Transparent}
    End Function

    ''' <summary>
    ''' Time and Wait count as playable although they are not media items. Split cart groups and
    ''' split adverts count only when includeSplitItems is set.
    ''' </summary>
    Public Shared Function IsMyriadTypePlayable(ByVal itemType As MyriadItemTypes, Optional includeSplitItems As Boolean = False) As Boolean
        Select Case itemType
            Case MyriadItemTypes.Time, MyriadItemTypes.Wait : Return True
            Case MyriadItemTypes.Cart, MyriadItemTypes.Link, MyriadItemTypes.Ad, MyriadItemTypes.Song, MyriadItemTypes.VoiceTrack, MyriadItemTypes.Hook : Return True
            Case MyriadItemTypes.NewsStory, MyriadItemTypes.NewsMedia : Return True
            Case MyriadItemTypes.SplitCartGroup, MyriadItemTypes.SplitAdvert : Return includeSplitItems
            Case Else : Return False
        End Select

    End Function

    ''' <summary>
    ''' Same set as IsMyriadTypeMediaItem, but includeSplitItems has no default here and must be
    ''' passed.
    ''' </summary>
    Public Shared Function IsMyriadTypeSweepableOver(ByVal itemType As MyriadItemTypes, includeSplitItems As Boolean) As Boolean
        Select Case itemType
            Case MyriadItemTypes.Cart, MyriadItemTypes.Link, MyriadItemTypes.Ad, MyriadItemTypes.Song, MyriadItemTypes.VoiceTrack, MyriadItemTypes.Hook : Return True
            Case MyriadItemTypes.SplitCartGroup, MyriadItemTypes.SplitAdvert : Return includeSplitItems
            ' Listed explicitly, but these give the same False as the Else case.
            Case MyriadItemTypes.Hardware, MyriadItemTypes.Rule, MyriadItemTypes.Script, MyriadItemTypes.ResetTime, MyriadItemTypes.Command : Return False
            Case MyriadItemTypes.NewsStory, MyriadItemTypes.NewsMedia : Return True
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Differs from IsMyriadTypePlayable by excluding Time and Wait.
    ''' </summary>
    Public Shared Function IsMyriadTypeMediaItem(ByVal itemType As MyriadItemTypes, Optional includeSplitItems As Boolean = False) As Boolean
        Select Case itemType
            Case MyriadItemTypes.Cart : Return True
            Case MyriadItemTypes.Link, MyriadItemTypes.Ad, MyriadItemTypes.Song : Return True
            Case MyriadItemTypes.VoiceTrack : Return True
            Case MyriadItemTypes.Hook : Return True
            Case MyriadItemTypes.SplitCartGroup, MyriadItemTypes.SplitAdvert : If includeSplitItems Then Return True Else Return False
            Case MyriadItemTypes.Hardware, MyriadItemTypes.Rule, MyriadItemTypes.Script, MyriadItemTypes.ResetTime, MyriadItemTypes.Command : Return False
            Case MyriadItemTypes.NewsStory, MyriadItemTypes.NewsMedia : Return True
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Unlike the other checks, split cart groups and split adverts are always sweepable, with no
    ''' flag.
    ''' </summary>
    Public Shared Function IsMyriadTypeSweepable(ByVal itemType As MyriadItemTypes) As Boolean
        Select Case itemType
            Case MyriadItemTypes.Cart : Return True
            Case MyriadItemTypes.Link, MyriadItemTypes.Ad, MyriadItemTypes.Song : Return True
            Case MyriadItemTypes.VoiceTrack : Return True
            Case MyriadItemTypes.Hook : Return True
            Case MyriadItemTypes.SplitCartGroup, MyriadItemTypes.SplitAdvert : Return True
            Case MyriadItemTypes.Hardware, MyriadItemTypes.Rule, MyriadItemTypes.Script, MyriadItemTypes.ResetTime, MyriadItemTypes.Command : Return False
            Case MyriadItemTypes.NewsStory, MyriadItemTypes.NewsMedia : Return True
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Songs label the subtitle "Artists"; every other type uses "Other Info".
    ''' </summary>
    Public Shared Function GetItemTypeSubTitleCaption(itemType As MyriadItemTypes) As String
        Select Case itemType
            Case MyriadItemTypes.Song : Return "Artists"
            Case Else : Return "Other Info"
        End Select
    End Function

    ''' <summary>
    ''' Returns an empty list for null or blank input. For each splitter in order, the text before
    ''' each match is split again recursively by all splitters, and searching continues in the
    ''' trimmed text after the match. Whatever is left at the end becomes the last name. For
    ''' example, "A feat. B &amp; C" gives A, then B after " &amp; ", then C.
    ''' </summary>
    Public Shared Function SmartProcessArtistNameString(ByVal artistNameString As String) As List(Of String)
        Dim names As New List(Of String)
        If String.IsNullOrWhiteSpace(artistNameString) Then Return names
        Dim splitters As String() = {" featuring ", " feat. ", " feat ", " ft ", " ft. ", " x ", " And ", " & ", " starring ", " vs. ", " vs ", " With ", "/", ","}

        'If for example FT. (ft dot) was not processed before ft (ft space) splitter the "dot" would be left on - or sometimes a trailing space would be left when splitting on " & " (rather than "&")
        Dim name As String = " " & artistNameString & " "

        For Each splitter In splitters
            ' Once every name has been taken out, the remaining splitters are skipped.
            If name.Length = 0 Then Exit For
            ' Comparison ignores case under the current culture, so " and " also matches the " And
            ' " splitter.
            Dim splitterPos As Integer = name.IndexOf(splitter, StringComparison.CurrentCultureIgnoreCase)
            Do While splitterPos >= 0
                Dim artistNames = SmartProcessArtistNameString(name.Substring(0, splitterPos).Trim)
                If artistNames IsNot Nothing AndAlso artistNames.Count > 0 Then
                    names.AddRange(artistNames)
                End If
                ' These guards stop Substring from reading past the end when a splitter sits at
                ' the very end of the text.
                If splitterPos >= name.Length - 1 Then Exit Do
                Dim nextPos As Integer = splitterPos + splitter.Length
                If (nextPos >= name.Length) Then Exit Do
                ' Trimming drops the padding, so a splitter at the start of the remaining text no
                ' longer matches.
                name = name.Substring(nextPos).Trim
                splitterPos = name.IndexOf(splitter, StringComparison.CurrentCultureIgnoreCase)
            Loop
        Next
        ' Comparing the trimmed remainder with "" is true only when it still holds characters.
        If name.Trim > "" Then names.Add(name.Trim)
        Return names
    End Function

    ''' <summary>
    ''' The folder is named from the version number, so v6 (or any of its synonyms) produces "...\Myriad v6".
    ''' </summary>
    Public Shared Function GetMyriadLocalFilesDirectory(profileName As String, version As MyriadVersionEnum) As String
        ' For example, a profile directory X with v5 gives "X\Myriad v5". All the v6 synonyms give
        ' "X\Myriad v6".
        Dim myriadFolder As String = "v" & CInt(version).ToString
        Return GetLocalFilesDirectory(profileName) & "\Myriad " & myriadFolder
    End Function

    Public Shared Function FindDataLocation(silentMode As Boolean) As String
        Try
            'We are looking for the first fixed drive with the largest size - then add "Myriad\Data" etc.
            Dim drives() As DriveInfo = DriveInfo.GetDrives
            Dim fixedDrives As List(Of DriveInfo) = drives.Where(Function(d) d.DriveType = DriveType.Fixed).ToList
            ' Loops over a copy so drives can be removed inside the loop. Any drive whose size
            ' cannot be read, for example one that is not ready, is dropped before sorting.
            For Each d In fixedDrives.ToList
                Try
                    Dim drive As Long = d.TotalSize
                Catch ex As Exception
                    fixedDrives.Remove(d)
                End Try
            Next
            If fixedDrives Is Nothing Then
            Else
                ' OrderByDescending keeps enumeration order for equal sizes, so the first of
                ' several same-sized drives wins.
                Dim fixedDrive As DriveInfo = fixedDrives.OrderByDescending(Function(d) d.TotalSize).FirstOrDefault()
                If fixedDrive IsNot Nothing Then
                    ' For example, drive "C:\" gives "C:\Myriad\Data".
                    Return Path.Combine(fixedDrive.Name, "Myriad", "Data")
                End If
            End If
        Catch ex As Exception
            ' Errors are reported through ReportError using silentMode, and the method then
            ' returns an empty string, just as it does when no fixed drive is found.
            ReportError(My.Resources.MediaResources.ReadingDrivesToDetermineBestLocationForMyriadsFilesText, ex, silentMode)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Created once when the class is first used and handed out through the read-only AppLog
    ''' property, so all callers share the same log.
    ''' </summary>
    Private Shared ReadOnly _AppLog As New AppLog

    Public Shared ReadOnly Property AppLog As AppLog
        Get
            Return _AppLog
        End Get
    End Property

    ''' <summary>This prevents any files being read from a central data location in case the files being read are big and could affect performance irrespective of whether a networked or local file is being played.</summary>
    Public Shared SlowDataSourceLocation As Boolean = False
    ''' <summary>This specifies whether the specified file is checked for existence before attempting to play.</summary>
    Public Shared AutoCheckMediaItemContentExists As Boolean = True

    Public Enum GetGrpcOptionsEnum
        Server
        Client
    End Enum

    ''' <summary>
    ''' Both sides ping every 10 seconds, even with no active calls, and wait 5 seconds for a reply.
    ''' max_pings_without_data of 0 places no limit on pings sent without data.
    ''' </summary>
    Public Shared Function GetGrpcOptions(ByVal optionsType As GetGrpcOptionsEnum) As List(Of ChannelOption)
        '1000 * 10 = 10 seconds
        Dim grpcChannelKeepAliveTime As Integer = 10000
        '1000 * 5 = 5 seconds
        Dim grpcChannelKeepAliveTimeout As Integer = 5000
        Dim grpcChannelKeepAliveWithoutCalls As Integer = 1
        Dim grpcHttp2MaxPingsWithoutData As Integer = 0
        Dim grpcHttp2MaxPingStrikes As Integer = 0
        Dim grpcHttp2MinPingIntervalWithoutCalls As Integer = 5 * 1000 '5 seconds
        Dim channelOptions As New List(Of ChannelOption) From {
            New ChannelOption("grpc.keepalive_time_ms", grpcChannelKeepAliveTime),
            New ChannelOption("grpc.keepalive_timeout_ms", grpcChannelKeepAliveTimeout),
            New ChannelOption("grpc.keepalive_permit_without_calls", grpcChannelKeepAliveWithoutCalls),
            New ChannelOption("grpc.http2.max_pings_without_data", grpcHttp2MaxPingsWithoutData)
            }
        ' Only the server accepts pings 5 seconds apart with no strike limit. Because that minimum
        ' is shorter than the 10-second client ping, client keepalives are not treated as too
        ' frequent.
        If optionsType = GetGrpcOptionsEnum.Server Then
            channelOptions.Add(New ChannelOption("grpc.http2.min_ping_interval_without_data_ms", grpcHttp2MinPingIntervalWithoutCalls))
            channelOptions.Add(New ChannelOption("grpc.http2.max_ping_strikes", grpcHttp2MaxPingStrikes))
            Return channelOptions
        End If
        Return channelOptions
    End Function

    ''' <summary>For use in restructuring MediaItem data loaded from QBS</summary>
    Public Structure ResolveActualMediaToPlayResults
        Dim ItemToPlay As MediaItem
        Dim ItemsList As MediaList
        Dim IsRotatingItem As Boolean
    End Structure

    <ObsoleteAttribute("Use the overload that takes a stationId+hourRestrictions/attributesStationId value")>
    Public Shared Function ResolveActualMediaToPlay(ByVal item As MediaItem, ByVal validForDateTimeUtc As Date?, ByVal randomGeneratorSeed As Integer) As ResolveActualMediaToPlayResults
        ' Both station ids are passed as Nothing, so the hour-restriction check in the main
        ' overload never runs.
        Return ResolveActualMediaToPlay(item, Nothing, Nothing, validForDateTimeUtc, randomGeneratorSeed)
    End Function

    ''' <summary>
    ''' A negative seed is clamped to 0. Seed 0 uses an unseeded Random, while any other seed gives
    ''' a repeatable choice among related items.
    ''' </summary>
    Public Shared Function ResolveActualMediaToPlay(ByVal item As MediaItem, ByVal stationId As Integer?, ByVal hourRestrictionsStationId As Integer?, ByVal validForDateTimeUtc As Date?, ByVal randomGeneratorSeed As Integer) As ResolveActualMediaToPlayResults
        If randomGeneratorSeed < 0 Then randomGeneratorSeed = 0
        Dim retVal As New ResolveActualMediaToPlayResults
        If item Is Nothing Then Return retVal

        With item
            'Ensures when HasHourRestrictions is True that only valid media is considered if hour restrictions are not overriden for a given date and time
            If hourRestrictionsStationId.HasValue AndAlso validForDateTimeUtc.HasValue AndAlso .IsHourRestricted(hourRestrictionsStationId, validForDateTimeUtc) Then Return retVal
            Dim rnd As Random = If(randomGeneratorSeed = 0, New Random(), New Random(randomGeneratorSeed))
            Dim contents As MediaItems = .GetSelfAndRelatedAsFlattened(rnd, stationId, hourRestrictionsStationId, validForDateTimeUtc, .RequireAllRelatedMediaItemsToBeValid)
            If contents Is Nothing Then Return retVal

            'Remove (non-mandatory) media items not existing locally or on a shared drive...
            For Each relItem In contents.ToList
                If ((relItem IsNot Nothing)) _
                    AndAlso (relItem.ContentExists = ContentExistsEnum.No) _
                    Then contents.Remove(relItem)
            Next

            Select Case contents.Count
                Case 0 : Return New ResolveActualMediaToPlayResults
                ' The resolved item takes the source item's extro offset, which changes that
                ' object's ExtroOffset.
                Case 1 : retVal.ItemToPlay = contents(0) : retVal.ItemToPlay.ExtroOffset = item.ExtroOffset
                ' Two or more entries become a MediaList that keeps the source item's MediaId and
                ' extro offset, and its summary item becomes the item to play.
                Case Else : retVal.ItemsList = New MediaList(contents, False) With {.MediaId = item.MediaId, .ExtroOffset = item.ExtroOffset} : retVal.ItemToPlay = retVal.ItemsList.SummaryMediaItem
            End Select

            ' Tested on ContentType, not EffectiveContentType, and reached only when at least one
            ' entry remains.
            retVal.IsRotatingItem = (.ContentType = MediaItemContentTypes.ctRotatorGroup)
            If retVal.IsRotatingItem Then
                If contents.SelectedListItemIndex.HasValue Then
                    ' Records on the original item which related item the flattening chose.
                    item.SelectedRelatedMediaItemIndex = contents.SelectedListItemIndex.Value
                End If
            End If

            Return retVal
        End With
    End Function

    ''' <summary>
    ''' Returns True for titles that carry a version tag. "(Radio" or "edit)" counts only after the
    ''' first character, since the index must be above 0. The regex matches the whole word MIX,
    ''' REMIX, VERSION or CLEAN directly before ")". For example, "Song (Club Mix)" and "Song (Radio
    ''' Edit)" both return True.
    ''' </summary>
    Public Shared Function IsMediaItemTitleBracketable(itemTitle As String) As Boolean
        If String.IsNullOrWhiteSpace(itemTitle) Then Return False
        Dim remixCheck As New List(Of String) From {"\bMIX\b\)", "\bREMIX\b\)", "\bVERSION\b\)", "\b(CLEAN)\b\)"}
        If ((itemTitle.IndexOf("(Radio", StringComparison.InvariantCultureIgnoreCase) > 0) OrElse
            (itemTitle.IndexOf("edit)", StringComparison.InvariantCultureIgnoreCase) > 0) OrElse
            System.Text.RegularExpressions.Regex.IsMatch(itemTitle, String.Join("|", remixCheck), System.Text.RegularExpressions.RegexOptions.IgnoreCase)) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Sub ValidateReceivedMediaList(mediaList As MediaList)
        ' A null list or a null Items collection is ignored, and each entry's media item is
        ' validated in turn.
        If mediaList?.Items Is Nothing Then Exit Sub
        For Each listItem In mediaList.Items
            ValidateReceivedMediaItem(listItem.MediaItem)
        Next
    End Sub

    ''' <summary>
    ''' Checks content existence only when it has not been checked yet, so checks already done are
    ''' not repeated. It then walks the related items recursively.
    ''' </summary>
    Public Shared Sub ValidateReceivedMediaItem(newMediaItem As MediaItem)
        If newMediaItem Is Nothing Then Exit Sub
        With newMediaItem

            If .LocalContentExists = ContentExistsEnum.NotChecked Then .CheckContentExists()

            If .RelatedMediaItems IsNot Nothing AndAlso .RelatedMediaItems.Any Then
                For Each relItem In .RelatedMediaItems

                    ValidateReceivedMediaItem(relItem)

                Next
            End If

        End With
    End Sub

    ''' <summary>
    ''' A rate above 1 shrinks time and one below 1 stretches it. For example, 1.05 gives a 0.05
    ''' shrink shown with "P1" as 5.0%, and 0.9 gives a 10.0% stretch, both in current-culture
    ''' format. Changes under 0.01 show as "&lt;1%". A rate of exactly 1, or NaN, returns the
    ''' not-applicable text.
    ''' </summary>
    Public Shared Function GetTimeStretchSummaryText(ByVal playRate As Double) As String
        If playRate > 1 Then
            Dim shrinkAmount As Double = playRate - 1
            If shrinkAmount < 0.01 Then 'random reasonable amount!
                Return "Time shrink by <1%"
            Else
                Return "Time shrink by " + shrinkAmount.ToString("P1")
            End If
        ElseIf playRate < 1 Then
            Dim stretchAmount As Double = 1 - playRate
            If stretchAmount < 0.01 Then 'random reasonable amount!
                Return "Time stretch by <1%"
            Else
                Return "Time stretch by " + stretchAmount.ToString("P1")
            End If
        Else
            Return Localisation.My.Resources.GeneralResources.NotApplicableInitialsText
        End If
    End Function

End Class
