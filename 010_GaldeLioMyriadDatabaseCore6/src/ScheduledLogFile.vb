' Holds a schedule's media items and log items, fills them either from raw media ids or from
' ready-made log items, and works out which log format a file uses. The id-based AddMediaItem
' resolves a MediaItem and passes it to the MediaItem overload, which appends it to _MediaItems
' and, for non-negative ids, derives a LogItem for _LogItems. AddLogItem fills in missing media
' details before appending. GetLogFileType decides from the extension, then checks the root and
' descendants for XML, or scans lines for format signatures in other files while raising
' ProgressEvent. The Add methods use _MediaItems and _LogItems without null checks, while
' ClearItems tolerates them being Nothing.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports GaldeLio.Common6
Imports GaldeLio.Common6.___BRGeneral
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class ScheduledLogFile
    ''' <summary>
    ''' Raised by GetLogFileType with the percentage of a non-XML file read so far, only when the
    ''' whole-number percentage changes.
    ''' </summary>
    Public Event ProgressEvent As ProgressEventEventHandler

    Private ReadOnly _MainLogAllItemsMediaOffset As Integer
    Private ReadOnly _AdvertLogAllItemsMediaOffset As Integer
    Private ReadOnly _LookupMediaIdViaExternalReference As Boolean

    ''' <summary>
    ''' When True, AddLogItem reads a missing media item from the database even if item type
    ''' detection is off.
    ''' </summary>
    Public Property ReadMediaItemsFromDatabase As Boolean
    ''' <summary>
    ''' Passed to Media.ReadItem in AddLogItem to choose which extra media details are loaded.
    ''' </summary>
    Public Property ReadMediaItemAdditionalInformation As MediaItemAdditionalInfoEnum

    ''' <summary>
    ''' Whether live and recorded indicator, CSI and Player should be read from the attributtes database (if they exist).
    ''' </summary>
    Public Property PreserveSchedulingAttributes As Boolean

    ''' <summary>
    ''' Handed to GetNewLogItemFromMediaItem when a shared playout log builds the log item.
    ''' </summary>
    Private ReadOnly _MediaRanges As List(Of MediaRange)
    Private ReadOnly _progress As ProgressClass
    ''' <summary>
    ''' When Nothing, both Add methods build bare MediaItem objects from the id instead of reading
    ''' from the database.
    ''' </summary>
    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public ReadOnly Property MediaItems As MediaItems
        Get
            Return _MediaItems
        End Get
    End Property

    Public ReadOnly Property LogItems As LogItems
        Get
            Return _LogItems
        End Get
    End Property

    Public Sub ClearItems()
        If Not _LogItems Is Nothing Then _LogItems.Clear()
        If Not _MediaItems Is Nothing Then _MediaItems.Clear()
    End Sub

    ''' <summary>
    ''' This is used by custom log files (e.g. log files not used for actual playout)
    ''' </summary>
    Public Function AddMediaItem(mediaId As Integer, referenceLength As TimeSpan, silentMode As Boolean) As Boolean
        'If the id is negative, this is not a music ID but something special
        Dim result As MediaItem

        ' A zero id is rejected and nothing is added to either list.
        If mediaId = 0 Then
            Return False

        ElseIf mediaId < 0 Then
            ' Any negative id becomes a pause marker without a database lookup; for example -5 and
            ' -1 both give MediaId -2 titled "(Pause)".
            result = New MediaItem
            result.MediaId = -2
            result.ItemTitle = "(Pause)"

        Else
            If _MyriadDatabase Is Nothing Then
                result = New MediaItem(mediaId)

            Else
                ' ReadItem can return Nothing for an unknown id, which makes this method return
                ' False with nothing added.
                result = _MyriadDatabase.Media.ReadItem(mediaId, silentMode)
            End If

            If result Is Nothing Then
                Return False
            End If
        End If

        ' Set after the item is resolved, so the caller's length replaces any length the database
        ' item carried.
        result.ReferenceLength = referenceLength

        Return AddMediaItem(result, silentMode)
    End Function

    Public Function AddMediaItem(mediaItem As MediaItem, silentMode As Boolean) As Boolean
        If mediaItem Is Nothing Then Return False
        ' The media item is always appended, so pause markers appear in MediaItems but never in
        ' LogItems.
        _MediaItems.Add(mediaItem)

        If mediaItem.MediaId < 0 Then
            ' A pause is recorded by setting the previous log item's chain type to Stop; if no log
            ' item exists yet, the pause only appears in MediaItems.
            If _LogItems.Count > 0 Then
                _LogItems.Last.ChainType = LogItemChainTypeEnum.Stop
            End If

        Else
            Dim item As LogItem = Nothing

            If Not _MyriadDatabase Is Nothing Then
                ' The station's shared playout log is tried first; if it or its new item is
                ' Nothing, a plain LogItem is filled below.
                Dim log As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(_StationId, silentMode)
                If Not log Is Nothing Then item = log.GetNewLogItemFromMediaItem(mediaItem, _MediaRanges)
            End If

            If item Is Nothing Then
                item = New LogItem

                ' Sweepers get the Sweeper chain fill type, all other media the Nothing type, and
                ' every item is filled as a Song.
                MyriadLog.FillLogItemFromMediaItem(item, mediaItem, MyriadItemTypes.Song,
                                                   CInt(If(mediaItem.IsSweeper, MyriadLog.FillLogItemChainTypeEnum.Sweeper,
                                                           MyriadLog.FillLogItemChainTypeEnum.Nothing)), Nothing, _StationId, _StationId)
            End If

            _LogItems.Add(item)
        End If

        Return True
    End Function

    ''' <summary>
    ''' This is used by normal logs (e.g. scheduled log, main, log or advert log).
    ''' </summary>
    Public Function AddLogItem(logItem As LogItem, detectItemTypeFromMediaItem As Boolean, addToMediaItems As Boolean, silentMode As Boolean) As Boolean
        ' Nothing is rejected; any other log item is always appended and True returned.
        If logItem Is Nothing Then Return False

        With logItem
            'thisMediaLog = read and add media item from logger
            Dim thisMediaItem = .MediaItem

            ' A lookup happens only for a positive id with no media item attached yet.
            If .MediaId > 0 AndAlso thisMediaItem Is Nothing Then
                'media id has not yet been set in ReadMovit --> ReadLine
                If _MyriadDatabase Is Nothing Then
                    .MediaItem = New MediaItem(.MediaId)

                ElseIf detectItemTypeFromMediaItem Or ReadMediaItemsFromDatabase Then
                    ' Database reads happen only when type detection or ReadMediaItemsFromDatabase
                    ' asks for them; otherwise MediaItem stays Nothing and all enrichment below is
                    ' skipped.
                    .MediaItem = _MyriadDatabase.Media.ReadItem(.MediaId, _AttributesStationId, ReadMediaItemAdditionalInformation, True, silentMode)
                End If
            End If

            If Not .MediaItem Is Nothing Then
                If detectItemTypeFromMediaItem Then
                    Dim myriadItemType = MediaEngCoreShared.GetMyriadItemTypeOverrideFromMediaItem(logItem.MediaItem)
                    ' The item type is overridden only when the media item yields a type;
                    ' otherwise the log item's own type stays.
                    If myriadItemType.HasValue Then logItem.ItemType = myriadItemType.Value
                End If

                If addToMediaItems Then _MediaItems.Add(.MediaItem)

                ' The title is replaced when it is blank or merely the id as text (for example
                ' "1234" for MediaId 1234) and the media title is non-empty; artists are copied
                ' only in that case.
                If (String.IsNullOrWhiteSpace(.ItemTitle) OrElse
                    Trim(.ItemTitle) = Trim(.MediaId)) And Trim(.MediaItem.ItemTitle) > "" Then
                    .ItemTitle = Trim(.MediaItem.ItemTitle)

                    For Each artist In .MediaItem.Artists
                        .AddArtist(New ArtistInfo(artist))
                    Next
                End If

                ' Missing or non-positive lengths fall back to the media's extro start time.
                If .ActualLength <= TimeSpan.Zero Then .ActualLength = .MediaItem.Extro.Start
                If .ReferenceLength <= TimeSpan.Zero Then .ReferenceLength = .MediaItem.Extro.Start

                ' A pause entry after a Stop item keeps the media list showing the break that the
                ' chain type marks in the log.
                If addToMediaItems AndAlso .ChainType = LogItemChainTypeEnum.Stop Then
                    _MediaItems.Add(New MediaItem(-2, "(Pause)", Nothing))
                End If
            End If
            'thisMediaLog = read and add media item from logger
        End With

        _LogItems.Add(logItem)

        Return True
    End Function

    Private _GetItemMediaCache As Dictionary(Of Integer, MediaItem)

    Public ReadOnly Property LogFileType() As LogFileTypeEnum
        Get
            Return _LogFileType
        End Get
    End Property

    Public Function GetLogFileType(fName As String) As LogFileTypeEnum
        Return GetLogFileType(fName, Nothing)
    End Function

    ''' <summary>
    ''' The ByRef xDoc receives the parsed document only when a recognised XML type is returned, so
    ''' a caller can use it without loading the file again.
    ''' </summary>
    Private Function GetLogFileType(fileName As String, Optional ByRef xDoc As XDocument = Nothing) As LogFileTypeEnum
        If fileName = "" Then Return LogFileTypeEnum.ErrorOrUnknown

        Select Case Path.GetExtension(fileName).ToUpper
            Case ".CSV"
                Return LogFileTypeEnum.CsvIdLog

            Case ".MML"
                Return LogFileTypeEnum.Mml

            Case ".MMLJ"
                Return LogFileTypeEnum.Mmlj

            Case ".DPL"
                Return LogFileTypeEnum.Dpl

            Case ".TPL"
                Return LogFileTypeEnum.SimianInternational

            Case ".XML"
                ' An empty or missing XML file counts as a Schedule without being parsed.
                If GetFileLength(fileName) <= 0 Then Return LogFileTypeEnum.Schedule

                Dim doc As XDocument = Nothing

                Try
                    ' The share flags allow the file to be read while another process holds it
                    ' open for writing or deletion.
                    Using stream As FileStream = File.Open(fileName, FileMode.Open,
                                                           FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                        doc = XDocument.Load(stream)

                        stream.Close()
                    End Using

                    If doc Is Nothing Then Return LogFileTypeEnum.ErrorOrUnknown
                Catch ex As Exception
                    Return LogFileTypeEnum.ErrorOrUnknown
                End Try

                ' A document without nodes, or any load error above, gives ErrorOrUnknown.
                If doc.FirstNode Is Nothing Then Return LogFileTypeEnum.ErrorOrUnknown

                ' A "log" root is a Schedule if it contains logSection or logsection elements, in
                ' either casing, and a Log if it contains logHour elements.
                If doc.Root.Name.LocalName = "log" Then
                    If doc.Root.Descendants(XName.Get("logSection", "")).FirstOrDefault IsNot Nothing Then
                        xDoc = doc

                        Return LogFileTypeEnum.Schedule

                    ElseIf doc.Root.Descendants(XName.Get("logsection", "")).FirstOrDefault IsNot Nothing Then
                        xDoc = doc

                        Return LogFileTypeEnum.Schedule

                    ElseIf doc.Root.Descendants(XName.Get("logHour", "")).FirstOrDefault IsNot Nothing Then
                        xDoc = doc

                        Return LogFileTypeEnum.Log
                    End If
                End If

                If doc.Root.Name.LocalName = "Schedule" Then
                    Dim xNav As XPathNavigator = doc.CreateNavigator()
                    xNav.MoveToFollowing(XPathNodeType.Element)

                    Dim xNamespace As String = Nothing
                    ' Reads the default namespace in scope on the first element; only the
                    ' ScheduleSchema namespace, compared case-insensitively, is accepted.
                    xNav.GetNamespacesInScope(XmlNamespaceScope.All).TryGetValue("", xNamespace)

                    If xNamespace IsNot Nothing AndAlso xNamespace.Equals("urn:ScheduleSchema.xml", StringComparison.InvariantCultureIgnoreCase) Then
                        xDoc = doc

                        Return LogFileTypeEnum.ScheduleSchema
                    End If
                End If

            Case Else
                ' Any other extension is sniffed line by line, and an empty file is unknown.
                If GetFileLength(fileName) <= 0 Then Return LogFileTypeEnum.ErrorOrUnknown

                Try
                    Using reader As New StreamReader(fileName, Encoding.Default, True)
                        Dim lastPercent = 0
                        Dim lineCount = 0

                        While reader.Peek >= 0
                            Dim str = reader.ReadLine
                            ' Based on the base stream position, which moves in buffer-sized
                            ' steps, so the percentage jumps; for example position 500 of 2000
                            ' gives 25.
                            Dim percent = CInt(100.0 * (reader.BaseStream.Position / reader.BaseStream.Length))

                            If percent <> lastPercent Then
                                lastPercent = percent
                                RaiseEvent ProgressEvent(percent)
                            End If

                            ' Only the first line is checked for a leading "+".
                            If lineCount = 0 And Left(str, 1) = "+" Then Return LogFileTypeEnum.Sonar30

                            ' Lines starting with "#" skip the signature checks; such a line is
                            ' never blank, so it ends the scan and the file is treated as an
                            ' IdLog.
                            If Left(str, 1) <> "#" Then
                                If str.IndexOf("ItemType=", StringComparison.InvariantCultureIgnoreCase) >= 0 Or
                                    str.IndexOf("IType=", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

                                    Return LogFileTypeEnum.SoundFirePdf
                                End If

                                ' The position of the first pipe picks the format: at 0 only when
                                ' the line splits into exactly 8 fields, or at 4, 5 or 8.
                                Select Case str.IndexOf("|", StringComparison.InvariantCultureIgnoreCase)
                                    Case 0
                                        If str.Split("|"c).Count = 8 Then Return LogFileTypeEnum.SimianInternational

                                    Case 4, 5 : Return LogFileTypeEnum.SimianInternational

                                    Case 8   'eventontheair
                                        Return LogFileTypeEnum.SimianInternational

                                End Select

                                ' A fixed-column layout: spaces at 1-based columns 9, 15, 26 and
                                ' 43 and non-blank text in columns 44 to 45 on a line of at least
                                ' 73 characters.
                                If str.Length >= 73 AndAlso
                                    Mid(str, 9, 1) = " " AndAlso
                                    Mid(str, 15, 1) = " " AndAlso
                                    Mid(str, 26, 1) = " " AndAlso
                                    Mid(str, 43, 1) = " " AndAlso
                                    Mid(str, 44, 2).Trim > "" Then

                                    Return LogFileTypeEnum.SimianInternational
                                End If

                                If str.Length >= 80 Then
                                    ' A line starting with a "hh:mm:ss " style time and having a
                                    ' non-space character at zero-based index 79 matches.
                                    If str Like "##[:]##[:]##[ ]*" And str.Chars(79) > " " Then
                                        Return LogFileTypeEnum.SimianInternational
                                    End If
                                End If
                            Else
                                If Trim(str) > "" Then Exit While
                            End If

                            ' The count only serves the first-line check for "+".
                            lineCount += 1
                        End While

                        reader.Close()
                        ' Reached when no line matched a signature or a "#" line stopped the scan.
                        Return LogFileTypeEnum.IdLog
                    End Using

                Catch ex As Exception
                    Return LogFileTypeEnum.ErrorOrUnknown
                End Try
        End Select

        ' Reached by XML files whose root matched no known layout.
        Return LogFileTypeEnum.ErrorOrUnknown
    End Function

    Private _SongsMediaOffset As Integer

    Public Property SongsMediaOffset() As Integer
        Get
            Return _SongsMediaOffset
        End Get
        Set(value As Integer)
            ' Setting the same value returns early and leaves the field untouched.
            If _SongsMediaOffset.Equals(value) Then Exit Property
            _SongsMediaOffset = value
        End Set
    End Property

    Private _LinksMediaOffset As Integer

    Public Property LinksMediaOffset() As Integer
        Get
            Return _LinksMediaOffset
        End Get
        Set(value As Integer)
            If _LinksMediaOffset.Equals(value) Then Exit Property
            _LinksMediaOffset = value
        End Set
    End Property

    Private _AdvertsMediaOffset As Integer

    Public Property AdvertsMediaOffset() As Integer
        Get
            Return _AdvertsMediaOffset
        End Get
        Set(value As Integer)
            If _AdvertsMediaOffset.Equals(value) Then Exit Property
            _AdvertsMediaOffset = value
        End Set
    End Property

    Private _TreatLogFileTimesAsUtc As Boolean

    Public Property TreatLogFileTimesAsUtc() As Boolean
        Get
            Return _TreatLogFileTimesAsUtc
        End Get
        Set(value As Boolean)
            ' Setting the same value returns early and leaves the field untouched.
            If _TreatLogFileTimesAsUtc.Equals(value) Then Exit Property
            _TreatLogFileTimesAsUtc = value
        End Set
    End Property

End Class
