Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Namespace MyriadNewsDatabaseCore6.Stories
''' <summary>
''' Stores NewsMLItems and provides means to add them, either by loading NewsMLv1, g1 or G2
''' Reading g1 is not yet implemented though
''' </summary>
<DebuggerDisplay("Items: {Count}")>
Public Class NewsMLItemCollection
    Implements IEnumerable(Of NewsMLItem)

    ''' <summary>
    ''' Backing store for every parsed story. Add, both loaders and the recursive package load all
    ''' append here, and Items hands out this same list instance.
    ''' </summary>
    Private _items As New List(Of NewsMLItem)

    ''' <summary>
    ''' Navigator over the whole loaded document. It is assigned only when the root is a G2
    ''' newsMessage, newsItem or packageItem.
    ''' </summary>
    Private _navigator As Xml.XPath.XPathNavigator
    ''' <summary>
    ''' Namespace context attached to every compiled XPath in XQuery and XQueryToList, with the
    ''' prefix nml bound to the root's default namespace. It is created only on the G2 path, so
    ''' those helpers need TryParseFromXDocument to have set it first.
    ''' </summary>
    Private _nsManager As XmlNamespaceManager
    ''' <summary>
    ''' Source location of the current document. In the package branch of LoadNewsMLG2 its directory
    ''' is the base for resolving each itemRef file, so it must be set before parsing starts.
    ''' </summary>
    Private _filePath As String

    Public Function GetEnumerator() As IEnumerator(Of NewsMLItem) Implements IEnumerable(Of NewsMLItem).GetEnumerator
        ' Enumerates the live list, so adding to or clearing the collection while a For Each is
        ' running makes the list enumerator throw InvalidOperationException.
        Return _items.GetEnumerator
    End Function

    ' we need this one because the previous one is a generic type, everything is untyped warning
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function

    ''' <summary>
    ''' Reads the XML at the given path or URI and appends its stories. Returns True when a loader
    ''' ran and False when the root element is not a recognised NewsML form; any read or parse
    ''' failure is rethrown.
    ''' </summary>
    Public Function AddFromUri(path As String) As Boolean
        Try

            Dim settings As New XmlReaderSettings
            ' Ignore skips a DOCTYPE instead of throwing, as the default Prohibit setting would.
            ' Comments, processing instructions and insignificant whitespace are also dropped, so
            ' only elements and text reach the parsers.
            settings.DtdProcessing = DtdProcessing.Ignore
            settings.IgnoreComments = True
            settings.IgnoreProcessingInstructions = True
            settings.IgnoreWhitespace = True
            settings.ValidationType = ValidationType.None

            Dim doc As XDocument
            ' The reader is disposed as soon as the document is in memory and before any parsing,
            ' so the file is not held open while package references are loaded recursively.
            Using reader As XmlReader = XmlReader.Create(path, settings)
                doc = XDocument.Load(reader)
            End Using

            ' Assigned before parsing because package itemRefs are resolved relative to this
            ' path's directory.
            _filePath = path
            Return TryParseFromXDocument(doc)

        Catch ex As Exception
            ' Throw on its own rethrows with the original stack trace; the Finally block still
            ' runs on both success and failure.
            Throw
        Finally
            ExitMethod2(DebugMode.Import, "")
        End Try

    End Function

    ''' <summary>
    ''' Same as AddFromUri but parses an in-memory string. sourcePath is never opened here; it is
    ''' only recorded so that a package document in the string can still locate its referenced item
    ''' files.
    ''' </summary>
    Public Function AddFromString(str As String, sourcePath As String) As Boolean
        Try
            Dim settings As New XmlReaderSettings
            settings.DtdProcessing = DtdProcessing.Ignore
            settings.IgnoreComments = True
            settings.IgnoreProcessingInstructions = True
            settings.IgnoreWhitespace = True
            settings.ValidationType = ValidationType.None

            Dim doc As XDocument
            Using sr As New StringReader(str)
                Using reader As XmlReader = XmlReader.Create(sr, settings)
                    doc = XDocument.Load(reader)
                End Using
            End Using

            ' Path.GetDirectoryName of this value becomes the base directory for any package
            ' itemRefs in the string.
            _filePath = sourcePath
            Return TryParseFromXDocument(doc)

        Catch ex As Exception
            Throw
        Finally
            ExitMethod2(DebugMode.Import, "")
        End Try
    End Function

    ''' <summary>
    ''' Chooses the loader from the root element. An unqualified NewsML root goes to the v1 parser;
    ''' a newsMessage, newsItem or packageItem root goes to the G2 parser after the namespace
    ''' context is built. Any other root falls through, and the function returns the Boolean
    ''' default, False, without adding anything.
    ''' </summary>
    Private Function TryParseFromXDocument(doc As XDocument) As Boolean
        EnterMethod2(DebugMode.Import, "")
        Try
            ' A missing document is reported as a FormatException, so callers see one exception
            ' type for unusable input.
            If doc Is Nothing Then Throw New FormatException("The XML file was not loaded.")

            Dim el As XElement = doc.Root
            If el Is Nothing Then Throw New FormatException("The file has no XML root element")

            ' The XName comparison is exact. The name must be NewsML, in no namespace and with
            ' this casing, unlike the lower-cased local-name test below.
            If el.Name = "NewsML" Then
                LoadNewsMLv1(el)
                Return True
            End If

            Select Case el.Name.LocalName.ToLower
                ' The local name is lower-cased, so these three roots are accepted in any casing
                ' and any namespace.
                Case "newsmessage", "newsitem", "packageitem"
                    ' The namespace manager shares the navigator's NameTable, so prefixed names in
                    ' later compiled expressions resolve against the same atomised strings.
                    _navigator = doc.CreateNavigator
                    _nsManager = New XmlNamespaceManager(_navigator.NameTable)

                    ' XPath 1.0 has no default element namespace, so the G2 queries reach
                    ' namespaced elements through the nml prefix bound here. Unprefixed steps in
                    ' those queries match only elements in no namespace.
                    Dim nr As XNamespace = el.GetDefaultNamespace
                    If nr <> XNamespace.None Then
                        _nsManager.AddNamespace("nml", nr.NamespaceName)
                    Else
                        _nsManager.AddNamespace("nml", String.Empty)
                    End If

                    LoadNewsMLG2(el)
                    Return True
                Case Else

            End Select
        Catch ex As Exception
            Throw
        Finally
            ExitMethod2(DebugMode.Import, "")
        End Try

    End Function

    ''' <summary>
    ''' Builds exactly one story from a NewsMLv1 document. Each field is filled from a chain of
    ''' XPath lookups tried in order, with the first hit winning, and the story is added at the end.
    ''' These unprefixed queries match only elements in no namespace.
    ''' </summary>
    Private Sub LoadNewsMLv1(el As XElement)
        EnterMethod2(DebugMode.Import, "")
        Try
            Dim story As NewsMLItem
            Dim xNodes As IEnumerable(Of XElement)
            Dim xTextNodes As IEnumerable(Of XElement)

            story = New NewsMLItem

            '==========================  AP NewsMLv1 INPUT =============================================
            '~~~~~~~~~~~~~~~~~~~~~~~~~~  LAYOUT OF NewsMLv1 ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            ' TITLE:
            ' --------
            '(AP) M: //nml:NewsMLv1/nml: NewsComponent/nml:NewsLines/nml:HeadLine

            ' TEXT: <nitf><body><body.content>
            ' ----------------------------------
            '(AP) M: //nml:NewsMLv1/nml:NewsComponent/NewsComponent/nml.ContentItem/nml:DataContent.body

            ' GUID:
            ' --------
            '(AP) M: //nml:NewsMLv1/nml:NewsEnvelope/nml:TransmissionId
            '(AP) M: //nml:NewsMLv1/nml:NewsItem/nml:Identification/nml:NewsIdentifier/nml:NewsItemId
            ' <slugline> tag (part of <nitf>)
            ' ------------------------------------
            '(AP) M: //nml:NewsMLv1/nml:NewsItem/NewsComponent/NewsComponent/NewsLines.slugline

            ' CREATE TIME
            ' -----------
            '(AP) M: //nml:NewsMLv1/nml:NewsItem/nml:NewsManagement/ThisRevisionCreated

            Dim xTitle As XElement = el.XPathSelectElement("//NewsLines/HeadLine")
            ' Title falls back first to the item's NameLabel and then to a fixed placeholder, so
            ' Title is never Nothing after these steps.
            If xTitle IsNot Nothing Then
                story.Title = xTitle.Value
            End If
            If story.Title Is Nothing Then
                Dim xNameLabel As XElement = el.XPathSelectElement("//NewsItem/Identification/NameLabel")
                If xNameLabel IsNot Nothing Then
                    story.Title = xNameLabel.Value
                End If
            End If
            If story.Title Is Nothing Then
                story.Title = "Untitled Story"
            End If

            xNodes = el.XPathSelectElements("//NewsComponent/ContentItem")
            If xNodes.Count > 0 Then
                ' Only ContentItems with no Role child and a Text MediaType contribute body text,
                ' and each child of body.content becomes one paragraph. For example, the text "a",
                ' CR LF, "b" is appended as "<p>a<br>b</p>" followed by CR LF. Text from several
                ' qualifying items accumulates in Body.
                For ix As Integer = 0 To xNodes.Count - 1
                    ' not NewsComponent/Role but     NewsComponent/NewsComponent/Role
                    If xNodes(ix).XPathSelectElements("Role").Count = 0 AndAlso xNodes(ix).XPathSelectElements("MediaType[@FormalName='Text']").Any Then
                        xTextNodes = xNodes(ix).XPathSelectElements("DataContent/nitf/body/body.content")
                        If xTextNodes.Any Then
                            For Each xn As XElement In xTextNodes.Elements
                                Dim txt As String = xn.Value
                                ' CR LF and lone CR are first turned into LF, so each line break,
                                ' whatever its form, yields exactly one <br>.
                                If txt > "" Then txt = txt.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, "<br>")
                                story.Body &= "<p>" & txt & "</p>" & vbCrLf
                            Next
                        End If
                        ' check the next if the body content was empty... then use the data content element instead
                        If String.IsNullOrWhiteSpace(story.Body) Then
                            ' If no paragraph text has been gathered, the whole text of this
                            ' item's first DataContent becomes the body and the loop stops.
                            ' Otherwise the loop goes on to later items.
                            Dim xDataContent As IEnumerable(Of XElement) = xNodes(ix).XPathSelectElements("DataContent")
                            If xDataContent.Count > 0 Then
                                ' Value is all text under DataContent with its markup removed, not
                                ' the paragraph HTML built above.
                                story.Body = xDataContent(0).Value
                                Exit For ' just use the first content item
                            End If
                        End If
                    End If
                Next ix
            End If

            ' ExternalRef comes from the first NewsItemId only.
            xNodes = el.XPathSelectElements("//Identification/NewsIdentifier/NewsItemId")
            If xNodes.Count > 0 Then
                ' AP generates a new package ID every time a grouping is edited, so the news item ID is used instead.
                story.ExternalRef = xNodes(0).Value
            End If

            'Identification/NewsIdentifier/DateId
            xNodes = el.XPathSelectElements("//NewsManagement/ThisRevisionCreated")
            ' Dates are tried in this order: ThisRevisionCreated, then contentModified, then
            ' FirstCreated. If none is present, XmlDate keeps whatever value the new NewsMLItem
            ' started with.
            If xNodes.Any Then
                story.XmlDate = xNodes(0).Value
            Else
                xNodes = el.XPathSelectElements("//contentMeta/contentModified")
                If xNodes.Any Then
                    story.XmlDate = xNodes(0).Value
                Else
                    xNodes = el.XPathSelectElements("//NewsManagement/FirstCreated")
                    If xNodes.Any Then
                        story.XmlDate = xNodes(0).Value
                    End If

                End If
            End If

            ' A strict XML Schema dateTime parse is tried first. Only when it throws is the looser
            ' digit scanner in GetDateUtcFromXmlDate used.
            Dim dateOK As Boolean
            Try
                ' Utc mode converts a value that carries an offset to UTC; for example, 10:00 at
                ' +10:00 becomes 00:00 UTC.
                story.CreateDateUtc = XmlConvert.ToDateTime(story.XmlDate, XmlDateTimeSerializationMode.Utc)
                dateOK = True
            Catch ex As Exception
                Append2(DebugMode.Exception, $"Could not convert NewsMLv1 date {story.XmlDate}")
            End Try

            If Not dateOK Then
                story.CreateDateUtc = GetDateUtcFromXmlDate(story.XmlDate)
            End If

            ' AUTHOR
            ' -----------
            '(AP) M: //nml:NewsMLv1/nml:NewsComponent/nml:ContentItem/nml:DataContent.body
            '(AP) M: //nml:NewsMLv1/nml:NewsComponent/nml:NewsComponent/nml:ContentMeta/nml:by
            xNodes = el.XPathSelectElements("//NewsComponent/NewsLines/ByLine")
            If xNodes.Count > 0 Then
                story.Author = xNodes(0).Value
            End If

            If String.IsNullOrWhiteSpace(story.Author) Then
                xNodes = el.XPathSelectElements("//NewsComponent/NewsLines/CopyrightLine")
                If xNodes.Count > 0 Then
                    story.Author = xNodes(0).Value
                End If
            End If

            If String.IsNullOrWhiteSpace(story.Author) Then
                xNodes = el.XPathSelectElements("//AdministrativeMetadata/Provider/Party/Property[@FormalName='vCard']")
                If xNodes.Count > 0 Then
                    xNodes = xNodes.First.XPathSelectElements("//Property[@FormalName='FN']")
                    If xNodes.Count > 0 Then
                        ' The attribute is matched by the exact name Value. If the FN property
                        ' lacks it, Author stays blank and the ProviderId fallback runs.
                        Dim att = xNodes(0).Attributes.Where(Function(a As XAttribute) a.Name = "Value").FirstOrDefault
                        If att IsNot Nothing Then
                            story.Author = att.Value
                        End If
                    End If
                End If

            End If

            If String.IsNullOrWhiteSpace(story.Author) Then
                xNodes = el.XPathSelectElements("//Identification/NewsIdentifier/ProviderId")
                If xNodes.Count > 0 Then
                    story.Author = xNodes(0).Value
                End If
            End If

            ' PRIORITY (why do we have to guess?)
            ' -----------------------

            story.Priority = 1

            '(AP) NewsML -> NewsEnvelope -> Priority id PHONY
            '(Reuters) Note that this can only be found in the header of <role qcode="wirenews:lead">

            xNodes = el.XPathSelectElements("NewsML/NewsEnvelope/Priority[@FormalName]")
            ' Priority stays at 1 here; these lookups only fill PriorityText. Because Val is used,
            ' a missing or non-numeric FormalName gives 0. Sources are tried in order and the
            ' first match wins.
            If xNodes.Count > 0 Then
                story.PriorityText = Val(xNodes(0).Attribute("FormalName")?.Value)
            Else
                xNodes = el.XPathSelectElements("NewsML/NewsItem/NewsManagement/Urgency")
                If xNodes.Count > 0 Then
                    story.PriorityText = Val(xNodes(0).Attribute("FormalName")?.Value)
                Else
                    xNodes = el.XPathSelectElements("//NewsManagement/Urgency")
                    If xNodes.Any Then
                        story.PriorityText = Val(xNodes(0).Attribute("FormalName")?.Value)

                    End If

                End If
            End If

            If story.Priority < 0 Then story.Priority = 1

            ' OUT WORDS
            '=========
            xNodes = el.XPathSelectElements("//NewsComponent/DescriptiveMetadata/Property[@FormalName='Out Words']")
            ' OutWords takes the Value attribute of the first matching Property; ?. yields Nothing
            ' if that attribute is missing.
            If xNodes.Count > 0 Then
                story.OutWords = xNodes(0).Attribute("Value")?.Value
            End If

            ' CATEGORY
            '==========
            xNodes = el.XPathSelectElements("//NewsComponent/DescriptiveMetadata/Property[@FormalName='Category']")
            ' Category comes from a Category Property first, then from the text of a MediaCategory
            ' topic's FormalName.
            If xNodes.Count > 0 Then
                story.Category = xNodes(0).Attribute("Value")?.Value
            Else
                xNodes = el.XPathSelectElements("//NewsComponent/TopicSet/Topic/FormalName[@Scheme='MediaCategory']")
                If xNodes.Count > 0 Then
                    story.Category = xNodes(0)?.Value
                End If
            End If

            ' MEDIA
            '=========

            xNodes = el.XPathSelectElements("//NewsComponent/ContentItem/MediaType[@FormalName='Audio']")
            If xNodes.Count > 0 Then
                ' Each Audio ContentItem contributes its Href, in document order. The Href is read
                ' from the ContentItem, which is the MediaType's parent.
                For ix As Integer = 0 To xNodes.Count - 1
                    story.AddAudioFile(xNodes(ix).Parent.Attribute("Href")?.Value)
                Next ix
            End If

            ' <mediaroleitem></mediaroleitem>
            ' No remotecontent information available in NewsMLv1
            ' Need to dig around for first image item that 'isMain'

            xNodes = el.XPathSelectElements("//NewsComponent/ContentItem/MediaType[@FormalName='Photo']")
            If xNodes.Count > 0 Then
                For ix As Integer = 0 To xNodes.Count - 1
                    ' _nsManager doesn't help

                    Dim xMediaNodeChildren As IEnumerable(Of XElement) = xNodes(ix).Parent.Parent.Descendants.Where(Function(e As XElement) e.Name.LocalName = "Role")
                    If Not xMediaNodeChildren.Any Then Continue For

                    ' The role is matched case-insensitively against the listed names; any other
                    ' role adds no image.
                    Select Case (xMediaNodeChildren.First.Attribute("FormalName")?.Value).ToLower
                        Case "preview", "main", "photo", "image", "thumbnail", "quicklook"
                            ' The Href comes from the ContentItem that owns this MediaType; a
                            ' missing attribute passes Nothing to AddImageFile.
                            Dim href As String = xNodes(ix).Parent.Attribute("Href")?.Value
                            Append2(DebugMode.Import, $"MediaType Href:{href}")
                            story.AddImageFile(href)
                        Case Else
                    End Select
                Next ix
            End If

            ' Add ignores Nothing, but story is always set here, so each v1 document yields
            ' exactly one item.
            Add(story)

        Catch ex As Exception
            Throw
        Finally
            ExitMethod2(DebugMode.Import, "")
        End Try
    End Sub

    ''' <summary>
    ''' Parses G2 content in one of two ways. Either each newsItem found anywhere in the document
    ''' becomes one story, or, when there are none, the itemRefs of a packageItem are followed to
    ''' separate files. Stories are added one at a time, so an exception part way through leaves the
    ''' earlier stories in the collection.
    ''' </summary>
    Private Sub LoadNewsMLG2(el As XElement)
        EnterMethod2(DebugMode.Import, "")
        Try

            Dim story As New NewsMLItem

            ' XQueryToList returns reparsed copies, so each newsItem below is a standalone tree.
            ' The // queries made through its own navigator therefore stay inside that item.
            Dim newsItems As List(Of XElement) = XQueryToList(el.CreateNavigator, "//nml:newsItem")
            Dim tmplist As List(Of XElement)
            If newsItems.Count = 0 Then
                Dim packageMembers As List(Of XElement) = XQueryToList(el.CreateNavigator, "//nml:packageItem")
                If packageMembers.Count = 0 Then
                    Throw New FormatException("There are neither newsItem elements nor a packageItem element in the file.")
                Else
                    ' Only the first packageItem is searched, through its own navigator. Being a
                    ' reparsed copy, it confines this // search to that packageItem.
                    Dim packageIt As Xml.XPath.XPathNodeIterator = XQuery(packageMembers(0).CreateNavigator, "//nml:itemRef")
                    ___BRDebug.Append("Found " & packageIt.Count & " news items in packageItem", DebugMode.Import, DebugIndent.None)

                    For Each ptr As Xml.XPath.XPathNavigator In packageIt
                        ' Only references typed application/nitf+xml are followed. The href gets
                        ' ".xml" appended and is combined with the directory of _filePath; for
                        ' example, href "abc" beside a package in folder F loads F\abc.xml.
                        Select Case ptr.GetAttribute("contenttype", "").ToLower
                            Case "application/nitf+xml"
                                Dim file As String = ptr.GetAttribute("href", "") & ".xml"
                                ' Each referenced file is parsed by a fresh collection with its
                                ' own navigator and namespace context, leaving this collection's
                                ' state untouched. Its stories are then copied in.
                                Dim collecion As New NewsMLItemCollection
                                Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(_filePath), file)
                                If collecion.AddFromUri(path) Then Items.AddRange(collecion.Items)
                        End Select
                    Next

                    ' The count covers every item in this collection, including any added before
                    ' this call.
                    If Items.Count = 0 Then Throw New FormatException("No News items could be found or parsed in the file.")
                    Exit Sub
                End If
            Else

                For n As Integer = 0 To newsItems.Count - 1
                    Dim el2 As XElement = newsItems(n)
                    Dim navigator As XPath.XPathNavigator = el2.CreateNavigator

                    Dim newsItem_standard As String = LCase(el2.Attribute("standard")?.Value)

                    ' The comparison is case-insensitive. A missing standard attribute gives an
                    ' empty string and also fails, and the throw abandons the remaining newsItems.
                    If newsItem_standard <> "newsml-g2" Then Throw New FormatException("File does not conform to the NewsML G2 standard")

                    story = New NewsMLItem

                    ' An item is skipped when its pubStatus qcode suffix is canceled, cancelled or
                    ' withheld; for example, "stat:canceled" reduces to "canceled". An item
                    ' without pubStatus is kept.
                    Dim pubStatus As XPath.XPathNodeIterator = XQuery(navigator, "//nml:itemMeta/nml:pubStatus")
                    ' MoveNext must succeed before Current is valid, and only the first pubStatus
                    ' is examined.
                    If pubStatus IsNot Nothing AndAlso pubStatus.MoveNext Then
                        Dim code As String = pubStatus.Current.GetAttribute("qcode", "")
                        Dim status As String = GetQCodeValue(code)
                        If status = "canceled" OrElse status = "withheld" OrElse status = "cancelled" Then
                            Append2(DebugMode.Import, $"PubStatus:{code}")
                            Continue For
                        End If
                    End If

                    ' When itemClass exists, its lower-cased qcode must end in "text", as in
                    ' "ninat:text", or the item is skipped. Items without itemClass are kept.
                    Dim itemClass As List(Of XElement) = XQueryToList(navigator, "//nml:itemMeta/nml:itemClass")
                    If itemClass.Count > 0 Then
                        If Not LCase(itemClass(0).Attribute("qcode")?.Value) Like "*text" Then
                            Append2(DebugMode.Import, "Not a text item")
                            Continue For
                        End If
                    End If

                    ' TITLE
                    ' -----------
                    '(G2) M: //nml:itemMeta/nml:title[0]
                    '     O: //nml:contentMeta/nml:headline[0]
                    '     O: //nml:contentMeta/nml:slugline[0]
                    tmplist = XQueryToList(navigator, "//nml:itemMeta/nml:title")
                    ' Title order is itemMeta title, else contentMeta headline, then slugline if
                    ' the title is still empty. In VB, = "" is also true for Nothing.
                    If tmplist.Any Then
                        story.Title = tmplist.First.Value
                    Else
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:headline")
                        If tmplist.Any Then story.Title = tmplist.First.Value
                    End If
                    If story.Title = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:slugline")
                        If tmplist.Any Then story.Title = tmplist.First.Value
                    End If

                    ' author
                    ' -----------
                    '(G2) M: //nml:rightsInfo/nml:copyrightHolder
                    '     O: //nml:contentMeta/nml:creator/nml:name
                    If story.Author = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentSet/inlineXML/nitf/body/body.head/byline/byttl")
                        If tmplist.Any Then story.Author = tmplist.First.Value
                    End If
                    If story.Author = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:creator/nml:name")
                        If tmplist.Any Then
                            story.Author = tmplist.First.Value
                        End If
                    End If

                    If story.Author = "" Then
                        tmplist = XQueryToList(navigator, "//nml:rightsInfo/nml:copyrightHolder")
                        If tmplist.Any Then
                            ' The literal attribute may be absent, leaving Author as Nothing,
                            ' which the next = "" test still treats as empty.
                            story.Author = tmplist.First.Attribute("literal")?.Value
                        End If
                    End If

                    If story.Author = "" Then
                        tmplist = XQueryToList(navigator, "//nml:rightsInfo/nml:copyrightHolder/nml:name")
                        If tmplist.Any Then story.Author = tmplist.First.Value
                    End If

                    If story.Author = "" Then
                        tmplist = XQueryToList(navigator, "//nml:itemMeta/nml:provider")
                        If tmplist.Any Then
                            story.Author = tmplist.First.Attribute("literal")?.Value
                            ' For example, a provider with no literal and a qcode of "x:abc" gives
                            ' the Author "abc".
                            If story.Author = "" Then story.Author = GetQCodeValue(tmplist.First.Attribute("qcode")?.Value)
                        End If
                    End If

                    ' Descendant steps let keywords sit at any depth under each named ancestor.
                    ' Blank keywords are skipped, and duplicates are kept.
                    tmplist = XQueryToList(navigator, "//nml:contentSet//nml:inlineXML//nml:nitf//nml:head//nml:docdata//nml:key-list//nml:keyword")
                    If tmplist.Any Then
                        For Each dex As XElement In tmplist
                            Dim keyword As String = dex?.Value
                            If Not String.IsNullOrWhiteSpace(keyword) Then story.Keywords.Add(keyword)
                        Next

                    End If


                    ' BODY
                    ' -----------
                    story.Body = ""
                    ' Value joins all text below the first body.content, so its markup is dropped.
                    ' inlineData is used only when nothing was found and its contenttype is
                    ' exactly text/plain.
                    tmplist = XQueryToList(navigator, "//nml:contentSet//body.content")
                    If tmplist.Any Then
                        story.Body = tmplist.First.Value
                    End If

                    If story.Body = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentSet/nml:inlineData")
                        If tmplist.Any Then
                            If tmplist.First.Attribute("contenttype")?.Value = "text/plain" Then
                                story.Body = tmplist.First.Value
                            End If
                        End If
                    End If

                    ' PAWS GUID
                    ' ---------
                    story.ExternalRef = el2.Attribute("guid")?.Value

                    ' DATE
                    ' -----------
                    tmplist = XQueryToList(navigator, "//nml:itemMeta/nml:versionCreated")

                    ' NOTE: info loss, microseconds

                    If tmplist.Any Then
                        ' The text of versionCreated is used first, else the norm attribute of a
                        ' nitf dateline story.date.
                        story.XmlDate = tmplist.First.Value
                    Else
                        tmplist = XQueryToList(navigator, "//dateline/story.date")
                        If tmplist.Any Then
                            Dim xdate As String = tmplist.First.Attribute("norm")?.Value
                            If xdate IsNot Nothing Then
                                story.XmlDate = xdate
                            End If

                        End If
                    End If

                    ' This uses the same strict-then-loose conversion as the v1 path.
                    Dim dateOK As Boolean
                    Try
                        story.CreateDateUtc = XmlConvert.ToDateTime(story.XmlDate, XmlDateTimeSerializationMode.Utc)
                        dateOK = True
                    Catch ex As Exception
                        Append2(DebugMode.Exception, $"Could not convert NewsML G2 date {story.XmlDate}")
                    End Try
                    If Not dateOK Then
                        story.CreateDateUtc = GetDateUtcFromXmlDate(story.XmlDate)
                    End If

                    ' PRIORITY (why do we have to guess?)
                    ' -----------------------

                    story.Priority = -1

                    '(AP) NewsML -> NewsEnvelope -> Priority id PHONY
                    '(Reuters) Note that this can only be found in the header of <role qcode="wirenews:lead">

                    tmplist = XQueryToList(navigator, "//nml:itemMeta/nml:role")

                    ' Priority -1 means not found yet. A role of lead gives 2, and alert or
                    ' bulletin gives 3; flash, urgent and any other role leave -1. Without a role,
                    ' contentMeta urgency is read with Val, then a header priority anywhere in the
                    ' whole document (queried through el, not the item). For example, urgency "4"
                    ' gives 4.
                    If tmplist.Any Then
                        story.PriorityText = tmplist.First.Value

                        ' NOPE! This is just the item role: "news", "release", "phone", "factbox"
                        Select Case LCase(story.PriorityText)
                            Case "flash", "urgent"
                            Case "lead"
                                story.Priority = 2
                            Case "alert", "bulletin"
                                story.Priority = 3
                            Case Else
                        End Select

                    Else
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:urgency")

                        If tmplist.Any Then
                            ' Val reads the leading number and returns 0 for text without digits,
                            ' so such an urgency sets Priority to 0 rather than leaving it at -1.
                            story.Priority = Val(tmplist.First.Value)
                        Else
                            tmplist = XQueryToList(el.CreateNavigator, "//nml:header/nml:priority")

                            If tmplist.Any Then
                                story.Priority = Val(tmplist.First.Value)
                            End If
                        End If
                    End If

                    ' If Priority is still unset, the nitf urgency element's text is tried, then
                    ' the value of its first attribute.
                    If story.Priority = -1 Then
                        tmplist = XQueryToList(navigator, "//nml:contentSet/inlineXML/nitf/urgency")
                        If tmplist.Any Then
                            story.Priority = Val(tmplist.First.Value)
                            If story.Priority = -1 Then story.Priority = Val(tmplist.First.Attributes.First.Value)
                        End If
                    End If

                    ' Anything still at -1 ends as 1, the same default the v1 path uses.
                    If story.Priority = -1 Then story.Priority = 1

                    ' CATEGORY
                    ' -----------
                    story.Category = ""
                    ' Category order: subject name text, then the subject qcode suffix, then a
                    ' descriptiveMetadata subject whose qcode contains "cat:" in any case. For
                    ' example, "xcat:sport" gives "sport".
                    tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:subject/nml:name")
                    If tmplist.Any Then
                        story.Category = tmplist.First.Value
                    End If
                    If story.Category = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:subject")
                        If tmplist.Any Then
                            story.Category = GetQCodeValue(tmplist.First.Attribute("qcode")?.Value)
                        End If
                    End If
                    If story.Category = "" Then
                        tmplist = XQueryToList(navigator, "//nml:contentMeta/nml:descriptiveMetadata/nml:subject")
                        If tmplist.Any Then
                            If tmplist.First.Attributes.Count > 0 Then
                                Dim qCode = tmplist.First.Attribute("qcode")?.Value
                                If LCase(qCode) Like "*cat:*" Then ' Means it's one of ours
                                    story.Category = GetQCodeValue(qCode)
                                End If
                            End If
                        End If
                    End If

                    ' OUT WORDS
                    '=========
                    tmplist = XQueryToList(el.CreateNavigator, "//nml:NewsComponent/nml:DescriptiveMetadata/nml:Property")
                    ' This is queried over the whole document, and only the first Property is
                    ' checked. If that Property is not Out Words, OutWords stays unchanged.
                    If tmplist.Any Then
                        If tmplist.First.Attribute("FormalName")?.Value = "Out Words" Then
                            story.OutWords = tmplist.First.Attribute("Value")?.Value
                        End If
                    End If

                    ' IMAGE
                    ' ------------
                    ExtractImagesNewsMLG2(el2, story)

                    ' AUDIO
                    ' ------------
                    ExtractAudioNewsMLG2(el2, story)

                    ' PRINOVIK CUSTOM METADATA
                    '=========================
                    tmplist = XQueryToList(navigator, "//nml:prinoVikCustom")
                    ' When the custom block exists, its values override what was parsed above. The
                    ' assignments run in order, so if one throws, the fields already assigned keep
                    ' their new values. The later fields and HasPrinoVikCustomFields are then left
                    ' unset, and the item is still added.
                    If tmplist.Any Then
                        Try
                            Dim nav As XPath.XPathNavigator = tmplist.First.CreateNavigator
                            With story
                                .Guid = XQueryToValue(nav, "//nml:guid")
                                .Category = XQueryToValue(nav, "//nml:category")
                                .Priority = XQueryToValue(nav, "//nml:priority")
                                .HasHighlightWords = XQueryToValue(nav, "//nml:hasHighlightWords")
                                .Flags = XQueryToValue(nav, "//nml:flags")
                                .Hyperlink = XQueryToValue(nav, "//nml:hyperlink")
                                .Body = XQueryToValue(nav, "//nml:body")
                                .BodyShort = XQueryToValue(nav, "//nml:bodyShort")
                                .WebTitle = XQueryToValue(nav, "//nml:webTitle")
                                .WebSubTitle = XQueryToValue(nav, "//nml:webSubTitle")
                                .WebBody = XQueryToValue(nav, "//nml:webBody")
                                .WebBodyShort = XQueryToValue(nav, "//nml:webBodyShort")
                                .DabBody = XQueryToValue(nav, "//nml:dabBody")
                                .OutCue = XQueryToValue(nav, "//nml:outCue")
                                .Cut = XQueryToValue(nav, "//nml:cut")
                                .OriginalAudioFile = XQueryToValue(nav, "//nml:originalAudioFile")
                                .ExternalReference = XQueryToValue(nav, "//nml:externalReference")
                                .Notes = XQueryToValue(nav, "//nml:notes")
                                ' CDate parses with the current culture and throws on empty or
                                ' unparseable text, such as the empty string XQueryToValue returns
                                ' for a missing element. That ends the block through the Catch
                                ' below.
                                .StartDateUtc = CDate(XQueryToValue(nav, "//nml:startDate"))
                                .EndDateUtc = CDate(XQueryToValue(nav, "//nml:endDate"))
                                .DeleteDateUtc = CDate(XQueryToValue(nav, "//nml:killDate"))
                                .HasPrinoVikCustomFields = True
                            End With
                        Catch ex As Exception
                            Append2(DebugMode.Import, $"Exception parsing PrinoVikCustom section: {ex.Message}")
                        End Try
                    End If

                    ' Each surviving newsItem is added as soon as it is complete.
                    Add(story)

                Next
            End If

        Catch ex As Exception
            Throw
        Finally
            ExitMethod2(DebugMode.Import, "")
        End Try
    End Sub

    ''' <summary>
    ''' Compiles the expression and attaches _nsManager so the nml prefix resolves, then returns a
    ''' live iterator over nav's own tree.
    ''' </summary>
    Private Function XQuery(nav As XPath.XPathNavigator, query As String) As XPath.XPathNodeIterator
        Dim xp As XPath.XPathExpression = nav.Compile(query)
        xp.SetContext(_nsManager)
        Return nav.Select(xp)
    End Function


    ''' <summary>
    ''' Selects like XQuery, but each hit is serialised to OuterXml and parsed back. The returned
    ''' elements are therefore detached copies: editing them does not touch the source, and their
    ''' navigators see only the copy. No hits gives an empty list.
    ''' </summary>
    Private Function XQueryToList(nav As XPath.XPathNavigator, query As String) As List(Of XElement)

        Dim anon As XPath.XPathExpression = nav.Compile(query)
        anon.SetContext(_nsManager)

        Dim nodes As Xml.XPath.XPathNodeIterator = nav.Select(anon)
        Dim strings As List(Of String) = nodes.OfType(Of Xml.XPath.XPathNavigator).Select(Function(n As Xml.XPath.XPathNavigator) n.OuterXml).ToList
        Dim res As New List(Of XElement)
        strings.ForEach(Sub(s As String) res.Add(XElement.Parse(s)))
        Return res
    End Function

    ''' <summary>
    ''' Returns the first hit's text, or an empty string when nothing matches, so callers cannot
    ''' tell a missing element from an empty one.
    ''' </summary>
    Private Function XQueryToValue(nav As XPath.XPathNavigator, query As String) As String
        Dim ar As List(Of XElement) = XQueryToList(nav, query)
        If ar.Any Then
            Return ar.First.Value
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' NewsML and other Xml files can have different date formats. This routine attempts to convert extract the xml date for SQL Server Import. Used in cases
    ''' where we are unable to convert date strings using conventional methods due to format. The dates are gaurenteed to be valid SQL Date Strings.
    ''' </summary>
    ''' <param name="str">Format to be converted to a .Net Date</param>
    ''' <returns>Current Date/Time if input is not Valid</returns>
    ''' <remarks>According to the AAP, date strings are in the same format as T000320+1000.</remarks>
    Public Function GetDateUtcFromXmlDate(str As String) As DateTime
        EnterMethod2(DebugMode.Exception, $"Input={str}")

        'Noted .netism: The Convert.ToDatetime will NOT convert the T string down below. This has to be handled manually.
        Dim result As Date = Nothing

        Dim c = ""
        Dim d = ""
        Dim t = ""
        Dim z = ""
        Dim secs As Single

        Dim l As Long

        Dim nums = False
        Dim time = False
        Dim zone = False
        Dim posneg = False

        Dim t_span As TimeSpan
        str = str.ToUpper  'Make sure the string is in Upper Case if it is a letter.
        ' A character-by-character state machine sends digits into the date buffer d, the time
        ' buffer t or the zone buffer z, depending on the last marker seen. With a T present, the
        ' digits before it form the date. Without a T, result starts at the current UTC time and
        ' digits are read as time from the start. Upper-casing lets a lower-case t or z act as a
        ' marker.
        If str Like "*T*" Then nums = True Else result = DateTime.UtcNow : time = True

        ' Characters other than digits, T, +, - and Z are skipped, so separators vanish;
        ' "04:05:06" after the T leaves t = "040506". Time digits beyond the sixth are dropped.
        For l = 1 To Len(str)
            c = Mid(str, l, 1)
            Select Case c
                Case 0 To 9
                    If nums Then
                        d += c
                    ElseIf time Then
                        If Len(t) < 6 Then t += c
                    ElseIf zone Then
                        z += c
                    End If
                Case "T"
                    time = True
                    nums = False
                    zone = False
                Case "+"
                    zone = True
                    time = False
                    nums = False
                    posneg = True
                ' A minus sign starts a negative zone only once the date part is over. Dashes
                ' inside a dashed date are therefore ignored, and its digits still collect into d.
                Case "-"
                    If Not nums Then  'Avoid processing the date.
                        zone = True : time = False : nums = False : posneg = False
                    End If
                ' Z stops all reading and puts the letter into z. Val("Z") is 0 and the value is
                ' not "0000", so a Z zone leaves result unadjusted.
                Case "Z"
                    nums = False : time = False : zone = False : z += c
            End Select
        Next

        'Get the date of the result
        Select Case Len(d)
            ' Eight date digits are read as yyyymmdd and six as yymmdd. Any other count leaves the
            ' date part unchanged: Nothing (DateTime.MinValue) when a T was present, or the
            ' current UTC time otherwise.
            Case 8
                result = DateSerial(Mid(d, 1, 4), Mid(d, 5, 2), Mid(d, 7, 2))
            Case 6
                result = DateSerial(Mid(d, 1, 2), Mid(d, 3, 2), Mid(d, 5, 2))
            Case Else
        End Select

        'Get the time of the result
        Select Case Len(t)
            ' Six time digits are read as hhmmss and four as hhmm. Any other length, or a failed
            ' parse, leaves t_span at zero.
            Case 6
                TimeSpan.TryParseExact(t, "hhmmss", System.Globalization.CultureInfo.CurrentCulture, t_span)
            Case 4
                TimeSpan.TryParseExact(t, "hhmm", System.Globalization.CultureInfo.CurrentCulture, t_span)
        End Select

        ' When no time was parsed, t_span is zero and this addition changes nothing.
        result = result + t_span

        Dim LocalZone As Boolean = True

        'TimeZone Calculations
        If Val(z) > 0 Then
            ' Worked example: "T040506+1000" gives t = "040506" and z = "1000" with posneg True,
            ' so secs = 10*3600 + 0*60 = 36000 and ten hours are subtracted. A minus zone adds the
            ' offset instead. Zones of exactly three digits, or more than four, are ignored.
            If Len(z) = 4 Then 'Hours and Minutes Format eg 1000
                secs = Val(Mid(z, 1, 2)) * 3600 + Val(Mid(z, 3, 2)) * 60 'Hrs/min/sec conversion
                If posneg Then result = result - TimeSpan.FromSeconds(secs) Else result = result + TimeSpan.FromSeconds(secs)
            Else
                If Len(z) <= 2 Then 'Hours only
                    secs = Val(z) * 3600 'Hrs/min/sec conversion
                    If posneg Then result = result - TimeSpan.FromSeconds(secs) Else result = result + TimeSpan.FromSeconds(secs)
                End If
            End If
        Else
            ' Only a literal "0000" zone reaches the ToUniversalTime call below, which treats
            ' result's Unspecified kind as local time.
            If z = "0000" Then LocalZone = False : DateTime.SpecifyKind(result, DateTimeKind.Local)
        End If

        If Not LocalZone Then result = result.ToUniversalTime

        ExitMethod2(DebugMode.Exception, $"Date={result.ToString}")
        Return result
    End Function

    ''' <summary>
    ''' Adds one image for each remoteContent whose rendition is anything other than rnd:thumb,
    ''' whose contenttype is one of the listed image MIME types and whose href is not blank. A
    ''' remoteContent without a rendition attribute keeps the rnd:thumb default and is skipped.
    ''' </summary>
    Private Sub ExtractImagesNewsMLG2(newsItem As XElement, ByRef story As NewsMLItem)
        EnterMethod2(DebugMode.Import, "")
        Dim href = ""
        Dim contentType = ""
        Dim remoteContent As List(Of XElement) = XQueryToList(newsItem.CreateNavigator, "//nml:contentSet/nml:remoteContent")
        For n As Long = 0 To remoteContent.Count - 1
            Dim foundImage = False

            If remoteContent(n).Attributes.Count > 0 Then

                Dim foundRendition = "rnd:thumb"
                ' Attributes are matched by lower-cased local name, so neither case nor a
                ' namespace prefix matters. The rendition comparison below is also
                ' case-insensitive.
                For Each att As XAttribute In remoteContent(n).Attributes
                    Select Case att.Name.LocalName.ToLower
                        Case "rendition"
                            foundRendition = att.Value
                        Case "contenttype"
                            contentType = att.Value.ToLower
                        Case "href"
                            href = att.Value
                    End Select
                Next

                If foundRendition.ToLower <> "rnd:thumb" Then
                    Select Case LCase(contentType)
                        Case "image/jpeg", "image/jpg", "image/gif", "image/bmp", "image/png"
                            foundImage = True
                    End Select

                    ' A matching image type still needs a non-blank href before it counts.
                    foundImage = foundImage AndAlso Not String.IsNullOrWhiteSpace(href)
                End If

                If foundImage Then
                    story.AddImageFile(href)
                End If
            End If
        Next
        ExitMethod2(DebugMode.Import, "")
    End Sub

    ''' <summary>
    ''' Detects audio for each remoteContent in three steps: a format attribute ending in a listed
    ''' audio code (for example "x:mp3"), else an audio contenttype, else the last four characters
    ''' of href. For example, with no format or contenttype and an href of "clip.MP3", the ending
    ''' ".mp3" matches and the href is added.
    ''' </summary>
    Private Sub ExtractAudioNewsMLG2(newsItem As XElement, ByRef story As NewsMLItem)
        EnterMethod2(DebugMode.Import, "")
        Dim remoteContent As List(Of XElement) = XQueryToList(newsItem.CreateNavigator, "//nml:contentSet/nml:remoteContent")
        Dim contentType As String
        For n As Long = 0 To remoteContent.Count - 1

            For x As Integer = 0 To remoteContent(n).Attributes.Count - 1
                Dim foundaudio As Boolean = False

                ' Only the first attribute whose local name is format, in any case, is consulted.
                Dim format As XAttribute = remoteContent(n).Attributes.Where(Function(a As XAttribute) a.Name.LocalName.ToLower = "format").FirstOrDefault
                If format IsNot Nothing Then
                    contentType = format.Value.ToLower
                    If contentType Like "*:*wav" Or contentType Like "*:*wave" Then ' "urn:apstylebook:wav"
                        foundaudio = True
                    ElseIf contentType Like "*:mp2" Then
                        foundaudio = True
                    ElseIf contentType Like "*:mp3" Then
                        foundaudio = True
                    ElseIf contentType Like "*:wma" Then
                        foundaudio = True
                    ElseIf contentType Like "*:ogg" Then
                        foundaudio = True
                    End If
                End If

                If Not foundaudio Then

                    Dim contentTypeAttribute As XAttribute = remoteContent(n).Attributes.Where(Function(a As XAttribute) a.Name.LocalName.ToLower = "contenttype").FirstOrDefault
                    If contentTypeAttribute IsNot Nothing Then
                        contentType = contentTypeAttribute.Value.ToLower
                        ' video/mpeg is also accepted as audio here.
                        If contentType Like "audio/*wav" Or contentType Like "audio/*wave" Then
                            foundaudio = True
                        ElseIf contentType Like "video/mpeg" Then
                            foundaudio = True
                        ElseIf contentType Like "audio/mpeg" Then
                            foundaudio = True
                        ElseIf contentType Like "audio/x-ms-wma" Then
                            foundaudio = True
                        ElseIf contentType Like "application/ogg" Then
                            foundaudio = True
                        End If
                    End If
                End If

                Dim hrefValue As String = ""
                Dim hrefAttribute As XAttribute = remoteContent(n).Attributes.Where(Function(a As XAttribute) a.Name.LocalName.ToLower = "href").FirstOrDefault
                If hrefAttribute IsNot Nothing Then hrefValue = hrefAttribute.Value

                If Not foundaudio Then
                    ' Right takes the last four characters, so only a dot plus a three-letter
                    ' extension can match. A shorter href is returned whole and matches nothing.
                    Select Case LCase(Right(hrefValue, 4))
                        Case ".wav", ".mp3", ".wma", ".mp2", ".ogg"
                            foundaudio = True
                    End Select
                End If

                ' Exit For leaves the attribute loop, so each remoteContent adds at most one audio
                ' file. A remoteContent with no attributes never enters the loop and adds nothing.
                ' If story is Nothing, a new item is created and passed back to the caller through
                ' ByRef.
                If foundaudio Then
                    If story Is Nothing Then
                        story = New NewsMLItem
                    End If
                    story.AddAudioFile(hrefValue)
                    Exit For
                End If

            Next

        Next
        ExitMethod2(DebugMode.Import, "")
    End Sub

    ''' <summary>
    ''' Returns the text after the first colon; for example, "a:b:c" gives "b:c". A value with no
    ''' colon, Nothing, or only whitespace gives "".
    ''' </summary>
    Private Shared Function GetQCodeValue(QCode As String) As String
        Dim res As String = ""
        If Not String.IsNullOrWhiteSpace(QCode) Then
            Dim dotPos As Integer = QCode.IndexOf(":")
            If dotPos > -1 Then
                res = QCode.Substring(dotPos + 1)
            End If

        End If
        Return res
    End Function

    Public Sub Clear()
        ' The list itself is kept and emptied, so any reference obtained earlier through Items
        ' sees it become empty.
        _items?.Clear()
    End Sub

    ''' <summary>
    ''' Adds the item to the collection if it is not Nothing
    ''' </summary>
    ''' <param name="item"></param>
    Public Sub Add(item As NewsMLItem)
        ' Nothing is dropped silently. Duplicates are not checked, so the same item can be added
        ' twice.
        If item Is Nothing Then Exit Sub
        _items.Add(item)
    End Sub

    ''' <summary>
    ''' Returns the backing list itself, not a copy. Callers that add or remove through it change
    ''' this collection, as LoadNewsMLG2 does when merging package items.
    ''' </summary>
    Public ReadOnly Property Items As List(Of NewsMLItem)
        Get
            Return _items
        End Get
    End Property
End Class
End Namespace
