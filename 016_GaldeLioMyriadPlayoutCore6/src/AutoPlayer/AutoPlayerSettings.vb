' Loads and saves the auto-player schedule for one database and station: which media items or
' playlist files start at which time in the week, grouped by start time, plus the engine volume
' and two view-visibility flags. ReadAsync chooses the file; if the current-format file exists,
' ReadCurrent parses it, otherwise a legacy Schedule.xml in the same folder is parsed by
' ReadLegacy and at once rewritten in the current format by Write. Both readers set the volume and
' replace the context's ScheduleItems Groups and Items collections, after which ReadAsync loads
' media items and recomputes start times, indexes and collisions. Write saves to CurrentFilename,
' which only ReadAsync sets.
Imports System.Drawing.Design
Imports System.IO
Imports System.Threading.Tasks
Imports System.Xml
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6

Namespace AutoPlayer

Public Class AutoPlayerSettings

    ''' <summary>
    ''' Set only by ReadAsync, before either reader runs; Write also uses it as its target, so it
    ''' holds the current-format name even when the schedule came from a legacy file.
    ''' </summary>
    Private _currentFilename As String

    Private _legacyFilename As String

    ''' <summary>
    ''' Readers and ReadAsync's follow-up calls work on this context's ScheduleItems, while Write
    ''' and ReadAsync take a context argument of their own.
    ''' </summary>
    Dim _context As AutoPlayerContext

    Sub New(context As AutoPlayerContext)
        _context = context
    End Sub

    Public Property CurrentFilename As String
        Get
            Return _currentFilename
        End Get
        Private Set(value As String)
            _currentFilename = value
        End Set
    End Property

    Public Property LegacyFilename As String
        Get
            Return _legacyFilename
        End Get
        Private Set(value As String)
            _legacyFilename = value
        End Set
    End Property

    ''' <summary>
    ''' Both flags start True; ReadLegacy forces them back to True, while ReadCurrent passes False
    ''' as the value to use when a setting is absent.
    ''' </summary>
    Public Property IsPadViewVisible As Boolean = True

    Public Property IsPlaylistsVisible As Boolean = True

    ''' <summary>
    ''' Returns False only when the file cannot be loaded or lacks the MyriadSimpleScheduler root; a
    ''' file with no items returns True and leaves the existing Groups and Items untouched.
    ''' </summary>
    Private Function ReadLegacy() As Boolean

        Dim xmlDoc As New XmlDocument

        Try
            xmlDoc.Load(LegacyFilename)

        Catch ex As Exception

            ___BRDebug.AppendException2(ex)
            Return False

        End Try

        Dim root As XmlNode

        root = xmlDoc.SelectSingleNode("MyriadSimpleScheduler")

        If root Is Nothing Then
            ___BRDebug.ExitMethod("Error: File is not a valid settings file.")
            Return False
        End If

        IsPadViewVisible = True
        IsPlaylistsVisible = True

        Dim node As XmlNode

        node = xmlDoc.SelectSingleNode("MyriadSimpleScheduler/Volume")
        If node Is Nothing Then
            ' A missing Volume node means full volume, 100.
            _context.AutoPlayerEngine.Volume = 100
        Else
            _context.AutoPlayerEngine.Volume = ModGeneral.ToRange(Val(node.InnerText), 0, 100)
        End If
        ___BRDebug.Append("Read Volume:" & CStr(_context.AutoPlayerEngine.Volume))

        ' Get the nodelist for the entries on the menu:

        Dim nodelst As XmlNodeList

        nodelst = xmlDoc.SelectNodes("MyriadSimpleScheduler/ScheduleItems/Item")

        If nodelst Is Nothing OrElse nodelst.Count = 0 Then
            ___BRDebug.ExitMethod("Settings file does not contain any items")
            Return True
        End If

        Dim cartItems As New List(Of AutoPlayerItem)

        For Each nod As XmlNode In nodelst

            ' Any field that is present but invalid drops the whole item; a field that is absent
            ' is not an error, and the item keeps that property's default.
            Dim OK As Boolean
            OK = True

            Dim cartItem As New AutoPlayerItem
            cartItem.StartTime = New AutoPlayerItemTime

            node = nod.SelectSingleNode("HDRef")
            If node IsNot Nothing Then

                ' Val of non-numeric text is 0, so an HDRef such as "abc" rejects the item just as
                ' "0" does.
                If Val(node.InnerText) > 0 Then
                    cartItem.MediaItemIds.Add(Val(node.InnerText))
                Else
                    OK = False
                End If

            End If


            node = nod.SelectSingleNode("Hour")

            If node IsNot Nothing Then

                ' 168 hours, 0 to 167, is one week of 7 × 24 hours.
                If Val(node.InnerText) >= 0 AndAlso Val(node.InnerText) <= 167 Then
                    cartItem.StartTime.HourInWeek = Val(node.InnerText)
                Else
                    OK = False
                End If

            End If

            node = nod.SelectSingleNode("SecondInHour")

            If node IsNot Nothing Then

                ' The accepted range is 0 to 604799, the number of seconds in a week, not the 3600
                ' seconds in an hour.
                If Val(node.InnerText) >= 0 AndAlso Val(node.InnerText) < 604800 Then
                    cartItem.StartTime.SecondInHour = Val(node.InnerText)
                Else
                    OK = False
                End If

            End If

            node = nod.SelectSingleNode("StartType")

            If node IsNot Nothing Then

                ' Code 1 means pinned to the previous item and 2 means a fixed start; any other
                ' code rejects the item.
                Select Case Val(node.InnerText)

                    Case 1
                        cartItem.StartTime.Type = AutoPlayerItemTime.ItemStartType.PinToPrevious

                    Case 2
                        cartItem.StartTime.Type = AutoPlayerItemTime.ItemStartType.Fixed

                    Case Else
                        OK = False

                End Select

            End If

            node = nod.SelectSingleNode("Type")

            If node IsNot Nothing Then

                ' Code 1 is a media item; code 2 is a playlist, kept only when its Filename node
                ' names a file that exists.
                Select Case Val(node.InnerText)

                    Case 1
                        cartItem.Type = AutoPlayerItem.ItemTypeEnum.MediaItem

                    Case 2
                        cartItem.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist
                        cartItem.Title = String.Format(My.Resources.PlayoutStringResources.PlaylistColon0Text, "")

                        node = nod.SelectSingleNode("Filename")

                        If node IsNot Nothing Then

                            Try
                                If CheckFileExists(node.InnerText) Then
                                    Dim fi As IO.FileInfo
                                    fi = My.Computer.FileSystem.GetFileInfo(node.InnerText)
                                    ' Example: for "morning show.xml", Name is "morning show.xml"
                                    ' and Extension is ".xml", so the title gets "Morning Show"
                                    ' appended after the formatted playlist prefix.
                                    cartItem.Title &= StrConv(Replace(fi.Name, fi.Extension, ""), VbStrConv.ProperCase)
                                    cartItem.PadFilename = node.InnerText
                                Else
                                    OK = False
                                End If


                            Catch ex As Exception
                                OK = False
                            End Try

                        Else
                            OK = False
                        End If

                    Case Else
                        OK = False

                End Select

            End If

            If OK Then cartItems.Add(cartItem)

        Next

        Dim groups As New List(Of AutoPlayerItemGroup)

        ' Each fixed item opens its own group, which starts at that item's second in the week and
        ' holds only that item until pinned items join it.
        Dim GroupItemList = From item In cartItems Where item.StartTime.Type = AutoPlayerItemTime.ItemStartType.Fixed

        For Each Item In GroupItemList
            Dim NewGroup As New AutoPlayerItemGroup(_context) With {.StartTime = TimeSpan.FromSeconds(Item.StartTime.SecondInWeek)}
            Item.ItemGroup = NewGroup
            NewGroup.Items.Add(Item)
            groups.Add(NewGroup)
        Next

        Dim GroupItems = From item In cartItems Where item.StartTime.Type = AutoPlayerItemTime.ItemStartType.PinToPrevious

        For Each Item In GroupItems
            ' A pinned item joins the latest group that starts earlier than it; with no such group
            ' it stays in Items but belongs to no group.
            Dim target As AutoPlayerItemGroup = (From g In groups Where g.StartTime.TotalSeconds < Item.StartTime.SecondInWeek Order By g.StartTime Descending).FirstOrDefault
            If target IsNot Nothing Then
                Item.ItemGroup = target
                target.Items.Add(Item)
                ' The group is re-sorted by second in week after every insertion, and IndexInGroup
                ' is renumbered from 0. Example: a fixed item at 3600 plus pinned items at 3700
                ' and 3650 end as indexes 0, 1 and 2 for 3600, 3650 and 3700. A pinned item at
                ' exactly 3600 joins no group, since the comparison is strict.
                target.Items.Sort(Function(a As AutoPlayerItem, b As AutoPlayerItem) a.StartTime.SecondInWeek.CompareTo(b.StartTime.SecondInWeek))
                For i = 0 To target.Items.Count - 1
                    target.Items(i).StartTime.IndexInGroup = i
                Next
            End If
        Next

        ' The collections are replaced as a whole, not merged with what was loaded before.
        _context.ScheduleItems.Groups = New System.Collections.ObjectModel.ObservableCollection(Of AutoPlayerItemGroup)(groups)
        _context.ScheduleItems.Items = New System.Collections.ObjectModel.ObservableCollection(Of AutoPlayerItem)(cartItems)

        Return True

    End Function

    ''' <summary>
    ''' Parses the myriadAutoPlayer6 format written by Write. Returns False only when the file
    ''' cannot be loaded or the root is missing.
    ''' </summary>
    Private Function ReadCurrent() As Boolean

        Dim groups As New List(Of AutoPlayerItemGroup)
        Dim cartItems As New List(Of AutoPlayerItem)

        Dim xmlDoc As XDocument

        Try
            xmlDoc = XDocument.Load(CurrentFilename)
        Catch ex As Exception
            ___BRDebug.ExitMethod2(, $"Error: {ex.Message}")
            Return False
        End Try

        Dim root As XElement

        root = xmlDoc.Element("myriadAutoPlayer6")

        If root Is Nothing Then
            ___BRDebug.ExitMethod("Error: File is not a valid settings file.")
            Return False
        End If

        IsPadViewVisible = ReadSettingFromXml(Of Boolean)(xmlDoc, "displayPad", False)
        IsPlaylistsVisible = ReadSettingFromXml(Of Boolean)(xmlDoc, "displayPlaylists", False)

        _context.AutoPlayerEngine.Volume = ModGeneral.ToRange(ReadSettingFromXml(Of Integer)(xmlDoc, "volume", 100), 0, 100)

        Dim groupsElement As IEnumerable(Of XElement)
        Dim groupType As XElement

        groupsElement = root.Elements("groups")

        If groupsElement Is Nothing Then
            ___BRDebug.ExitMethod("Settings file does not contain any items")
            Return True
        End If

        For Each groupType In groupsElement.Elements("group")

            Dim activeGroup As New AutoPlayerItemGroup(_context)

            ' TimeSpan.Parse reads the text written by TimeSpan.ToString in Write, such as
            ' "1.02:30:00" for one day, two hours and thirty minutes; an absent or malformed
            ' startTime throws here, with no catch in this method.
            activeGroup.StartTime = TimeSpan.Parse(groupType.Element("startTime").Value)

            Dim itemType As XElement = groupType.Element("items")
            Dim schedItem As AutoPlayerItem

            ' Every child element of items is read as an item, whatever its name, in file order.
            For Each item In itemType.Elements

                schedItem = New AutoPlayerItem
                schedItem.Type = ReadSettingFromXml(Of AutoPlayerItem.ItemTypeEnum)(item, "type", AutoPlayerItem.ItemTypeEnum.MediaItem)
                If schedItem.Type = AutoPlayerItem.ItemTypeEnum.MediaItem Then
                    ' Only media items get an id, with 0 passed as the fallback; all other types
                    ' are treated as playlists.
                    schedItem.MediaItemIds.Add(ReadSettingFromXml(Of Integer)(item, "mediaId", 0))
                Else
                    ' Write stores only the file name, so the full path is rebuilt against the
                    ' AutoPlayer folder of the database's file locations.
                    schedItem.PadFilename = Path.Combine(_context.MyriadDatabase.FileLocations.AutoPlayer, ReadSettingFromXml(item, "filename", ""))
                End If
                schedItem.StartTime = New AutoPlayerItemTime
                schedItem.StartTime.Type = ReadSettingFromXml(Of AutoPlayerItemTime.ItemStartType)(item, "startType", AutoPlayerItemTime.ItemStartType.Fixed)
                ' IndexInGroup is taken as saved; ReadAsync recomputes indexes after loading.
                schedItem.StartTime.IndexInGroup = ReadSettingFromXml(Of Integer)(item, "indexInGroup", 0)

                schedItem.ItemGroup = activeGroup
                activeGroup.Items.Add(schedItem)

                cartItems.Add(schedItem)

            Next

            groups.Add(activeGroup)

        Next

        _context.ScheduleItems.Groups = New Collections.ObjectModel.ObservableCollection(Of AutoPlayerItemGroup)(groups)
        _context.ScheduleItems.Items = New Collections.ObjectModel.ObservableCollection(Of AutoPlayerItem)(cartItems)

        Return True

    End Function

    ''' <summary>
    ''' Returns 0 when the file is written and -1 when writing fails, after logging and reporting
    ''' the error. Only items held in a group are saved, so an item in Items with no group is lost
    ''' on the next save.
    ''' </summary>
    Public Function Write(context As AutoPlayerContext) As Integer

        EnterMethod()

        Dim rootType As New XElement("myriadAutoPlayer6")
        ' Adding an empty string gives the element empty text content, so it serialises as an open
        ' and close tag pair even when nothing else is added.
        rootType.Add("")
        Dim root As XElement = rootType

        Dim groupsType = New XElement("groups")
        groupsType.Add("")
        Dim groupsElement As XElement = groupsType

        Dim groupElement As XElement

        For Each schedGroup In context.ScheduleItems.Groups

            Dim groupType As New XElement("group")
            Dim groupElement2 As XElement = groupType
            groupElement2.Add(New XElement("startTime", schedGroup.StartTime.ToString))
            groupElement = groupElement2

            Dim itemsType = New XElement("items")
            itemsType.Add("")
            groupElement.Add(itemsType)

            Dim schedItemElement As XElement = itemsType

            ' Items of any type other than the two handled here are skipped.
            For Each schedItem In schedGroup.Items
                If schedItem.Type = AutoPlayerItem.ItemTypeEnum.MediaItem Then
                    Dim itemType = New XElement("item")
                    Dim itemElement As XElement = itemType
                    ' The enum is stored as its numeric value, and only the first media id is
                    ' kept.
                    itemElement.Add(New XElement("type", Val(AutoPlayerItem.ItemTypeEnum.MediaItem)))
                    ' Only the first media id is saved; an item with no id gets no mediaId element.
                    If schedItem.MediaItemIds.Count > 0 Then itemElement.Add(New XElement("mediaId", schedItem.MediaItemIds(0)))
                    itemElement.Add(New XElement("startType", Val(schedItem.StartTime.Type)))
                    itemElement.Add(New XElement("indexInGroup", schedItem.StartTime.IndexInGroup))
                    schedItemElement.Add(itemElement)
                ElseIf schedItem.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist Then
                    Dim itemType = New XElement("item")
                    Dim itemElement As XElement = itemType
                    itemElement.Add(New XElement("type", Val(AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist)))
                    itemElement.Add(New XElement("startType", Val(schedItem.StartTime.Type)))
                    itemElement.Add(New XElement("indexInGroup", schedItem.StartTime.IndexInGroup))
                    ' Only the file name is saved; ReadCurrent joins it back to the AutoPlayer
                    ' folder.
                    itemElement.Add(New XElement("filename", IO.Path.GetFileName(schedItem.PadFilename)))
                    schedItemElement.Add(itemElement)
                End If
            Next

            groupsElement.Add(groupElement)

        Next

        ' Volume and the two flags are added after groups has been built, but ahead of it in the
        ' root, so the file lists them first.
        root.Add(ToXElement(context.AutoPlayerEngine.Volume, "volume"))
        root.Add(ToXElement(IsPadViewVisible, "displayPad"))
        root.Add(ToXElement(IsPlaylistsVisible, "displayPlaylists"))
        root.Add(groupsElement)

        Dim result As Integer

        Try
            ' The text is written without an XML declaration and overwrites any existing file.
            System.IO.File.WriteAllText(CurrentFilename, root.ToString)
            result = 0
        Catch ex As Exception
            Dim ErrString As String = "Error: " & ex.Message
            Append(ErrString)
            ReportError(My.Resources.PlayoutStringResources.SavingAutoplayerScheduleText, ex, False)
            result = -1
        End Try

        ExitMethod()

        Return result

    End Function

    ''' <summary>
    ''' Returns False when neither schedule file exists or the chosen file cannot be read. Example:
    ''' for database "Main" and station 7, the format D3 pads the id, giving
    ''' "AutoPlayerSchedule-Main-007.xml" in the Schedule folder.
    ''' </summary>
    Public Async Function ReadAsync(context As AutoPlayerContext) As Task(Of Boolean)

        EnterMethod()

        Dim folder As String = Path.Combine(context.SharedSettings.FileLocations.AutoPlayer, "Schedule")

        Dim scheduleFilename = Path.Combine(folder, $"AutoPlayerSchedule-{context.MyriadDatabase.DatabaseName}-{context.StationId:D3}.xml")
        Dim fileExists As Boolean = File.Exists(scheduleFilename)

        CurrentFilename = scheduleFilename

        If fileExists Then
            If Not ReadCurrent() Then
                ___BRDebug.ExitMethod2(, "Settings could not be read")
                Return False
            End If
        Else
            Dim legacyScheduleFilename = Path.Combine(folder, "Schedule.xml")
            If File.Exists(legacyScheduleFilename) Then
                LegacyFilename = legacyScheduleFilename
                If Not ReadLegacy() Then
                    ___BRDebug.ExitMethod2(, "Settings could not be read")
                    Return False
                End If
                ' A legacy schedule is migrated by saving it under CurrentFilename, so the next
                ' start finds the current-format file; Write's result is ignored, so a failed save
                ' does not fail the read.
                Write(context)
            Else
                ___BRDebug.ExitMethod2(, "No settings found")
                Return False
            End If
        End If

        ' These steps run only after a successful read, whichever format the schedule came from.
        Await _context.ScheduleItems.ReadMediaItemsAsync

        _context.ScheduleItems.UpdateStartTimesAndIndexes()
        _context.ScheduleItems.CheckForCollisions()

        ExitMethod()

        Return True

    End Function

End Class

End Namespace

''' <summary>
''' Adds no members; everything it has comes from AzureAppSettingsBase.
''' </summary>
Public Class AzAutoPlayerSettings : Inherits GaldeLio.MyriadDatabaseCore6.AzureMethods.AzureAppSettingsBase

End Class
