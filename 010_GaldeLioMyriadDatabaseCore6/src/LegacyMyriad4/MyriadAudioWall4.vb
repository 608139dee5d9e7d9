Option Compare Binary
Option Explicit On

Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace LegacyMyriad4
Public Class MyriadAudioWall4


    ''' <summary>
    ''' The extended record holds the classic record first, followed by the extra fields, and it is
    ''' read in one piece as a 380-byte record. Changing the field order or the fixed widths changes
    ''' the byte layout that FileGet expects.
    ''' </summary>
    Public Structure CRT_FILE_EX_V4
        Public Classic As CRT_FILE_V4

        Public IntroMid As Single

        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public ISCommandName As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public IMCommandName As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public IECommandName As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public HSCommandName As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public HECommandName As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public EXCommandName As String

        Public ContentTypeNumber As Short
        Public CategoryNumber As Short

        ''' <summary>
        ''' Pads every fixed string to its declared width and initializes the classic part, so a
        ''' cart that is never read still has blank text rather than Nothing.
        ''' </summary>
        Public Sub Initialize()
            EXCommandName = Space(12)
            HECommandName = Space(12)
            HSCommandName = Space(12)
            ISCommandName = Space(12)
            IMCommandName = Space(12)
            IECommandName = Space(12)
            Classic.Initialize()
        End Sub
    End Structure
    ''' <summary>
    ''' Field order and the VBFixedString/VBFixedArray sizes fix the byte offsets inside the
    ''' 300-byte classic record.
    ''' </summary>
    Public Structure CRT_FILE_V4
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Public Desc1 As String
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Public Desc2 As String
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Public Desc3 As String
        Public BackColor As Integer
        Public ForeColor As Integer
        Public Fades As Short
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Public Desc1Ex As String
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Public Desc2Ex As String
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Public Desc3Ex As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Public ASCommandName As String
        Public LastModifiedDate As Integer
        Public LastModifiedTime As Single

        Public FileType As Integer

        Public Flags As Integer
        Public ChangeCount As Short

        Public HookStart As Single
        Public HookEnd As Single

        Public ContentTypeNumber As Byte
        Public CategoryNumber As Byte

        Public SpareByte1 As Byte
        Public SpareByte2 As Byte

        Public IntroStartHW As Short
        Public IntroEndHW As Short
        Public ExtroHW As Short
        Public HookStartHW As Short
        Public HookEndHW As Short

        ''' <summary>
        ''' VBFixedArray(4) gives bounds 0 to 4, which is five elements; Initialize uses ReDim with
        ''' the same upper bound.
        ''' </summary>
        <VBFixedArray(4)>
        Public LastPlay() As Double
        <VBFixedArray(4)>
        Public LastPlayLocation() As Short

        Public IntroStart As Single
        Public IntroEnd As Single
        Public Extro As Single

        Public TotalFileLength As Single
        Public AudioStart As Single
        Public AudioEnd As Single
        Public AudioLength As Single

        Public LoopStart As Single
        Public LoopEnd As Single
        Public LoopInfo As Short

        ''' <summary>
        ''' These defaults act as "not set" markers for FillMediaFromCart. A TotalFileLength of -1
        ''' skips all timing. A ContentTypeNumber of 255 maps to Unknown. The colour literals are
        ''' negative Integers because the high bit is set, so the default colours are used.
        ''' </summary>
        Public Sub Initialize()
            ReDim LastPlay(4)
            ReDim LastPlayLocation(4)
            Desc1 = Space(20)
            Desc2 = Space(20)
            Desc3 = Space(20)
            Desc1Ex = Space(30)
            Desc2Ex = Space(30)
            Desc3Ex = Space(30)
            ASCommandName = Space(12)
            BackColor = &H8000000F
            ForeColor = &H80000012
            ContentTypeNumber = 255
            CategoryNumber = 255
            TotalFileLength = -1
            AudioLength = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Values are compared with the cart's ContentTypeNumber byte, and only a few of them get their
    ''' own mapping.
    ''' </summary>
    Private Enum AWContentTypeEnum
        Music = 1
        Adverts = 2
        Jingles = 3
        Promos = 4
        PSA = 5
        StationID = 6
        Announcer = 7
        Beds = 8
        Contests = 9
        Daily = 10
        Emergency = 11
        Fillers = 12
        Intros = 13
        Liners = 14
        Logos = 15
        MagicCall = 16
        NetworkDelay = 17
        News = 18
        Segues = 19
        Shows = 20
        SoundBits = 21
        SFX = 22
        Spots = 23
        Sports = 24
        Stagers = 25
        Sweeps = 26
        TestTones = 27
        Temp = 28
    End Enum

    ''' <summary>
    ''' A missing file returns the initialized cart without any error report. Open or read failures
    ''' go to ReportError and also return a cart instead of throwing.
    ''' </summary>
    Public Shared Function GetCartFromFile(cartFilename As String) As CRT_FILE_EX_V4
        Dim audioWallCart As CRT_FILE_EX_V4
        audioWallCart = New CRT_FILE_EX_V4
        audioWallCart.Initialize()

        Dim fi As New IO.FileInfo(cartFilename)
        If Not fi.Exists Then
            'File does not exist - return an empty cart
            Return audioWallCart
        End If
        ' A file of 380 bytes or more is read as record 1 of length 380 into the whole extended
        ' structure. A shorter file fills only Classic, so the extended fields keep their
        ' Initialize values (spaces and zeros; IntroMid is 0).
        If fi.Length >= 380 Then 'Extended cart format, read the whole shebang
            ' FreeFile supplies an unused file number. An open failure returns before the Finally
            ' block, which is correct because nothing was opened. Once the file is open, FileClose
            ' in Finally releases the number whether the read succeeds or fails.
            Dim freeFileNumber = FreeFile()
            Try
                FileOpen(freeFileNumber, cartFilename, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 380)
            Catch ex As Exception
                ReportError(String.Format(GeneralResources.OpeningCartFromFileValueText, cartFilename), ex, False)
                Return audioWallCart
            End Try
            Try
                FileGet(freeFileNumber, audioWallCart, 1)
            Catch ex As Exception
                ReportError(String.Format(GeneralResources.ReadingCartFromFileValueText, cartFilename), ex, False)
                Return audioWallCart
            Finally
                FileClose(freeFileNumber)
            End Try
        Else 'Classic cart format
            Dim freeFileNumber = FreeFile()
            Try
                FileOpen(freeFileNumber, cartFilename, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 300)
            Catch ex As Exception
                ReportError(String.Format(GeneralResources.OpeningCartFromFileValueText, cartFilename), ex, False)
                Return audioWallCart
            End Try
            Try
                FileGet(freeFileNumber, audioWallCart.Classic, 1)
            Catch ex As Exception
                ReportError(String.Format(GeneralResources.ReadingCartFromFileValueText, cartFilename), ex, False)
            Finally
                FileClose(freeFileNumber)
            End Try
        End If

        Return audioWallCart
    End Function

    ''' <summary>
    ''' Creates a new MediaItem when mediaItem is Nothing (hence ByRef); otherwise it updates the
    ''' given item in place. Returns True on every path.
    ''' </summary>
    Public Shared Function FillMediaFromCart(cart As CRT_FILE_EX_V4, ByRef mediaItem As MediaItem, fillBasicTiming As Boolean) As Boolean
        With cart.Classic

            ' Each description joins the 20-character and 30-character halves, then trims and
            ' strips NUL characters. For example, "Song" padded to 20 spaces plus a blank
            ' 30-character extension becomes "Song".
            Dim desc1 As String = (.Desc1 & .Desc1Ex).Trim.Replace(ChrW(0), "")
            Dim desc2 As String = (.Desc2 & .Desc2Ex).Trim.Replace(ChrW(0), "")
            Dim desc3 As String = (.Desc3 & .Desc3Ex).Trim.Replace(ChrW(0), "")

            If mediaItem Is Nothing Then
                ' A new item takes desc1 as its title and TotalFileLength as its total length.
                mediaItem = New MediaItem(0, desc1, TimeSpan.FromSeconds(.TotalFileLength))
            Else
                ' With fillBasicTiming, the total length is replaced from the cart and the media
                ' length covers the whole file. Otherwise the media length is set only when the
                ' item has no MediaLocation, and then it is based on the item's existing total
                ' length.
                If fillBasicTiming Then
                    mediaItem.TotalLength = TimeSpan.FromSeconds(.TotalFileLength)
                    mediaItem.MediaLength = New MediaTiming(TimeSpan.Zero, mediaItem.TotalLength)
                Else
                    If mediaItem.MediaLocation Is Nothing Then
                        mediaItem.MediaLength = New MediaTiming(TimeSpan.Zero, mediaItem.TotalLength)
                    End If
                End If
                ' An existing title is replaced only when the cart has a non-empty description.
                ' Under Option Compare Binary, desc1 > "" is True for any non-empty string.
                If desc1 > "" Then mediaItem.ItemTitle = desc1
            End If
            If desc2 > "" Then
                mediaItem.AddArtist(0, desc2)
            End If
            If desc3 > "" Then mediaItem.ItemDescription = desc3

            ' Music also records the category number as a Category attribute when it is above
            ' zero. Adverts and Spots both become Advert. Sweeps also sets IsSweeper. Any other
            ' value, including the default 255, becomes Unknown.
            Select Case .ContentTypeNumber

                Case AWContentTypeEnum.Music
                    mediaItem.ItemType = MediaItemTypes.Music
                    If .CategoryNumber > 0 Then
                        mediaItem.ItemAttributes.Add(New ItemAttribute(0, AttributeTypeInfo.AttributesTypeEnum.Category, 1, .CategoryNumber))
                    End If

                Case AWContentTypeEnum.Adverts, AWContentTypeEnum.Spots
                    mediaItem.ItemType = MediaItemTypes.Advert

                Case AWContentTypeEnum.News
                    mediaItem.ItemType = MediaItemTypes.News

                Case AWContentTypeEnum.Sweeps
                    mediaItem.ItemType = MediaItemTypes.Sweeper
                    mediaItem.IsSweeper = True

                Case Else
                    mediaItem.ItemType = MediaItemTypes.Unknown

            End Select

            ' Zero means "not recorded", so the item's current value is kept. Fades is cast
            ' straight to MediaEndingEnum.
            If .ChangeCount <> 0 Then mediaItem.Revision = .ChangeCount
            If .Fades <> 0 Then mediaItem.Ending = CType(.Fades, MediaEndingEnum)

            ' LastModifiedDate is an OLE Automation day number and LastModifiedTime is seconds
            ' after midnight, so a time of 3600 gives 01:00 on that day. The value is always
            ' computed but is applied only when the day number is non-zero. The created time is
            ' set to the same value.
            Dim changeDateTime As DateTime = DateTime.FromOADate(.LastModifiedDate)
            changeDateTime += TimeSpan.FromSeconds(.LastModifiedTime)
            If .LastModifiedDate <> 0 Then
                mediaItem.LastModifiedDateTime = DateTime.SpecifyKind(changeDateTime, DateTimeKind.Local)
                mediaItem.CreatedDateTime = mediaItem.LastModifiedDateTime
            End If

            ' A TotalFileLength of -1, left from Initialize, skips every timing below. The extro
            ' ends at the item's TotalLength.
            If .TotalFileLength >= 0 Then 'This is only loaded if we are going to read the media content
                mediaItem.Extro = New MediaTiming(TimeSpan.FromSeconds(.Extro), mediaItem.TotalLength)

                ' The intro middle comes from the extended IntroMid field, so it is zero for
                ' classic-format files.
                mediaItem.Intro = New MediaTiming(TimeSpan.FromSeconds(.IntroStart), TimeSpan.FromSeconds(.IntroEnd)) With {
                .Middle = TimeSpan.FromSeconds(cart.IntroMid)
                }

                mediaItem.Hook = New MediaTiming(TimeSpan.FromSeconds(.HookStart), TimeSpan.FromSeconds(.HookEnd))
                ' LoopInfo is a bit field. Bit &H8000 enables the loop. Bit &H200 means 999 loops;
                ' otherwise the low ten bits give the count. A clear &H4000 bit sets JumpToEnd.
                ' For example, &H8003 gives an enabled loop with MaxLoops 3 and JumpToEnd True.
                If (.LoopInfo And &H8000) <> 0 Then
                    Dim MediaLoop As MediaLoopTiming
                    MediaLoop = New MediaLoopTiming
                    MediaLoop.Start = TimeSpan.FromSeconds(.LoopStart)
                    MediaLoop.End = TimeSpan.FromSeconds(.LoopEnd)
                    If (.LoopInfo And &H200) <> 0 Then
                        MediaLoop.MaxLoops = 999
                    Else
                        MediaLoop.MaxLoops = .LoopInfo And 1023
                    End If
                    MediaLoop.JumpToEnd = ((.LoopInfo And &H4000) = 0)
                    MediaLoop.Mode = MediaLoopTiming.ModeEnum.Forward
                    mediaItem.Loops.Add(MediaLoop)
                End If
            End If

            ' Non-negative values are treated as OLE colours and converted by SetToOaColor.
            ' Negative values, including the high-bit defaults from Initialize, fall back to fixed
            ' colours.
            If .BackColor >= 0 Then
                SetToOaColor(mediaItem.BackColor, .BackColor)
            Else
                mediaItem.BackColor = MediaItem.DefaultBackColor
            End If
            If .ForeColor >= 0 Then
                SetToOaColor(mediaItem.TextColor, .ForeColor)
            Else
                mediaItem.TextColor = System.Windows.Media.Brushes.DarkBlue.Color
            End If

        End With

        ' Runs after every timing has been assigned, so it checks the final combination of
        ' timings.
        mediaItem.CheckTimings()

        Return True
    End Function

    ''' <summary>
    ''' Returns False when the item is Nothing, the filename is empty, or the file does not exist;
    ''' otherwise it returns True. Most reads pass the current value as the default, so a missing
    ''' key leaves that field unchanged.
    ''' </summary>
    Public Shared Function FillMediaFromInfFile(filename As String, mediaItem As MediaItem) As Boolean
        If mediaItem Is Nothing Or filename = "" Then Return False

        If Not IO.File.Exists(filename) Then Return False

        With mediaItem
            Dim iniFile As New cINIFile(filename)

            With .Copyright
                .CopyrightTitle = iniFile.ReadString("Copyright", "ProductTitle", .CopyrightTitle)
                ' MusicTitle is used only when ProductTitle is missing or empty.
                If .CopyrightTitle = "" Then
                    .CopyrightTitle = iniFile.ReadString("Copyright", "MusicTitle", "")
                End If
                .RecordLabel = iniFile.ReadString("Copyright", "RecordLabel", .RecordLabel)
                .Composer = iniFile.ReadString("Copyright", "Composer", .Composer)
                .Performer = iniFile.ReadString("Copyright", "Performer", .Performer)
                .Publisher = iniFile.ReadString("Copyright", "Publisher", .Publisher)
                .RecordingNumber = iniFile.ReadString("Copyright", "RecordNumber", .RecordingNumber)
                .ISRC = iniFile.ReadString("Copyright", "ISRC", .ISRC)
                .Custom1 = RestoreTypographics2(iniFile.ReadString("Internet", "RightsManagementReference", .Custom1))

                Dim durationString As String = iniFile.ReadString("Copyright", "TotalDuration", "")
                ' Val reads the leading number, so "90.5" gives 90.5 seconds. Empty, non-numeric
                ' or non-positive text leaves the duration as it was.
                If Val(durationString) > 0 Then .TotalDuration = TimeSpan.FromSeconds(Val(durationString))

                durationString = iniFile.ReadString("Copyright", "MusicDuration", "")
                If Val(durationString) > 0 Then .MusicDuration = TimeSpan.FromSeconds(Val(durationString))
            End With

            Dim refDateTime As Date
            Dim refString As String = iniFile.ReadString("RunDates", "KillDate", "")
            ' Uses Date.TryParse with the current culture. Text that cannot be parsed is ignored,
            ' leaving DeleteDateTime unchanged.
            If refString > "" AndAlso Date.TryParse(refString, refDateTime) Then .DeleteDateTime = refDateTime

            refString = iniFile.ReadString("Internet", "ArtistWebLink", "")
            ' Custom field 5 is set only when it is absent or empty, so a non-empty value is never
            ' overwritten. The value is trimmed only when the key is newly added.
            If refString > "" Then
                If .CustomFields.Keys.Contains(5) Then
                    If .CustomFields.Item(5) = "" Then
                        .CustomFields.Item(5) = refString
                    End If
                Else
                    .CustomFields.Add(5, refString.Trim)
                End If
            End If

            ' Custom field 4 follows the same fill-only-if-empty rule.
            Dim onlineStoreRef = RestoreTypographics2(iniFile.ReadString("Internet", "OnlineStoreRef", ""))
            If onlineStoreRef > "" Then
                If .CustomFields.Keys.Contains(4) Then
                    If .CustomFields.Item(4) = "" Then
                        .CustomFields.Item(4) = onlineStoreRef
                    End If
                Else
                    .CustomFields.Add(4, onlineStoreRef)
                End If
            End If

            Dim webNotes As String = RestoreTypographics2(iniFile.ReadString("Internet", "WebNotes", ""))
            If webNotes > "" Then
                .Notes.Add(New MediaNote(webNotes, NoteType.NotesTypeEnum.NonMatchingMedia))
            End If

            ' OriginalSource, when present, wins over OriginalFileName, and both fall back to the
            ' existing location. Appending "" turns a Nothing location into an empty string.
            Dim originalSourceString As String = RestoreTypographics2(iniFile.ReadString("Other", "OriginalFileName", .OriginalMediaLocation & "")) 'as used by Music Master
            originalSourceString = RestoreTypographics2(iniFile.ReadString("Other", "OriginalSource", originalSourceString)) 'as used by our own TFC generator several years ago
            .OriginalMediaLocation = originalSourceString

            ' CustomField1 to CustomField3 map to keys 1 to 3, again filling only absent or empty
            ' entries.
            For index = 1 To 3
                Dim customFieldN As String = RestoreTypographics2(iniFile.ReadString("Other", "CustomField" & ToInvariantString(index), ""))
                If customFieldN > "" Then
                    If .CustomFields.Keys.Contains(index) Then
                        If .CustomFields.Item(index) = "" Then
                            .CustomFields.Item(index) = customFieldN
                        End If
                    Else
                        .CustomFields.Add(index, customFieldN)
                    End If
                End If
            Next
        End With
        Return True
    End Function
End Class
End Namespace
