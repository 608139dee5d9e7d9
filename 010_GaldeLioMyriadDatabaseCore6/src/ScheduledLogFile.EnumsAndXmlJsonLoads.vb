' Defines the save formats, load periods and other enums of ScheduledLogFile, and loads log items
' into it from an XML document or a JSON file. Both loaders narrow the input to one time slot when
' asked, and pass each kept item to AddLogItem. GetItemsForHourAsync returns the items of one hour
' and fills in their media details from the database. It keeps the media it reads in
' _GetItemMediaCache, a field that lives across calls, so later calls reuse those reads.
#Region "Imports statements"
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6.DateAndTimeFns
Imports GaldeLio.Common6.ObjectBaseTypes
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.XmlFn
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.LogEnum
Imports GaldeLio.MyriadMediaEngineCore6
Imports CsvHelper
Imports Newtonsoft
#End Region

Partial Public Class ScheduledLogFile

    ''' <summary>
    ''' Values are explicit and not contiguous, so code must compare against members, not against
    ''' ranges of numbers.
    ''' </summary>
    Public Enum SaveLogFileTypeEnum
        Unknown = 0

        '-- These file types are common to all LogFile types (Serial, Music, Advertising) --
        XMLMyriadLogSection = 14
        LegacySerialLog = 39
        MyriadMainLog = 51          'CSV format
        MyriadMainLogJson = 55      'JSON format
        MyriadAdvertLog = 32

        '-- These ones exist only for Music type log files --
        AuditionSesX = 64 + 37
        AudacityProject
        ReaperProject
        AuditionCC
        HindenburgBroadcaster
        ''' <summary>
        ''' Default shares the value 51 with MyriadMainLog, so the two compare equal.
        ''' </summary>
        [Default] = MyriadMainLog
    End Enum

    ''' <summary>
    ''' All is -1, and the members after Query count up from 0, so Current is 1 and Day is 5.
    ''' </summary>
    Public Enum LoadPeriodEnum
        All = -1
        Query = 0
        Current
        NextItems
        SpecificTime
        SpecificHour
        Day
    End Enum

    Public Delegate Sub ProgressEventEventHandler(ByVal percentComplete As Integer)

    ''' <summary>
    ''' Special entries of a drop list: a pause is any negative id, which AddMediaItem turns into
    ''' the pause marker with id -2.
    ''' </summary>
    Public Enum ElementTypeEnum
        Pause = -2
    End Enum

    ''' <summary>
    ''' What an hour start item holds in Information (see ILog.HourStartItem).
    ''' </summary>
    Public Enum LogItemColumnEnum
        QaeMode = 1
    End Enum

    ''' <summary>
    ''' The value of the element's attribute; Nothing when it has none.
    ''' </summary>
    Private Shared Function ReadAttributeNoDefault(element As XElement, attributeName As String) As String
        ' The null-conditional operators give Nothing both for a missing element and for a missing
        ' attribute, so callers never need a separate null check.
        Return element?.Attribute(attributeName)?.Value
    End Function

    ''' <summary>
    ''' Reads the items of a parsed log document into this log; specificTime at or above zero keeps
    ''' only the sections whose reference time equals it, and a negative value keeps every section.
    ''' It returns False when the name, file or document checks fail.
    ''' </summary>
    Private Async Function LoadLogXMLAsync(ByVal xDoc As XDocument, ByVal fileName As String _
                                          , ByVal specificTime As TimeSpan, silentMode As Boolean) As Task(Of Boolean)

        ' In VB a Nothing string also equals "", so a missing name takes this path too; the name
        ' is only checked for existence, and the content comes from xDoc.
        If fileName = "" Then
            If Not silentMode Then
                MessageBox.Show(My.Resources.DatabaseResources.YouMustSpecifyLogFileToImportFromText _
                          , GetApplicationTitle() _
                          , MessageBoxButton.OK _
                          , MessageBoxImage.Exclamation)
            End If
            Return False
        End If
        If File.Exists(fileName) = False Then
            If Not silentMode Then
                MessageBox.Show(String.Format(My.Resources.DatabaseResources.LogFile0DoesNotExistText,
                              fileName), ___BRGeneral.GetApplicationTitle(),
                              MessageBoxButton.OK,
                              MessageBoxImage.Exclamation)
            End If
            Return False
        End If
        If xDoc Is Nothing Then Return False
        If xDoc.Nodes.Count = 0 Then Return False
        ' The document must have a root element named log, or nothing is loaded.
        Dim xml As XElement = xDoc.<log>.FirstOrDefault
        If xml Is Nothing Then
            Return False
        End If

        Dim bLegacyFlag As Boolean = False
        ' A root that binds no mlv namespace prefix marks the older layout, whose items are read
        ' with SetLegacyXml and skip the external reference lookup.
        If xml.GetNamespaceOfPrefix("mlv") Is Nothing Then
            bLegacyFlag = True
        End If
        Dim bSuccess As Boolean = True
        For Each s As XElement In xml.Elements
            Dim bLoadThisSection As Boolean = False
            Select Case s.Name.LocalName.ToLower
                Case "logsection"
                    ' A logsection matches through its first child whose type attribute is the XML
                    ' name of the hour start item type; a section without such a child is skipped.
                    If specificTime >= TimeSpan.Zero Then
                        Dim specificSectionTime As TimeSpan
                        Dim selectedSection As XElement = s.Elements.Where(Function(l) ReadAttributeNoDefault(l, "type") = MediaEngCoreShared.GetItemTypeName(MyriadItemTypes.HourStart, ItemDescriptionTypeEnum.Xml) _
                                                                           ).Select(Function(l) l).FirstOrDefault

                        If selectedSection Is Nothing Then Exit Select
                        Dim referenceTimeValue As String = ReadSettingFromXml(selectedSection, "referenceTime", "")
                        If referenceTimeValue > "" Then
                            ' The TryParse result is ignored; on failure the value stays
                            ' TimeSpan.Zero, so such a section only matches a specificTime of
                            ' zero.
                            TimeSpan.TryParse(referenceTimeValue, specificSectionTime)
                        Else
                            Dim sectionReferenceTime As XAttribute = selectedSection.Attribute("referenceTime")
                            If sectionReferenceTime IsNot Nothing Then
                                Try
                                    ' The attribute may hold a full date and time, and only its
                                    ' time of day is compared. Parse errors are swallowed and
                                    ' leave the time at zero.
                                    Dim dt As Date = Date.Parse(sectionReferenceTime.Value)
                                    If dt.Kind = DateTimeKind.Unspecified Then
                                        dt = Date.SpecifyKind(dt, DateTimeKind.Local)
                                    End If
                                    specificSectionTime = dt.TimeOfDay
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        ' The match is exact, so a reference time of 14:00:00 matches a
                        ' specificTime of 14:00 but not 14:00:01.
                        If specificSectionTime <> specificTime Then Exit Select
                        bLoadThisSection = True
                    Else
                        bLoadThisSection = True
                    End If

                ' A loghour carries its own reference time, unlike a logsection, which takes it
                ' from an hour start child.
                Case "loghour"
                    If specificTime >= TimeSpan.Zero Then
                        Dim specificNextHourTime As TimeSpan
                        Dim referenceTimeValue As String = ReadSettingFromXml(s, "referenceTime", "")
                        If referenceTimeValue > "" Then
                            TimeSpan.TryParse(referenceTimeValue, specificNextHourTime)
                        Else
                            Dim sectionReferenceTime As XAttribute = s.Attribute("referenceTime")
                            If sectionReferenceTime IsNot Nothing Then
                                Try
                                    Dim dt As Date = Date.Parse(sectionReferenceTime.Value)
                                    If dt.Kind = DateTimeKind.Unspecified Then
                                        dt = Date.SpecifyKind(dt, DateTimeKind.Local)
                                    End If
                                    specificNextHourTime = dt.TimeOfDay
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        If specificNextHourTime = specificTime Then
                            bLoadThisSection = True
                        End If
                    Else
                        bLoadThisSection = True
                    End If
            End Select
            ' Elements named anything other than logsection or loghour never set the flag, so they
            ' are skipped.
            If Not bLoadThisSection Then Continue For
            For Each t As XElement In s.Elements
                Select Case t.Name.LocalName.ToLower
                    ' Items are read and added one at a time in document order, and each external
                    ' reference lookup is awaited before the next item.
                    Case "item", "logitem"
                        Dim li As New LogItem
                        With li
                            If bLegacyFlag Then
                                .SetLegacyXml(t)
                            Else
                                .SetXml(t)
                                If _LookupMediaIdViaExternalReference _
                                            AndAlso .MediaExternalReference > "" Then
                                    .MediaId = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(.MediaExternalReference, True)
                                End If
                            End If
                        End With
                        ' An item whose type is still Null after reading is dropped without
                        ' reaching AddLogItem.
                        If li.ItemType = MyriadItemTypes.Null Then Continue For
                        If AddLogItem(li, bLegacyFlag, True, silentMode) Then
                            bSuccess = True
                        End If
                End Select
            Next
        Next

        Return bSuccess
    End Function

    ''' <summary>
    ''' Serial and Advertising logs return every item whatever the hour; other log types keep only
    ''' items whose SequenceBase equals the one derived from hourDateTime.
    ''' </summary>
    Public Async Function GetItemsForHourAsync(ByVal hourDateTime As DateTime _
                        , ByVal readMediaInfoLevel As MediaItemAdditionalInfoEnum?) As Task(Of List(Of LogItem))
        Dim hourStartSeqNbr As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourDateTime)
        Dim liList As List(Of LogItem)

        Select Case _LogFileType
            Case LogFileTypeEnum.Serial _
                , LogFileTypeEnum.Advertising
                liList = LogItems.ToList
            Case Else
                liList = (From li In LogItems
                          Where li.SequenceBase = hourStartSeqNbr).ToList
        End Select
        ' Media is only fetched when a level is requested and a database is attached; otherwise
        ' the items come back as they are.
        If readMediaInfoLevel IsNot Nothing _
                    AndAlso _MyriadDatabase IsNot Nothing Then

            For Each li As LogItem In liList
                If li.MediaId <= 0 Then Continue For
                ' Any flag bit shared between the loaded level and the requested level counts as
                ' already loaded.
                If li.MediaItem IsNot Nothing _
                            AndAlso (li.MediaItem.InformationLevel And readMediaInfoLevel.Value) Then Continue For
                ' Because the property is passed ByRef, VB writes the out value back, so a hit
                ' fills li.MediaItem directly and a miss sets it to Nothing.
                If _GetItemMediaCache IsNot Nothing _
                            AndAlso _GetItemMediaCache.TryGetValue(key:=li.MediaId _
                                                                       , value:=li.MediaItem) Then
                    Continue For
                End If
                Dim mi As MediaItem = (Await _MyriadDatabase.Media.ReadItemAsync(li.MediaId _
                                                                    , _StationId _
                                                                    , _AttributesStationId _
                                                                    , readMediaInfoLevel.Value _
                                                                    , 0 _
                                                                    , True))?.Result
                ' Only media with a non-negative TotalLength is attached and cached; the cache is
                ' created on first use and is keyed by media id alone.
                If mi IsNot Nothing _
                            AndAlso mi.TotalLength >= TimeSpan.Zero Then
                    li.MediaItem = mi
                    If _GetItemMediaCache Is Nothing Then
                        _GetItemMediaCache = New Dictionary(Of Integer, MediaItem)
                    End If
                    _GetItemMediaCache.Item(li.MediaId) = mi
                End If
            Next
        End If

        Return liList
    End Function

    ''' <summary>
    ''' Loads a JSON log file into this log, either whole or limited to one local hour picked from
    ''' currentOrNext and specificHour.
    ''' </summary>
    Private Async Function LoadMyriadMainLogJsonAsync(filename As String _
                                                      , logFileBaseDateTimeLocal As DateTime _
                                                      , silentMode As Boolean _
                                                      , currentOrNext As LoadPeriodEnum _
                                                      , specificHour As TimeSpan) As Task(Of Boolean)

        EnterMethod2()
        ' The method contains no real awaits, so this keeps it asynchronous while all the work
        ' runs synchronously.
        Await Task.CompletedTask
        ' The user is asked only for an interactive query with no hour given. Cancel returns at
        ' once, and that path calls ExitMethod2 itself because the Finally comes later.
        If specificHour < TimeSpan.Zero _
                    And currentOrNext = LoadPeriodEnum.Query _
                    And silentMode = False Then

            Select Case MessageBox.Show(My.Resources.DatabaseResources.LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText _
                                        , GetApplicationTitle() _
                                        , MessageBoxButton.YesNoCancel _
                                        , MessageBoxImage.Question)

                Case MessageBoxResult.Cancel
                    ExitMethod2(, "User cancelled")
                    Return False

                Case MessageBoxResult.Yes
                    currentOrNext = LoadPeriodEnum.Current

                Case MessageBoxResult.No
                    currentOrNext = LoadPeriodEnum.All
            End Select
        End If

        ' Every period ends up as SpecificHour or All. Query and Day fall to All, and SpecificTime
        ' keeps the given specificHour as it is.
        Select Case currentOrNext
            Case LoadPeriodEnum.Current
                specificHour = New TimeSpan(Now.Hour, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour
            Case LoadPeriodEnum.NextItems
                ' Mod 24 wraps the hour, so at 23:30 the next hour is 00:00 of the same day.
                specificHour = New TimeSpan((Now.Hour + 1) Mod 24, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour
            Case LoadPeriodEnum.SpecificHour, LoadPeriodEnum.SpecificTime
                currentOrNext = LoadPeriodEnum.SpecificHour
            Case Else
                currentOrNext = LoadPeriodEnum.All
        End Select

        Try
            ' The whole file is read and deserialized with Json.NET in one step, so a missing file
            ' or bad JSON lands in the Catch.
            Dim liListAll As List(Of LogItem) = Newtonsoft.Json.JsonConvert _
                                                    .DeserializeObject(Of List(Of LogItem))(
                                                        File.ReadAllText(filename))
            Dim liListLoad As List(Of LogItem)

            If currentOrNext = LoadPeriodEnum.SpecificHour Then
                ' Each item's sequence base is turned from UTC into local time before comparing.
                ' For example, at UTC+1 with specificHour 14:00, an item whose base is 13:00 UTC
                ' is kept.
                liListLoad = (From li In liListAll
                              Where li.SequenceBaseDateTimeUtc.ToLocalTime.TimeOfDay = specificHour).ToList
            Else
                liListLoad = liListAll
            End If

            For Each li As LogItem In liListLoad
                ' Without preservation, scheduling attributes are wiped. The Information and
                ' InformationString slots are indexed one above each attribute type value from
                ' General to Produced.
                If PreserveSchedulingAttributes = False Then
                    li.SchedulerSettings.ItemAttributes.Clear()
                    li.SchedulerSettings.PreventedAttributes.Clear()
                    For a As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.General To AttributeTypeInfo.AttributesTypeEnum.Produced
                        li.Information(a + 1) = 0
                        li.InformationString(a + 1) = ""
                    Next
                End If
                ' Any media item that came from the file is discarded.
                li.MediaItem = Nothing  'Use cache
            Next

            ' AddLogItem's result is ignored, so the method returns True once the file parses,
            ' even if no item was added.
            For i As Integer = 0 To liListLoad.Count - 1
                AddLogItem(liListLoad.Item(i), False, True, silentMode)
            Next
            Return True
        Catch ex As Exception
            ' A failed read is reported through ReportError, with silentMode passed on, and the
            ' method returns False.
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingLogFileValueText, filename), ex, silentMode, False)
            Return False
        Finally
            ExitMethod2()
        End Try

    End Function

End Class
