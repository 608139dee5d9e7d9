Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

''' <summary>
''' A class which specifies parameters common to various ScheduleLogs parameters classes, which are also strongly normalized to DateTimes in Local Time
''' </summary>
Public Class ScheduleLogsParamsWithDatesBase
    Inherits ScheduleLogsParamsBase
    Private _FirstHourUtc As DateTime

    Private _LastHourUtc As DateTime

    Private _FirstHourUtcString As String

    Private _LastHourUtcString As String

    ''' <summary>
    ''' The first item that is scheduled or returned, expressed as the Hour (at the Local time).
    ''' This is deprecated
    ''' </summary>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property FirstHourUtc As DateTime
        Get
            Return _FirstHourUtc
        End Get
        Set(value As DateTime)
            _FirstHourUtc = value
        End Set
    End Property

    ''' <summary>
    ''' The last item that is scheduled or returned, expressed as the Hour (at the Local time)
    ''' This is deprecated
    ''' </summary>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property LastHourUtc As DateTime
        Get
            Return _LastHourUtc
        End Get
        Set(value As DateTime)
            _LastHourUtc = value
        End Set
    End Property

    ''' <summary>
    ''' The first item that is scheduled or returned, expressed as a string in the format yy-MM-dd HH
    ''' </summary>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property FirstHourUtcString As String
        Get
            Return _FirstHourUtcString
        End Get
        Set(value As String)
            ' While the stored value is Nothing, every assignment raises the notification,
            ' including assigning Nothing. After that, it is raised only when the value changes.
            If _FirstHourUtcString Is Nothing OrElse Not _FirstHourUtcString.Equals(value) Then
                _FirstHourUtcString = value
                NotifyPropertyChanged("FirstHourUtcString")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last item that is scheduled or returned, expressed as a string in the format yy-MM-dd HH
    ''' </summary>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property LastHourUtcString As String
        Get
            Return _LastHourUtcString
        End Get
        Set(value As String)
            If _LastHourUtcString Is Nothing OrElse Not _LastHourUtcString.Equals(value) Then
                _LastHourUtcString = value
                NotifyPropertyChanged("LastHourUtcString")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Parses the FirstHourUtcString to a DateTime in UTC. 
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFirstHourUtc() As DateTime
        Dim parsed As DateTime = ParseDate(FirstHourUtcString)
        ' A failed parse is signalled by DateTime.MinValue, and callers such as HasValidDateRange
        ' and ResolveDateRange test for it.
        If parsed <= DateTime.MinValue Then Return DateTime.MinValue

        ' A value without a kind is taken as local time, so ToUniversalTime converts from local. A
        ' value already marked Utc passes through that call unchanged.
        If parsed.Kind = DateTimeKind.Unspecified Then
            parsed = DateTime.SpecifyKind(parsed, DateTimeKind.Local)
        End If

        ' This truncates to the start of the hour in local time before converting. For example, a
        ' parsed 14:37:12 becomes 14:00:00 local and then that instant in UTC.
        parsed = parsed.Date.AddHours(parsed.Hour)

        Return parsed.ToUniversalTime
    End Function

    ''' <summary>
    ''' Parses the LastHourUtcString to a DateTime in UTC, at the last second of that hour
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLastHourUtc() As DateTime
        Dim parsed As DateTime = ParseDate(LastHourUtcString)
        If parsed <= DateTime.MinValue Then Return DateTime.MinValue

        If parsed.Kind = DateTimeKind.Unspecified Then
            parsed = DateTime.SpecifyKind(parsed, DateTimeKind.Local)
        End If

        ' This moves to the last second of the parsed hour. For example, 14:37 becomes 14:59:59.
        ' For hour 23, AddHours(24) rolls to the next midnight and the minus one second brings it
        ' back to 23:59:59 on the same day.
        parsed = parsed.Date.AddHours(parsed.Hour + 1).AddSeconds(-1)

        Return parsed.ToUniversalTime
    End Function

    ''' <summary>
    ''' Returns if this has provided a valid date range from the string values
    ''' </summary>
    ''' <returns></returns>
    Public Function HasValidDateRange() As Boolean
        If String.IsNullOrWhiteSpace(FirstHourUtcString) OrElse String.IsNullOrWhiteSpace(LastHourUtcString) Then
            Return False
        Else
            ' Both ends must parse; one valid end is not enough.
            Return GetFirstHourUtc() > DateTime.MinValue AndAlso GetLastHourUtc() > DateTime.MinValue
        End If
    End Function

    ''' <summary>
    ''' Converts the FirstHourUtcString and LastHourUtcString to the UTC DateTime in FirstHourUtc and LastHourUtc. If this is empty, it will use the current time instead. 
    ''' This has no effect if FirstHourUtc and / or LastHourUtc are populated
    ''' </summary>
    Public Sub ResolveDateRange()
        ' This returns early if either DateTime property is already set, or if both strings are
        ' blank. If only one string is supplied, the other end falls back to the current UTC hour
        ' below.
        If FirstHourUtc > DateTime.MinValue Or LastHourUtc > DateTime.MinValue _
            OrElse (String.IsNullOrWhiteSpace(FirstHourUtcString) AndAlso String.IsNullOrWhiteSpace(LastHourUtcString)) Then Return

        ' A Nothing string compares equal to "" here, so it is skipped. A string that does not
        ' parse leaves MinValue, which the fallback lines then replace.
        If FirstHourUtcString > "" Then FirstHourUtc = GetFirstHourUtc()
        If LastHourUtcString > "" Then LastHourUtc = GetLastHourUtc()
        ' Defaults to the start of the current UTC hour. For example, at 14:37 UTC this gives
        ' 14:00:00 here and 14:59:59 on the next line.
        Dim nowUtc As DateTime = DateTime.UtcNow
        If FirstHourUtc <= DateTime.MinValue Then FirstHourUtc = New DateTime(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 0, 0, DateTimeKind.Utc)
        If LastHourUtc <= DateTime.MinValue Then LastHourUtc = New DateTime(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 59, 59, DateTimeKind.Utc)
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(reason As MyriadCore6.ScheduleReasonEnum)
        MyBase.New(reason)
    End Sub
End Class

Public Module DbCoreMethods
    ''' <summary>
    ''' Converts the file from a V5 version to a V6 version
    ''' </summary>
    ''' <param name="filenameV5"></param>
    ''' <param name="filenameV6"></param>
    ''' <returns></returns>
    Public Function ConvertV5FileToV6(filenameV5 As String, filenameV6 As String) As BooleanResult
        Const debugMode As DebugMode = DebugMode.Function
        EnterMethod2(debugMode, $"'{filenameV5}' to '{filenameV6}'")

        Try
            If CheckFileExists(filenameV5) Then
                Dim contentsToManage As String = IO.File.ReadAllText(filenameV5)
                ' An empty file writes nothing, yet the result is still reported as success.
                If contentsToManage > "" Then
                    ' These are plain text replacements, so every occurrence anywhere in the file
                    ' is renamed, including inside data values.
                    contentsToManage = contentsToManage.Replace("MyriadMediaEngineCore5", "MyriadMediaEngineCore6").Replace("MyriadDatabaseCore5", "MyriadDatabaseCore6").Replace("MyriadPlayoutCore5", "MyriadPlayoutCore6")
                    IO.File.WriteAllText(filenameV6, contentsToManage)
                End If

                ExitMethod2(debugMode)
                Return BooleanResult.TrueResult()
            Else
                ExitMethod2(debugMode, "File not found")
                Return New BooleanResult(False, Localisation.My.Resources.GeneralResources.FileNotFoundText)
            End If
        Catch ex As Exception
            ' The failure is reported and returned as a result, never thrown to the caller.
            Dim report As String = ReportError($"converting the file '{filenameV5}' to '{filenameV6}'", ex, True)
            ExitMethod2(debugMode, "Failed")
            Return New BooleanResult(False, ex) With {.FailMessage = report}
        End Try
    End Function

    ''' <summary>
    ''' Gets the Contact as a MyriadUser, or Nothing if it isn't one.
    ''' </summary>
    ''' <param name="contact"></param>
    ''' <returns></returns>
    <Extension>
    Public Function GetAsMyriadUser(contact As Directory6.Contact) As MyriadUser
        If contact Is Nothing Then Return Nothing
        ' Any contact that is not a MyriadUser gives Nothing.
        Return TryCast(contact, MyriadUser)
    End Function

    ''' <summary>
    ''' Gets the appropriate SQL script timeout in seconds
    ''' </summary>
    ''' <param name="extended">True to use an extended script</param>
    ''' <returns></returns>
    Public Function GetSqlScriptTimeoutSeconds(extended As Boolean) As Integer
        ' When the Azure storage is connected, the timeout is always 300 seconds, whatever the
        ' value of extended.
        If AzureMethods.AzureStorage.IsConnected Then Return 300
        Return If(extended, 60, 30)
    End Function

    ''' <summary>
    ''' Converts a set of LogItems into a Clock. This will not populate the ClockReference 
    ''' </summary>
    ''' <param name="stationId"></param>
    ''' <param name="items"></param>
    ''' <param name="resetScheduledItems">True to reset any scheduled items back to nothing</param>
    ''' <returns></returns>
    Public Function ConvertLogItemsToClock(stationId As Integer, items As LogItems, resetScheduledItems As Boolean) As Schedule.Clock
        Const debugMode As DebugMode = DebugMode.Function
        EnterMethod2(debugMode)

        If items Is Nothing Then
            ExitMethod2(debugMode, "No items supplied")
            Return Nothing
        End If

        Dim result As New Schedule.Clock With {.ClockType = Schedule.ClockInfo.ClockTypeEnum.AdvancedClock}
        Dim currentItemIndex As Integer = 0
        ' A While loop is used rather than For because the VirtualLog branch removes entries from
        ' items, and the Count bound has to be re-read each pass. The caller's LogItems collection
        ' and its items are modified in place, and those same objects end up in the clock.
        While currentItemIndex < items.Count
            Dim item As LogItem = items(currentItemIndex)
            ' Log-specific position data is cleared so clock items carry no reference or sequence
            ' from the source log.
            item.Reference = 0
            item.SequenceBase = 0
            item.SequenceIndex = 0

            Select Case item.ItemType
                Case MyriadItemTypes.ILog
                    ' The hour-start item supplies the clock name and show details, but it is not
                    ' added to ClockItems. If several are present, the last one wins.
                    Dim hourStart As New ILog.HourStartItem(item)
                    With result
                        .ClockReference = 0
                        .ClockName = String.Format(My.Resources.DatabaseResources.BasedOnColon0Text, hourStart.ShowName)
                        .ShowPresenters = hourStart.ShowPresenters
                        .HourMode = hourStart.HourMode
                        .ShowTitle = hourStart.ShowTitle
                    End With
                Case MyriadItemTypes.Linked, MyriadItemTypes.FloatingLinked, MyriadItemTypes.QuickLinkItem
                    ' Only the position within the hour is kept, set on tick zero. For example,
                    ' 14:23:45.500 on any date becomes 0001-01-01 00:23:45.500, so the item lines
                    ' up at minute 23 in whichever hour the clock is used.
                    item.ReferenceDateTimeUtc = New Date(0).Add(New TimeSpan(0, 0, item.ReferenceDateTimeUtc.Minute, item.ReferenceDateTimeUtc.Second, item.ReferenceDateTimeUtc.Millisecond))
                    result.ClockItems.Add(item)
                Case MyriadItemTypes.LogView
                    result.ClockItems.Add(item)
                Case MyriadItemTypes.VirtualLog
                    Dim nextIndex As Integer = currentItemIndex + 1
                    While nextIndex < items.Count
                        Dim nextItem As LogItem = items(nextIndex)
                        If nextItem.ItemType <> MyriadItemTypes.VirtualLog OrElse Not nextItem.ReferenceDateTimeUtc = item.ReferenceDateTimeUtc Then Exit While
                        items.Remove(nextItem)
                    End While

                    ResetLogItem(item, True)
                    item.ReferenceDateTimeUtc = New Date(0).Add(New TimeSpan(0, 0, item.ReferenceDateTimeUtc.Minute, item.ReferenceDateTimeUtc.Second, item.ReferenceDateTimeUtc.Millisecond))
                    result.ClockItems.Add(item)
                Case MyriadItemTypes.Song, MyriadItemTypes.Comm
                    ResetLogItem(item, resetScheduledItems)
                    If item.SchedulerSettings IsNot Nothing Then
                        'Extract all scheduler attributes into real attributes
                        Dim schedAttributes As List(Of Integer) = item.SchedulerSettings.GetScheduledAttributes(AttributeTypeInfo.AttributesTypeEnum.Attribute).Select(Function(a) a.AttributeNumber).ToList
                        ' Existing item attributes are replaced by the scheduled attribute ids
                        ' only.
                        item.SchedulerSettings.ItemAttributes.Clear()
                        For Each attributeId As Integer In schedAttributes
                            item.SchedulerSettings.ItemAttributes.Add(New ItemAttribute(stationId, AttributeTypeInfo.AttributesTypeEnum.Attribute, 1, attributeId))
                        Next

                        ' The first scheduled attribute is also copied into Information(2). When
                        ' there are none, that slot keeps whatever ResetLogItem left there.
                        If schedAttributes.Count >= 1 Then item.Information(2) = schedAttributes(0)
                    End If
                    result.ClockItems.Add(item)
                Case MyriadItemTypes.VoiceTrack, MyriadItemTypes.SpecificStaticSound, MyriadItemTypes.MicrophoneItem, MyriadItemTypes.CallItem
                    ResetLogItem(item, False)
                    result.ClockItems.Add(item)
                Case MyriadItemTypes.AiVoiceLink
                    If item.IsAiVoiceLink Then
                        Dim voiceLinkItem As New AiVoiceLinkItem(item)
                        ' A link that already has a status is sent back to script generation with
                        ' its sections cleared, so the clock holds no generated script.
                        If voiceLinkItem.Status > 0 Then
                            voiceLinkItem.Sections.Clear()
                            voiceLinkItem.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration
                            voiceLinkItem.Params.UseManualScript = False
                            voiceLinkItem.SetIntoLogItem(item)
                        Else
                            ResetLogItem(item, False)
                        End If
                    Else
                        ResetLogItem(item, True)
                        ' An item typed as an AI voice link that does not pass IsAiVoiceLink is
                        ' turned into a placeholder with a single note.
                        item.ItemType = MyriadItemTypes.Placeholder
                        item.Notes.Clear()
                        item.Notes.Add(New ItemNote("Voice link placeholder", NoteType.NotesTypeEnum.Music))
                    End If
                    result.ClockItems.Add(item)
                Case Else
                    ' Items that are not media types are added without any reset.
                    If MediaEngCoreShared.IsMyriadTypeMediaItem(item.ItemType, False) Then ResetLogItem(item, resetScheduledItems)
                    result.ClockItems.Add(item)
            End Select
            currentItemIndex += 1
        End While

        ExitMethod2(debugMode, $"'{result.ClockName}' ({result.ClockItems.Count} items)")
        Return result
    End Function

    Private Sub ResetLogItem(item As LogItem, removeItemInformation As Boolean)
        With item
            ' This strips the item's identity (media, title, artists, information slots 1 to 6,
            ' notes and length) and marks it Bad. Without this, the template would still point at
            ' specific media.
            If removeItemInformation Then
                .ItemStatus = LogItemStatusEnum.Bad
                .MediaId = 0
                .ItemTitle = ""
                .Artists.Clear()
                .ForceItemSubTitle = ""
                item.ClearTitleAndArtistIds(False)
                For dataIndex As Integer = 1 To 6
                    .Information(dataIndex) = 0
                    .InformationString(dataIndex) = ""
                Next
                .Notes?.Clear()
                .ActualLength = TimeSpan.Zero
            End If
            ' Playback offsets, volume points and trimming are always cleared, even when the
            ' item's identity is kept.
            .StartOffset = Nothing
            .ExtroOffset = TimeSpan.Zero
            .VolumePoints = New List(Of MediaVolumePoint)
            .AutoTrim = TimeSpan.Zero
            .AutoTrimMode = LogItem.AutoTrimModeEnum.None
            .AutoTrimPlayRate = 1
        End With
    End Sub

    ''' <summary>
    ''' Gets the purely text item in the RSS item which can be rendered as HTML
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    Public Function GetMainTextFromRssFeedItem(item As ServiceModel.Syndication.SyndicationItem) As String
        'Take the summary if it has text, otherwise the content
        Dim result As String = ""
        ' The summary is preferred whenever it has any text. Content is used only when there is no
        ' summary text.
        If item.Summary IsNot Nothing AndAlso item.Summary.Text > "" Then
            If TypeOf item.Summary Is ServiceModel.Syndication.TextSyndicationContent Then
                Dim text As String = If(item.Summary.Text, "")
                Try
                    ' The presence of a closing tag is the only test for HTML. Text without one
                    ' just has "<br />" replaced with CRLF, while the HTML path separates
                    ' fragments with LF.
                    If text.IndexOf("</") >= 0 Then
                        Dim contentDoc As New HtmlAgilityPack.HtmlDocument
                        contentDoc.LoadHtml(text)
                        For Each documentNode In contentDoc.DocumentNode.SelectNodes("//text()")
                            Dim hx As String = documentNode.InnerText
                            Try
                                ' A decode failure keeps the raw node text. Only the summary path
                                ' decodes entities; the content path below does not.
                                hx = Net.WebUtility.HtmlDecode(hx)
                            Catch ex As Exception

                            End Try
                            If Not String.IsNullOrWhiteSpace(hx) Then
                                'This sort of works... the whitespace handling Is highly vulnerable
                                Dim splits() As String = hx.Split(vbLf)
                                For Each fragment As String In splits
                                    ' Leading tabs are removed from each line so that indented
                                    ' markup does not indent the output.
                                    While fragment.StartsWith(vbTab)
                                        fragment = fragment.Substring(1)
                                    End While
                                    fragment = fragment.Replace("&nbsp;", " ")
                                    If fragment > "" Then result &= fragment & vbLf
                                Next
                            End If
                        Next
                    Else
                        result = text.Replace("<br />", vbCrLf)
                    End If
                Catch ex As Exception
                    ' Any parse failure in the summary path falls back to the plain replacement of
                    ' the whole summary.
                    result = item.Summary.Text.Replace("<br />", vbCrLf)
                End Try
            Else
                result = item.Summary.Text.Replace("<br />", vbCrLf)
            End If
        ElseIf TypeOf item.Content Is ServiceModel.Syndication.TextSyndicationContent Then
            Dim text As String = If(CType(item.Content, ServiceModel.Syndication.TextSyndicationContent).Text, "")
            Try
                If text.IndexOf("</") >= 0 Then
                    Dim contentDoc As New HtmlAgilityPack.HtmlDocument
                    contentDoc.LoadHtml(text)
                    For Each documentNode In contentDoc.DocumentNode.SelectNodes("//text()")
                        Dim nodeText As String = documentNode.InnerText
                        If nodeText > "" Then
                            Dim splits() As String = nodeText.Split(vbLf)
                            For Each fragment As String In splits
                                While fragment.StartsWith(vbTab)
                                    fragment = fragment.Substring(1)
                                End While
                                fragment = fragment.Replace("&nbsp;", " ")
                                If fragment > "" Then result &= fragment & vbLf
                            Next
                        End If
                    Next
                Else
                    result = text.Replace("<br />", vbCrLf)
                End If
            Catch ex As Exception
                ' On failure the error is reported, and whatever text had already been accumulated
                ' is returned.
                ReportError("processing an item from the traffic provider " & text, ex, True)
            End Try
        End If

        Return result
    End Function

    Public Function ProcessHtml(documentHtml As String, showLargeFonts As Boolean, fontFamily As Windows.Media.FontFamily, wrapInUtf8Html As Boolean) As String
        Try
            Dim mainDoc As New HtmlAgilityPack.HtmlDocument
            mainDoc.LoadHtml(documentHtml)
            Dim bodyTag As HtmlAgilityPack.HtmlNode = mainDoc.DocumentNode.SelectSingleNode("//body")
            ' For input without a body, the whole input is wrapped in one and reparsed. If that
            ' still yields no body, the input is returned unchanged.
            If bodyTag Is Nothing Then
                Dim bodyHtml As HtmlAgilityPack.HtmlNode = mainDoc.CreateElement("body")
                bodyHtml.InnerHtml = documentHtml
                mainDoc.LoadHtml(bodyHtml.OuterHtml)
                bodyTag = mainDoc.DocumentNode.SelectSingleNode("//body")
                If bodyTag Is Nothing Then Return documentHtml
            End If

            bodyTag.SetAttributeValue("onselectstart", "window.event.returnValue=false;")
            Dim style As String = bodyTag.GetAttributeValue("style", "")
            ' The new rules are appended after any existing inline style, so earlier declarations
            ' are kept.
            style &= " margin: 2 !important; "

            If Common6.UI.TelerikMethods.Current.IsDarkTheme Then style &= " scrollbar-face-color: #4a4a4a;
scrollbar-highlight-color: #2b2b2b;
scrollbar-3dlight-color: #3b3b3b;
scrollbar-darkshadow-color: #1a1a1a;
scrollbar-shadow-color: #2b2b2b;
scrollbar-arrow-color: #ffffff;
scrollbar-track-color: #2b2b2b;"

            If showLargeFonts Then style &= " zoom: 200%;"

            ' A Nothing font family compares as empty here and adds no font rule.
            If fontFamily?.Source > "" Then style &= $" font-family: {fontFamily.Source};"
            bodyTag.SetAttributeValue("style", style)

            Dim result As String = mainDoc.DocumentNode.OuterHtml

            If wrapInUtf8Html Then
                Try
                    ' The wrapper throws on empty input or a missing body. In that case the
                    ' unwrapped result is kept.
                    Dim wrappedHtml As String = WrapBodyIntoFullPageUtf8(result, "")
                    If wrappedHtml > "" Then result = wrappedHtml
                Catch ex As Exception
                    'Error wrapping the text... skip!
                End Try

            End If

            Return result
        Catch ex As Exception
            ' Any failure returns the caller's HTML untouched.
            Return documentHtml
        End Try
    End Function

    ''' <summary>
    ''' Takes an HTML string containing a &lt;body&gt; element and wraps it in an html element
    ''' </summary>
    ''' <param name="bodyHtmlWithBodyTag"></param>
    ''' <param name="title"></param>
    ''' <returns></returns>
    Public Function WrapBodyIntoFullPageUtf8(bodyHtmlWithBodyTag As String, Optional title As String = "Document") As String
        If String.IsNullOrWhiteSpace(bodyHtmlWithBodyTag) Then
            Throw New ArgumentException("Input HTML is empty.")
        End If

        ' Load and find the <body> node
        Dim inputDoc As New HtmlAgilityPack.HtmlDocument With {
            .OptionFixNestedTags = True
        }
        ' OptionFixNestedTags lets malformed nesting still produce a findable body node.
        inputDoc.LoadHtml(bodyHtmlWithBodyTag)

        Dim bodyNode = inputDoc.DocumentNode.SelectSingleNode("//body")
        If bodyNode Is Nothing Then
            Throw New InvalidOperationException("Input must contain a <body>...</body> element.")
        End If

        ' Create new HTML document structure
        Dim outputDoc As New HtmlAgilityPack.HtmlDocument()

        Dim htmlNode = HtmlAgilityPack.HtmlNode.CreateNode("<html></html>")
        Dim headNode = HtmlAgilityPack.HtmlNode.CreateNode("<head></head>")

        Dim metaNode = HtmlAgilityPack.HtmlNode.CreateNode("<meta charset='utf-8' />")
        Dim titleNode = HtmlAgilityPack.HtmlNode.CreateNode("<title></title>")
        ' The title is entitized so that its text cannot be parsed as markup.
        titleNode.InnerHtml = HtmlAgilityPack.HtmlEntity.Entitize(title)

        ' Assemble <html><head><meta><title>...</title></head></html>
        headNode.AppendChild(metaNode)
        headNode.AppendChild(titleNode)
        htmlNode.AppendChild(headNode)

        ' Import original <body>
        Dim clonedBody = bodyNode.CloneNode(True)
        ' A clone is appended so the input document is left unaltered.
        htmlNode.AppendChild(clonedBody)

        outputDoc.DocumentNode.AppendChild(htmlNode)
        outputDoc.OptionOutputAsXml = False ' Force HTML, not XHTML

        Return outputDoc.DocumentNode.OuterHtml
    End Function

    ''' <summary>
    ''' Takes an HTML string containing a &lt;body&gt; element and wraps it in an html element, presumably ISO-8859-1 as this is an ILM voicebag
    ''' </summary>
    ''' <param name="bodyHtmlWithBodyTag"></param>
    ''' <param name="title"></param>
    ''' <returns></returns>
    Public Function WrapBodyIntoFullPageIso88591(bodyHtmlWithBodyTag As String, Optional title As String = "") As String
        If String.IsNullOrWhiteSpace(bodyHtmlWithBodyTag) Then
            Throw New ArgumentException("Input HTML is empty.")
        End If

        ' Load and find the <body> node
        Dim inputDoc As New HtmlAgilityPack.HtmlDocument With {
            .OptionFixNestedTags = True
        }
        inputDoc.LoadHtml(bodyHtmlWithBodyTag)

        Dim bodyNode = inputDoc.DocumentNode.SelectSingleNode("//body")
        If bodyNode Is Nothing Then
            Throw New InvalidOperationException("Input must contain a <body>...</body> element.")
        End If

        ' Create new HTML document structure
        Dim outputDoc As New HtmlAgilityPack.HtmlDocument()

        Dim htmlNode = HtmlAgilityPack.HtmlNode.CreateNode("<html></html>")
        Dim headNode = HtmlAgilityPack.HtmlNode.CreateNode("<head></head>")
        Dim titleNode = HtmlAgilityPack.HtmlNode.CreateNode("<title></title>")
        titleNode.InnerHtml = HtmlAgilityPack.HtmlEntity.Entitize(title)
        ' The charset is only declared in the meta tag. The returned value is still a .NET string.
        Dim metaNode = HtmlAgilityPack.HtmlNode.CreateNode("<meta http-equiv='Content-Type' content='text/html; charset=iso-8859-1' />")

        ' Assemble <html><head><meta><title>...</title></head></html>
        headNode.AppendChild(metaNode)
        headNode.AppendChild(titleNode)
        htmlNode.AppendChild(headNode)

        ' Import original <body>
        Dim clonedBody = bodyNode.CloneNode(True)
        htmlNode.AppendChild(clonedBody)

        outputDoc.DocumentNode.AppendChild(htmlNode)

        Dim iso88591Body As Text.Encoding = Text.Encoding.GetEncoding("iso-8859-1")
        Return outputDoc.DocumentNode.OuterHtml
    End Function

    ''' <summary>
    ''' Finds the index of a log reference in a List of LogItems
    ''' </summary>
    ''' <param name="logItems"></param>
    ''' <param name="logReference"></param>
    ''' <returns></returns>
    <Extension>
    Public Function IndexOfLogReference(logItems As List(Of LogItem), logReference As Integer) As Integer
        ' Returns the position of the first item with this reference, or -1 when none matches.
        Dim firstItem As LogItem = (From logItem In logItems.ToList
                                    Where logItem.Reference.Equals(logReference)
                                    Select logItem).FirstOrDefault
        If firstItem Is Nothing Then Return -1 Else Return logItems.IndexOf(firstItem)
    End Function

    ''' <summary>
    ''' Inserts items in an enumerable into a List of LogItems
    ''' </summary>
    ''' <param name="logItems"></param>
    ''' <param name="index"></param>
    ''' <param name="itemsToInsert"></param>
    <Extension>
    Public Sub InsertItems(logItems As List(Of LogItem), index As Integer, itemsToInsert As IEnumerable(Of LogItem))
        If logItems Is Nothing OrElse itemsToInsert Is Nothing Then Exit Sub

        'Add in reverse order so the list is the same order as the added ones
        For currentIndex As Integer = itemsToInsert.Count - 1 To 0 Step -1
            ' Inserting in reverse at the same index preserves the input order. For example,
            ' inserting A, B, C at 2 adds C, then B before it, then A, giving A, B, C.
            logItems.Insert(index, itemsToInsert(currentIndex))
        Next

    End Sub

    ''' <summary>
    ''' Add items in an enumerable to a List of LogItems
    ''' </summary>
    ''' <param name="logItems"></param>
    ''' <param name="items"></param>
    <Extension>
    Public Sub AddItems(logItems As List(Of LogItem), items As IEnumerable(Of LogItem))
        If logItems Is Nothing OrElse items Is Nothing Then Exit Sub
        For Each item As LogItem In items
            logItems.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Finds the parent tile when used in a ResourceDictionary
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="child"></param>
    ''' <returns></returns>
    Public Function FindParentViewTile(Of T As IViewTile)(ByVal child As Windows.DependencyObject) As T
        ' get parent item
        Dim parentObject As Windows.DependencyObject = Windows.Media.VisualTreeHelper.GetParent(child)

        ' we've reached the end of the tree
        If parentObject Is Nothing Then Return Nothing

        ' check if the parent matches the type we're looking for
        If TypeOf parentObject Is IViewTile Then
            ' The search stops at the nearest IViewTile ancestor, not the nearest T. If that
            ' ancestor is a different tile type, this cast throws rather than continuing upward.
            Return CType(CType(parentObject, IViewTile), T)
        Else
            ' use recursion to proceed with next level
            Return FindParentViewTile(Of T)(parentObject)
        End If
    End Function

    ''' <summary>
    ''' Returns if the string is an ILM pattern
    ''' </summary>
    ''' <param name="input"></param>
    ''' <returns></returns>
    Public Function IsIlmPattern(input As String) As Boolean
        If String.IsNullOrWhiteSpace(input) Then Return False
        ' This accepts either "ILM:digits-digits" or bare "digits-digits" as the whole string. The
        ' check is case-sensitive and allows no surrounding whitespace.
        Dim ilmPattern As String = "^(ILM:(\d+)-(\d+)|(\d+)-(\d+))$"
        Return System.Text.RegularExpressions.Regex.IsMatch(input, ilmPattern)
    End Function

    ''' <summary>
    ''' Parses a string and returns the IlmTrackIdentifier if valid, or nothing if not 
    ''' </summary>
    ''' <param name="input"></param>
    ''' <returns></returns>
    Public Function ParseIlmString(input As String) As IlmClient.IlmTrackIdentifier
        'Check if it's an ILM pattern
        If Not IsIlmPattern(input) Then Return Nothing

        'Okay, so attempt to parse
        Return New IlmClient.IlmTrackIdentifier(input)
    End Function

    ''' <summary>
    ''' Returns if the string is a Media Pool pattern
    ''' </summary>
    ''' <param name="input"></param>
    ''' <returns></returns>
    Public Function IsPoolPattern(input As String) As Boolean
        If String.IsNullOrWhiteSpace(input) Then Return False

        ' The match is case-sensitive and anchored, so "pool:5" or " POOL:5" is rejected.
        Dim pattern As String = "^POOL:(\d+)$"
        Return System.Text.RegularExpressions.Regex.IsMatch(input, pattern)
    End Function

    ''' <summary>
    ''' Parses a string and returns the POOL identifier if valid, or -1 if not 
    ''' </summary>
    ''' <param name="input"></param>
    ''' <returns></returns>
    Public Function ParsePoolString(input As String) As Integer
        'Check if it's a valid pattern
        If Not IsPoolPattern(input) Then Return -1

        'Next attempt to extract the number
        Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(input, "^POOL:(\d+)$")

        'If successful return the number; otherwise, return -1
        If match.Success AndAlso match.Groups.Count = 2 Then
            ' A digit run above 2147483647 still matches the pattern, but Integer.Parse then
            ' throws OverflowException instead of this function returning -1.
            Return Integer.Parse(match.Groups(1).Value)
        End If
        Return -1

    End Function

    ''' <summary>
    ''' Gets if the string is an ILM or Pool pattern
    ''' </summary>
    ''' <param name="input"></param>
    ''' <returns></returns>
    Public Function IsOnlineMediaSourcePattern(input As String) As Boolean
        ' The ILM pattern is tested first. Either pattern is enough for a true result.
        If IsIlmPattern(input) Then Return True
        If IsPoolPattern(input) Then Return True
        Return False
    End Function

End Module
