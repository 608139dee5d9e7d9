' Reads the chunk layout and text metadata of a RIFF WAVE file through the multimedia I/O calls
' imported from MultimediaMethods. LoadFromFile first clears every result field. It then descends
' into the WAVE form and records each top-level chunk as a RiffChunk. A second pass reopens
' selected chunks by seeking back to their headers, turning CART, BEXT, SCOT, DISP and LIST INFO
' chunks into RiffChunkTag entries. The fixed structures of CART, BEXT and SCOT are also kept in
' properties whose setters raise the matching Has flags, and BoundedSize keeps every string read
' within the bytes left in the file.
Imports System.Text
Imports GaldeLio.Multimedia6.MultimediaMethods

Public Class RiffReader

    ''' <summary>
    ''' Pairs by index with ID3TagFriendlyName, so both arrays must keep the same order and length
    ''' when entries are added.
    ''' </summary>
    Private ReadOnly ID3TagName() As String = {"TALB", "TBPM", "TCMP", "TCOM", "TCON", "TCOP", "TDAT", "TDLY", _
                                               "TENC", "TEXT", "TFLT", "TIME", "TIT1", "TIT2", "TIT3", "TKEY", _
                                               "TLAN", "TLEN", "TMED", "TOAL", "TOFN", "TOLY", "TOPE", "TORY", _
                                               "TOWN", "TPE1", "TPE2", "TPE3", "TPE4", "TPOS", "TPUB", "TRCK", _
                                               "TRDA", "TRSN", "TRSO", "TSIZ", "TSRC", "TSSE", "TYER"}
    Private ReadOnly ID3TagFriendlyName() As String = {"Album", "BPM", "Compilation", "Composer", "Genre", "Copyright message", "Date", _
                                                       "Playlist delay", "Encoded by", "Lyricist", "File type", "Time", "Style", _
                                                       "Title", "Subtitle/Description", "Initial key", "Language", "Length", "Media type", _
                                                       "Original album", "Original filename", "Original lyricist", "Original artist", _
                                                       "Original release year", "File owner/licensee", "Artist", "Album Artist", _
                                                       "Conductor", "Remixed", "Part of a set", "Label", "Track", "Recording dates", _
                                                       "Internet radio station name", "Internet radio station owner", "Size", "ISRC", _
                                                       "Software/Hardware and settings used for encoding", "Year"}

    ''' <summary>
    ''' Pairs by index with INFOTagFriendlyName. The LIST INFO lookup compares case-sensitively and
    ''' stops at the first match, so "itrk" and "ITRK" are separate entries that both map to Track.
    ''' </summary>
    Private ReadOnly INFOTagName() As String = {"IART", "ICMT", "ICOP", "ICRD", "IGNR", "INAM", "ISRC", "IPRD", _
                                                "TORG", "LOCA", "TVER", "TURL", "TLEN", "ITCH", "TRCK", "itrk", _
                                                "ISRF", "ITRK"}
    Private ReadOnly INFOTagFriendlyName() As String = {"Artist", "Comment", "Copyright", "Year", "Genre", "Title", _
                                                        "ISRC", "Album", "Label", "Location", "Version", "URL", _
                                                        "Length", "Technician", "Track", "Track", "Source", "Track"}

    ''' <summary>
    ''' Filled by the first pass of LoadFromFile with one entry per top-level chunk inside the WAVE
    ''' form, in file order.
    ''' </summary>
    Private _RiffChunks As New List(Of RiffChunk)
    ''' <summary>
    ''' Filled by the second pass. One chunk can add several tags (each INFO subchunk, each DISP
    ''' title) or none at all.
    ''' </summary>
    Private _RiffChunkTags As New List(Of RiffChunkTag)

    Private _HasCartChunk As Boolean
    Private _CartChunk As CARTCHUNK
    Private _CartChunkTagText As String = ""
    Private _HasBextChunk As Boolean
    Private _BextChunk As BEXTCHUNK
    Private _BextChunkCodingHistory As String = ""
    Private _ScotChunk As ScotRIFFChunk
    Private _HasScotChunk As Boolean

    ''' <summary>
    ''' Hands out the internal list itself, so a reference a caller holds is emptied and refilled by
    ''' the next LoadFromFile.
    ''' </summary>
    Public ReadOnly Property RiffChunks As List(Of RiffChunk)
        Get
            Return _RiffChunks
        End Get
    End Property

    Public ReadOnly Property RiffChunkTags As List(Of RiffChunkTag)
        Get
            Return _RiffChunkTags
        End Get
    End Property

    Public Property HasCartChunk As Boolean
        Private Set(ByVal Value As Boolean)
            If Not _HasCartChunk.Equals(Value) Then _HasCartChunk = Value
        End Set
        Get
            Return _HasCartChunk
        End Get
    End Property

    ''' <summary>
    ''' Assigning through this setter is what marks a cart chunk as present; LoadFromFile resets the
    ''' backing fields directly instead.
    ''' </summary>
    Public Property CartChunk As CARTCHUNK
        Private Set(ByVal Value As CARTCHUNK)
            _CartChunk = Value
            HasCartChunk = True
        End Set
        Get
            Return _CartChunk
        End Get
    End Property

    Public Property CartChunkTagText As String
        Private Set(ByVal Value As String)
            If _CartChunkTagText Is Nothing OrElse Not _CartChunkTagText.Equals(Value) Then _CartChunkTagText = Value
        End Set
        Get
            Return _CartChunkTagText
        End Get
    End Property

    Public Property HasBextChunk As Boolean
        Private Set(ByVal Value As Boolean)
            If Not _HasBextChunk.Equals(Value) Then _HasBextChunk = Value
        End Set
        Get
            Return _HasBextChunk
        End Get
    End Property

    Public Property BextChunk As BEXTCHUNK
        Private Set(ByVal Value As BEXTCHUNK)
            _BextChunk = Value
            HasBextChunk = True
        End Set
        Get
            Return _BextChunk
        End Get
    End Property

    Public Property BextChunkCodingHistory As String
        Private Set(ByVal Value As String)
            If _BextChunkCodingHistory Is Nothing OrElse Not _BextChunkCodingHistory.Equals(Value) Then _BextChunkCodingHistory = Value
        End Set
        Get
            Return _BextChunkCodingHistory
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other chunk properties this setter is public. It assigns and raises HasScotChunk
    ''' only when the new value differs by Equals from the stored one.
    ''' </summary>
    Public Property ScotChunk As ScotRIFFChunk
        Set(ByVal Value As ScotRIFFChunk)
            If Not _ScotChunk.Equals(Value) Then
                _ScotChunk = Value
                HasScotChunk = True
            End If
        End Set
        Get
            Return _ScotChunk
        End Get
    End Property

    Public Property HasScotChunk As Boolean
        Private Set(ByVal Value As Boolean)
            If Not _HasScotChunk.Equals(Value) Then _HasScotChunk = Value
        End Set
        Get
            Return _HasScotChunk
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the file is missing, cannot be opened, has no WAVE RIFF form, declares a
    ''' zero-size form or has no child chunks, and True otherwise, even if no tags were found.
    ''' Previous results are cleared first, so a failed load leaves the reader empty.
    ''' </summary>
    Public Function LoadFromFile(ByVal filename As String) As Boolean

        _RiffChunks.Clear()
        _RiffChunkTags.Clear()
        _HasCartChunk = False
        _CartChunk = Nothing
        _CartChunkTagText = ""
        _HasBextChunk = False
        _BextChunk = Nothing
        _BextChunkCodingHistory = ""
        _ScotChunk = Nothing
        _HasScotChunk = False

        If IO.File.Exists(filename) = False Then
            Return False
        End If

        ' Used to clamp chunk ends and string sizes, since size fields read from the file may
        ' claim more bytes than exist.
        Dim fileLength As Long = New IO.FileInfo(filename).Length

        Dim hf As Integer = mmioOpenNoMMIOInf(filename, 0, 0)
        If hf = 0 Then
            Return False
        End If

        Dim ck As New MMCKINFO, ck2 As MMCKINFO
        ' With MMIO_FINDRIFF the descent below searches for a RIFF chunk whose form type matches
        ' this fccType.
        ck.fccType = mmioStringToFOURCC("WAVE", 0)

        ' A nonzero result is an error code, meaning no WAVE form was found.
        If mmioDescend(hf, ck, 0, MMIO_FINDRIFF) Then
            mmioClose(hf, 0)
            Return False
        End If

        If ck.ckSize = 0 Then
            mmioAscend(hf, ck, 0)
            mmioClose(hf, 0)
            Return False
        End If

        ' Passing ck as the parent limits the search to chunks inside the WAVE form. Each ascend
        ' moves past the chunk just read so the next descend finds its sibling, and the loop ends
        ' on the first nonzero result.
        Do While mmioDescend(hf, ck2, ck, 0) = MMSYSERREnum.MMSYSERR_NOERROR
            Dim rcc As New RiffChunk
            With rcc
                .Name = ReadFourCC(ck2.ckID)
                .Type = ReadFourCC(ck2.fccType)
                .Length = ck2.ckSize
                ' dwDataOffset is the file offset of the chunk data, just after its 8-byte header;
                ' the second pass relies on this to find the chunk again.
                .StartOfData = ck2.dwDataOffset
            End With
            _RiffChunks.Add(rcc)
            mmioAscend(hf, ck2, 0)
        Loop

        If _RiffChunks.Count = 0 Then
            mmioAscend(hf, ck, 0)
            mmioClose(hf, 0)
            Return False
        End If

        ' Chunk names are compared upper-cased, so "cart" or "Bext" are handled the same as the
        ' upper-case forms.
        For Each Chunk As RiffChunk In _RiffChunks
            With Chunk
                Select Case .Name.ToUpper
                    Case "CART"
                        Dim ckAny As MMCKINFO
                        ' Moving back 8 bytes lands on the chunk ID, so the descend below re-reads
                        ' this chunk's header and fills ckAny with its size.
                        mmioSeek(hf, .StartOfData - 8, SEEK_SET)
                        If mmioDescend(hf, ckAny, ck, 0) = 0 Then
                            Dim Cart As New CARTCHUNK
                            Cart.Initialize()
                            ' The fixed structure is read first, and whatever the chunk holds
                            ' beyond Marshal.SizeOf(Cart) is treated as free text.
                            mmioRead(hf, Cart, Runtime.InteropServices.Marshal.SizeOf(Cart))
                            Dim tag As New RiffChunkTag
                            With tag
                                .ParentTag = Chunk.Name
                                .TagName = "CART"
                                .FriendlyName = "Cart"
                                ' Example: a ckSize of 2100 against a structure size of 2048
                                ' leaves 52 bytes of text, cut further if fewer bytes remain in
                                ' the file. When the result is 0 the tag's Data stays an empty
                                ' string.
                                Dim size As Integer = BoundedSize(hf, CLng(ckAny.ckSize) - Runtime.InteropServices.Marshal.SizeOf(Cart), fileLength)
                                If size > 0 Then
                                    Dim buffer As String = Space(size)
                                    mmioReadString(hf, buffer, size)
                                    ' NUL padding is stripped before trimming so padded text
                                    ' collapses to its visible characters.
                                    buffer = buffer.Replace(Chr(0), "")
                                    .Data = buffer.Trim
                                End If
                                ' Setting CartChunk also sets HasCartChunk.
                                CartChunk = Cart
                                CartChunkTagText = .Data
                            End With
                            _RiffChunkTags.Add(tag)
                            mmioAscend(hf, ckAny, 0)
                        End If
                    Case "BEXT"
                        Dim ckAny As MMCKINFO
                        mmioSeek(hf, .StartOfData - 8, SEEK_SET)
                        If mmioDescend(hf, ckAny, ck, 0) = 0 Then
                            Dim Bext As New BEXTCHUNK
                            mmioRead(hf, Bext, Runtime.InteropServices.Marshal.SizeOf(Bext))
                            Dim tag As New RiffChunkTag
                            With tag
                                .ParentTag = Chunk.Name
                                .TagName = "BEXT"
                                .FriendlyName = "Bext"
                                ' Bytes after the fixed BEXT structure are kept as coding-history
                                ' text, sized and cleaned the same way as the CART text.
                                Dim size As Integer = BoundedSize(hf, CLng(ckAny.ckSize) - Runtime.InteropServices.Marshal.SizeOf(Bext), fileLength)
                                If size > 0 Then
                                    Dim buffer As String = Space(size)
                                    mmioReadString(hf, buffer, size)
                                    buffer = buffer.Replace(Chr(0), "")
                                    .Data = buffer.Trim
                                End If
                                BextChunk = Bext
                                BextChunkCodingHistory = .Data
                            End With
                            _RiffChunkTags.Add(tag)
                            mmioAscend(hf, ckAny, 0)
                        End If
                    Case "SCOT"
                        Dim ckAny As MMCKINFO
                        mmioSeek(hf, .StartOfData - 8, SEEK_SET)
                        If mmioDescend(hf, ckAny, ck, 0) = 0 Then
                            Dim Scot As New ScotRIFFChunk
                            Scot.Initialize()
                            ' Only the fixed structure is read. The tag carries no Data, and the
                            ' ScotChunk setter raises HasScotChunk only when the value changes.
                            mmioRead(hf, Scot, Runtime.InteropServices.Marshal.SizeOf(Scot))
                            Dim tag As New RiffChunkTag
                            With tag
                                .ParentTag = Chunk.Name
                                .TagName = "SCOT"
                                .FriendlyName = "Scott Studios"
                                ScotChunk = Scot
                            End With
                            _RiffChunkTags.Add(tag)
                            mmioAscend(hf, ckAny, 0)
                        End If
                    Case "DISP"
                        Dim ckTitle As MMCKINFO
                        mmioSeek(hf, .StartOfData - 8, SEEK_SET)
                        If mmioDescend(hf, ckTitle, ck, 0) = 0 Then
                            ' The scan stops at the chunk's declared end or at the end of file,
                            ' whichever comes first.
                            Dim chunkEnd As Long = Math.Min(CLng(.StartOfData) + .Length, fileLength)
                            While mmioSeek(hf, 0, SEEK_CUR) < chunkEnd
                                Dim position As Long = mmioSeek(hf, 0, SEEK_CUR)
                                Dim cf As Integer
                                mmioReadInteger32(hf, cf, 4)
                                ' Only a leading value of 1 produces a title tag. Any other
                                ' value adds nothing and ends the scan.
                                If cf = 1 Then
                                    Dim tag As New RiffChunkTag
                                    With tag
                                        .ParentTag = Chunk.Name
                                        .TagName = "INAM"
                                        .FriendlyName = "Title"
                                        ' The text length is the chunk size minus the 4-byte
                                        ' leading value; a 24-byte chunk gives up to 20 bytes of
                                        ' title. NULs are removed but the text is not trimmed.
                                        Dim size As Integer = BoundedSize(hf, CLng(ckTitle.ckSize) - 4, fileLength)
                                        Dim buffer As String = Space(size)
                                        If size > 0 Then mmioReadString(hf, buffer, size)
                                        buffer = buffer.Replace(Chr(0), "")
                                        .Data = buffer
                                    End With
                                    _RiffChunkTags.Add(tag)
                                Else
                                    Exit While
                                End If
                                ' Stops if a pass did not move the file position forward, so a
                                ' zero-length read cannot keep the loop running.
                                If mmioSeek(hf, 0, SEEK_CUR) <= position Then Exit While
                            End While
                            mmioAscend(hf, ckTitle, 0)
                        End If
                    Case "LIST"
                        ' The seek happens before the type check, so a LIST of any other type only
                        ' repositions the file.
                        mmioSeek(hf, .StartOfData - 8, SEEK_SET)
                        ' Type holds the form type recorded by the first pass, and this comparison
                        ' is case-sensitive.
                        If .Type = "INFO" Then
                            Dim ckList As MMCKINFO
                            If mmioDescend(hf, ckList, ck, 0) = 0 Then
                                Dim chunkEnd As Long = Math.Min(CLng(.StartOfData) + .Length, fileLength)
                                While mmioSeek(hf, 0, SEEK_CUR) < chunkEnd
                                    Dim position As Long = mmioSeek(hf, 0, SEEK_CUR)
                                    Dim ckChunk As MMCKINFO
                                    ' Each subchunk of the INFO list becomes one tag named by its
                                    ' four-character ID; the first failed descend ends the scan.
                                    If mmioDescend(hf, ckChunk, ckList, 0) = 0 Then
                                        Dim tag As New RiffChunkTag
                                        With tag
                                            .ParentTag = Chunk.Name
                                            .TagName = ReadFourCC(ckChunk.ckID)
                                            ' Keeps the raw ID as the label when the lookup below
                                            ' finds no match.
                                            .FriendlyName = .TagName
                                            Dim size As Integer = BoundedSize(hf, CLng(ckChunk.ckSize), fileLength)
                                            Dim buffer As String = Space(size)
                                            If size > 0 Then mmioReadString(hf, buffer, size)
                                            ' Only NULs are stripped; surrounding spaces are kept.
                                            .Data = buffer.Replace(Chr(0), "")
                                            For cnt As Integer = 0 To UBound(INFOTagName)
                                                If INFOTagName(cnt) = .TagName Then
                                                    .FriendlyName = INFOTagFriendlyName(cnt)
                                                    Exit For
                                                End If
                                            Next
                                        End With
                                        _RiffChunkTags.Add(tag)
                                        ' Ascending moves past this subchunk, including any pad
                                        ' byte, so the next descend starts at the following one.
                                        mmioAscend(hf, ckChunk, 0)
                                    Else
                                        Exit While
                                    End If
                                    If mmioSeek(hf, 0, SEEK_CUR) <= position Then Exit While
                                End While
                                mmioAscend(hf, ckList, 0)
                            End If
                        End If
                    ' ID3 chunks are listed in RiffChunks but produce no tags, and neither do
                    ' chunks with any other unhandled name.
                    Case "ID3 "
                    Case Else
                End Select
            End With
        Next

        ' Leaves the WAVE form and releases the handle on the success path.
        mmioAscend(hf, ck, 0)
        mmioClose(hf, 0)

        Return True

    End Function

    ''' <summary>
    ''' Clamps a requested read length to the bytes between the current position and the end of
    ''' file. Example: size 500 at position 800 of a 1000-byte file returns 200. Zero or negative
    ''' sizes, or a position at or past the end, return 0.
    ''' </summary>
    Private Function BoundedSize(ByVal hf As Integer, ByVal size As Long, ByVal fileLength As Long) As Integer
        If size <= 0 Then Return 0
        Dim remaining As Long = fileLength - mmioSeek(hf, 0, SEEK_CUR)
        If remaining <= 0 Then Return 0
        Return CInt(Math.Min(size, remaining))
    End Function

    ''' <summary>
    ''' Turns a FOURCC code back into its four characters by taking its bytes in the machine's byte
    ''' order and decoding them as ASCII, so on little-endian hardware the characters come out in
    ''' file order. Bytes above 127 decode as question marks.
    ''' </summary>
    Private Function ReadFourCC(ByRef id As Integer) As String
        Dim chars() As Byte = BitConverter.GetBytes(id)
        Return Encoding.ASCII.GetString(chars)
    End Function

    ''' <summary>
    ''' Returns 0 for a zero handle or a failed read. Otherwise the four bytes are combined
    ''' big-endian with 7 bits per byte, so bytes 0,0,1,0 give 128 and 0,0,0,127 give 127.
    ''' </summary>
    Private Function ReadDWordRevProtected(ByRef hFile As Integer) As Integer
        If hFile = 0 Then Return 0
        Dim buffer(3) As Byte
        Dim dwRead As Int64 = mmioRead(hFile, buffer, 4)
        If dwRead > 0 Then
            Return CInt((buffer(0) * 2 ^ 21) + (buffer(1) * 2 ^ 14) + (buffer(2) * 2 ^ 7) + buffer(3))
        Else
            Return 0
        End If
    End Function

#Region "RiffChunkClass"
    ''' <summary>
    ''' One top-level chunk: Name is its ID, Type its form type (meaningful for LIST), Length the
    ''' declared data size and StartOfData the offset of the data after the header.
    ''' </summary>
    Public Class RiffChunk
        Public Sub New()
            Name = ""
            Type = ""
        End Sub

        Public Property Name As String
        Public Property Type As String
        Public Property StartOfData As Integer
        Public Property Length As Integer
    End Class
#End Region

#Region "RiffChunkTagClass"
    ''' <summary>
    ''' ParentTag is the enclosing chunk's ID, TagName the subchunk ID or fixed name, FriendlyName a
    ''' readable label and Data the extracted text, empty when none was read.
    ''' </summary>
    Public Class RiffChunkTag
        Public Sub New()
            ParentTag = ""
            TagName = ""
            FriendlyName = ""
            Data = ""
        End Sub
        Public Property ParentTag As String
        Public Property TagName As String
        Public Property FriendlyName As String
        Public Property Data As String
    End Class
#End Region

End Class
