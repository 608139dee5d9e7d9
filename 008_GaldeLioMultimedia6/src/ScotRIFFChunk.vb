' Mirrors a fixed-size binary record field for field so it can be marshalled to and from unmanaged
' memory, with text held in fixed-length character arrays and numbers in plain fields. The string
' properties read these arrays up to the first null character and write them back truncated and
' null-padded to the array's fixed length. The time and date properties turn raw seconds,
' hundredths, six-character date text and hour characters into TimeSpan and DateTime values,
' returning DateTime.MinValue or Nothing when parsing fails. The arrays must exist before any
' string setter runs, either from Initialize or from marshalling a filled record.
Imports System.Runtime.InteropServices

' Summary:
'     Identifies a structure to specify a chunk of RIFF data.
<StructLayout(LayoutKind.Sequential, Pack:=1)>
Public Structure ScotRIFFChunk
    ''' <summary>
    ''' With Pack:=1 each field follows the previous one with no padding, so inserting, removing,
    ''' reordering or resizing any field shifts the offset of every later field and breaks the match
    ''' with the stored record.
    ''' </summary>
    Public alter As Char
    Public attrib As Char
    Public artnum As Short
    ''' <summary>
    ''' SizeConst sets how many elements the marshaller copies for this array. Each value must equal
    ''' the length Initialize allocates: 43 here matches New Char(42), whose indices run from 0 to
    ''' 42.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=43)>
    Private _name() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
    Private _copy() As Char
    Public padd As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
    Private _asclen() As Char
    Public startseconds As Short
    Public starthundredths As Short
    Public endseconds As Short
    Public endhundreths As Short
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
    Private _sdate() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
    Private _kdate() As Char
    Public startHR As Char
    Public killHR As Char
    Public digital As Char
    Public samplerate As Short
    Public stereo As Char
    Public compress As Char
    Public eomstrt As Integer
    Public eomlen As Short
    Public attrib2 As UInteger
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
    Private _future1() As Char
    Public catfontcolor As UInteger
    Public catcolor As UInteger
    Public segeompos As Integer
    Public VTstartsecs As Short
    Public VTstarthunds As Short
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
    Private _priorcat() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
    Private _priorcopy() As Char
    Public priorpadd As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
    Private _postcat() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
    Private _postcopy() As Char
    Public postpadd As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=21)>
    Private _hrcanplay() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=108)>
    Private _future2() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)>
    Private _artist() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)>
    Private _trivia() As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
    Private _intro() As Char
    ''' <summary>
    ''' Bracketed because End is a Visual Basic keyword; the field itself is an ordinary single
    ''' character.
    ''' </summary>
    Public [End] As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
    Private _year() As Char
    Public obsolete2 As Char
    Public recHR As Char
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
    Private _rdate() As Char
    Public mpegbitrate As Short
    Public pitch As UShort
    Public playlevel As UShort
    Public lenvalid As Char
    Public filelength As UInteger
    Public newplaylev As UShort
    Public chopsize As UInteger
    Public vteomovr As UInteger
    Public desiredlen As UInteger
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
    Public Triggers() As UInteger
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=33)>
    Private _fillout() As Char

    ''' <summary>
    ''' Allocates every array at the size its SizeConst declares. In a new structure all arrays are
    ''' Nothing, so this or marshalling must come first, because each string setter reads the
    ''' current array's Count to decide how many characters to write.
    ''' </summary>
    Public Sub Initialize()
        _name = New Char(42) {}
        _copy = New Char(3) {}
        _asclen = New Char(4) {}
        _sdate = New Char(5) {}
        _kdate = New Char(5) {}
        _future1 = New Char(11) {}
        _priorcat = New Char(2) {}
        _priorcopy = New Char(3) {}
        _postcat = New Char(2) {}
        _postcopy = New Char(3) {}
        _hrcanplay = New Char(20) {}
        _future2 = New Char(107) {}
        _artist = New Char(33) {}
        _trivia = New Char(33) {}
        _intro = New Char(1) {}
        _year = New Char(3) {}
        _rdate = New Char(5) {}
        Triggers = New UInteger(3) {}
        _fillout = New Char(32) {}
    End Sub

    Private Function GetStringFromNullTerminatedCharArray(ByVal sourceChars() As Char) As String
        Try
            ' The whole fixed array is converted, including trailing nulls, then cut at the first
            ' null. For example, characters A, B, null, C give "AB", while an array with no null
            ' comes back in full.
            Dim fieldString As String = New String(sourceChars)
            Dim thisTermPosition As Integer = fieldString.IndexOf(vbNullChar, 0)
            If thisTermPosition >= 0 Then
                Return fieldString.Substring(0, thisTermPosition)
            Else
                Return fieldString
            End If
        Catch ex As Exception
            ' Any failure while building the string yields an empty string instead of an
            ' exception, so the getters never throw.
            Return ""
        End Try
    End Function

    Public Property Name() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_name)
        End Get
        Set(ByVal value As String)
            ' The existing array length fixes the written length: value is cut to at most Count
            ' characters, then padded with nulls up to Count. A 5-character name becomes those 5
            ' characters plus 38 nulls. A name of 43 or more characters fills the array with no
            ' terminator, which the getter still reads back in full.
            Dim Count As Short = _name.Count
            _name = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property Artist() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_artist)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _artist.Count
            ' Same truncate-and-pad rule as Name, here against the 34-character artist array.
            _artist = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property Trivia() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_trivia)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _trivia.Count
            _trivia = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property Copy() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_copy)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _copy.Count
            _copy = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property AscLen() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_asclen)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _asclen.Count
            _asclen = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property SDateAsString() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_sdate)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _sdate.Count
            ' Text written here should be six characters in the layout the SDate getter parses, or
            ' that getter will return DateTime.MinValue.
            _sdate = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property KDateAsString() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_kdate)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _kdate.Count
            _kdate = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property PriorCat() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_priorcat)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _priorcat.Count
            _priorcat = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property PriorCopy() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_priorcopy)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _priorcopy.Count
            _priorcopy = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property PostCat() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_postcat)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _postcat.Count
            _postcat = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property PostCopy() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_postcopy)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _postcopy.Count
            _postcopy = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property HrCanPlay() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_hrcanplay)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _hrcanplay.Count
            _hrcanplay = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property Intro() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_intro)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _intro.Count
            _intro = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property YearAsString() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_year)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _year.Count
            _year = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public Property RDateAsString() As String
        Get
            Return GetStringFromNullTerminatedCharArray(_rdate)
        End Get
        Set(ByVal value As String)
            Dim Count As Short = _rdate.Count
            _rdate = Left(value, Count).PadRight(Count, Chr(0)).ToCharArray
        End Set
    End Property
    Public ReadOnly Property StartTime As TimeSpan
        Get
            ' TimeSpan takes milliseconds as its last argument, so hundredths are multiplied by
            ' 10; startseconds 12 with starthundredths 34 gives 12.34 seconds.
            Return New TimeSpan(0, 0, 0, startseconds, starthundredths * 10)
        End Get
    End Property
    Public ReadOnly Property EndTime As TimeSpan
        Get
            ' Built the same way as StartTime, but from the end fields.
            Return New TimeSpan(0, 0, 0, endseconds, endhundreths * 10)
        End Get
    End Property
    Public ReadOnly Property RDate As DateTime
        Get
            Try
                ' The text must be exactly two-digit month, day and year. If the value is shorter
                ' after nulls are trimmed, or is not numeric, ParseExact throws and the Catch
                ' returns DateTime.MinValue. The invariant culture keeps the result independent of
                ' the machine's culture settings.
                Dim dDateTime As DateTime = DateTime.ParseExact(RDateAsString, "MMddyy",
                                             System.Globalization.CultureInfo.InvariantCulture)
                Return dDateTime
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Get
    End Property
    Public ReadOnly Property SDate As DateTime
        Get
            Try
                Dim dDateTime As DateTime = DateTime.ParseExact(SDateAsString, "MMddyy",
                                             System.Globalization.CultureInfo.InvariantCulture)
                ' A start-hour character above 128 encodes an hour offset added to midnight of the
                ' parsed day; for example, a code of 137 adds 9 hours. Codes of 128 or below leave
                ' the time at midnight.
                If startHR > "" AndAlso Asc(startHR) > 128 Then
                    dDateTime = dDateTime.AddHours(Asc(startHR) - 128)
                End If
                Return dDateTime
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Get
    End Property
    Public ReadOnly Property KDate As DateTime
        Get
            Try
                Dim dDateTime As DateTime = DateTime.ParseExact(KDateAsString, "MMddyy",
                                             System.Globalization.CultureInfo.InvariantCulture)
                ' The kill time marks the last moment of validity. A code above 128 adds that many
                ' hours and then steps back one second, so 145 gives 16:59:59. Exactly 128 gives
                ' 23:59:59 of the same day, and lower codes keep midnight.
                If killHR > "" Then
                    If Asc(killHR) > 128 Then
                        dDateTime = dDateTime.AddHours(Asc(killHR) - 128).AddSeconds(-1)
                    ElseIf Asc(killHR) = 128 Then
                        dDateTime = dDateTime.AddDays(1).AddSeconds(-1)
                    End If
                End If
                Return dDateTime
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Get
    End Property
    Public ReadOnly Property Year As Short?
        Get
            Try
                ' Empty, non-numeric or out-of-Short text makes Convert.ToInt16 throw, and the
                ' Catch returns Nothing. A parsed number is kept only if IsInRange accepts it
                ' against 1000 and 9999.
                Dim iYear As Short = Convert.ToInt16(YearAsString)
                If IsInRange(iYear, 1000, 9999) Then
                    Return iYear
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
End Structure
