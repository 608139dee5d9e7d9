' Holds one cut record as raw text, with one string property per field and no checks when a value
' is assigned. Read-only properties turn selected fields into typed values each time they are
' read, so a changed field shows up at once. Seconds-style fields all go through
' EncoParsers.ParseSeconds. Date and time pairs are joined into one DateTime, and the transition
' code becomes an enum. Callers can also store a resolved group object and a media type on the
' record, which nothing here derives from the fields.
Imports GaldeLio.MyriadCore6

Public Class EncoCut
    ' Map EnCo CUT fields
    Public Property GROUP As String
    Public Property CUT As String
    Public Property LENGTH As String
    Public Property TITLE As String
    Public Property OUTCUE As String
    Public Property AGENCY As String
    Public Property RECORDDATE As String
    Public Property KILLDATE As String
    Public Property STARTTIME As String
    Public Property ENDTIME As String
    Public Property SECTIME As String
    Public Property TERTIME As String
    Public Property FORMAT As String
    Public Property RATE As String
    Public Property TOT_LENGTH As String
    Public Property FADEIN As String
    Public Property FADEOUT As String
    Public Property MODE As String
    Public Property LOCATION As String
    Public Property USERDEF As String
    Public Property STARTTALK As String
    Public Property ENDTALK As String
    Public Property SWITCHER As String
    Public Property SEGUELEN As String
    Public Property SEGUESTART As String
    Public Property SCRIPT As String
    Public Property FILLCUT As String
    Public Property STARTDATE As String
    Public Property NOPLAYS As String
    Public Property LASTPLDATE As String
    Public Property LASTPLTIME As String
    Public Property ACTIVETIME As String
    Public Property KILLTIME As String
    Public Property LEVEL As String
    Public Property PLAYTIME As String
    Public Property PITCH As String
    Public Property HOOKSTART As String
    Public Property HOOKEND As String
    Public Property EXT As String
    Public Property GUID As String
    Public Property BILLBOARD As String
    Public Property ARTIST As String
    Public Property ALTCUT As String
    Public Property GENRE As String
    Public Property ALBUM As String
    Public Property PRODUCER As String
    Public Property PRODDATE As String
    Public Property STARTDCL As String
    Public Property STOPDCL As String
    Public Property [LOOP] As String
    Public Property DEFTRANS As String
    Public Property DOW As String
    Public Property URL As String
    Public Property FILECHECK As String
    Public Property COMPOSER As String
    Public Property FILMTITLE As String
    Public Property SUBGROUP As String
    Public Property RECORDTIME As String
    Public Property ACTOR As String
    Public Property ACTRESS As String
    Public Property DIRECTOR As String
    Public Property LYRICIST As String
    Public Property ALBUMID As String
    Public Property SONGID As String
    Public Property TEMPO As String
    Public Property GENDER As String
    Public Property HOD As String
    Public Property SCHEDAUX As String
    Public Property REGION As String
    Public Property PICTURE As String
    Public Property USER01 As String
    Public Property USER02 As String
    Public Property USER03 As String
    Public Property USER04 As String
    Public Property USER05 As String
    Public Property USER06 As String
    Public Property USER07 As String
    Public Property USER08 As String
    Public Property USER09 As String
    Public Property USER10 As String
    Public Property SOURCE As String
    Public Property ENTSTAMP As String
    Public Property GROUP2 As String
    Public Property GROUP3 As String
    Public Property GROUP4 As String
    Public Property ENTSTAMP2 As String
    Public Property ENTSTAMP3 As String
    Public Property ENTSTAMP4 As String

    ' Convenience parsed values
    Private Function Sec(val As String) As TimeSpan?
        Return EncoParsers.ParseSeconds(val)
    End Function
    ''' <summary>
    ''' Nothing is cached here, so each read parses STARTTIME again.
    ''' </summary>
    Public ReadOnly Property StartTimeValue As TimeSpan?
        Get
            Return Sec(STARTTIME)
        End Get
    End Property
    Public ReadOnly Property EndTimeValue As TimeSpan?
        Get
            Return Sec(ENDTIME)
        End Get
    End Property
    Public ReadOnly Property LastPlTimeValue As TimeSpan?
        Get
            Return Sec(LASTPLTIME)
        End Get
    End Property
    Public ReadOnly Property ActiveTimeValue As TimeSpan?
        Get
            Return Sec(ACTIVETIME)
        End Get
    End Property
    Public ReadOnly Property PlayTimeValue As TimeSpan?
        Get
            Return Sec(PLAYTIME)
        End Get
    End Property

    ''' <summary>
    ''' The date and time are parsed separately. A valid time like 14:05:30 is added to midnight of
    ''' the parsed day, and the result has DateTimeKind.Unspecified, since no style flags are given.
    ''' </summary>
    Public ReadOnly Property RecordDateTimeLocal As DateTime?
        Get
            Dim d As DateTime
            ' In VB, comparing Nothing to a string treats it as empty, so both a null and an empty
            ' RECORDDATE fail this test. The date must match MM/dd/yy exactly, with two-digit
            ' month, day and year.
            If RECORDDATE > "" AndAlso DateTime.TryParseExact(RECORDDATE, "MM/dd/yy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                If RECORDTIME > "" Then
                    Dim ts As TimeSpan = TimeSpan.Zero
                    ' The time must be exactly two digits each for hours, minutes and seconds. If
                    ' it fails to parse, it is ignored, and the date is still returned at midnight
                    ' instead of failing.
                    If TimeSpan.TryParseExact(RECORDTIME, "hh\:mm\:ss", Globalization.CultureInfo.InvariantCulture, Globalization.TimeSpanStyles.None, ts) Then
                        d = d.Add(ts)
                    End If
                End If
                Return d
            Else
                ' The result is Nothing when the date is blank or unparseable, even if the time
                ' alone is valid.
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same logic as RecordDateTimeLocal, applied to KILLDATE and KILLTIME, and fails the
    ''' same way.
    ''' </summary>
    Public ReadOnly Property KillDateTimeLocal As DateTime?
        Get
            Dim d As DateTime
            If KILLDATE > "" AndAlso DateTime.TryParseExact(KILLDATE, "MM/dd/yy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                If KILLTIME > "" Then
                    Dim ts As TimeSpan = TimeSpan.Zero
                    If TimeSpan.TryParseExact(KILLTIME, "hh\:mm\:ss", Globalization.CultureInfo.InvariantCulture, Globalization.TimeSpanStyles.None, ts) Then
                        d = d.Add(ts)
                    End If
                End If
                Return d
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property StartTalkValue As TimeSpan?
        Get
            Return Sec(STARTTALK)
        End Get
    End Property
    Public ReadOnly Property SegueStartValue As TimeSpan?
        Get
            Return Sec(SEGUESTART)
        End Get
    End Property
    Public ReadOnly Property HookStartValue As TimeSpan?
        Get
            Return Sec(HOOKSTART)
        End Get
    End Property
    Public ReadOnly Property StartDclValue As TimeSpan?
        Get
            Return Sec(STARTDCL)
        End Get
    End Property
    Public ReadOnly Property HookEndValue As TimeSpan?
        Get
            Return Sec(HOOKEND)
        End Get
    End Property
    Public ReadOnly Property SegueLengthValue As TimeSpan?
        Get
            Return Sec(SEGUELEN)
        End Get
    End Property
    ' DEFTRANS dominant mapping
    Public Enum EncoTransition
        None
        Auto
        Segue
        Fade
        Overlap
        Bed
        Trigger
        Unknown
    End Enum
    Public ReadOnly Property DefaultTransition As EncoTransition
        Get
            ' Nothing becomes empty text, then it is trimmed and upper-cased, so " s " maps to
            ' Segue. Blank or whitespace-only maps to None. Any other value, including
            ' multi-letter codes like "SF", maps to Unknown, which lets callers tell an absent
            ' code from an unrecognised one.
            Select Case (If(DEFTRANS, "")).Trim().ToUpperInvariant()
                Case "A" : Return EncoTransition.Auto
                Case "S" : Return EncoTransition.Segue
                Case "F" : Return EncoTransition.Fade
                Case "O" : Return EncoTransition.Overlap
                Case "B" : Return EncoTransition.Bed
                Case "T" : Return EncoTransition.Trigger
                Case "N", "" : Return EncoTransition.None
                Case Else : Return EncoTransition.Unknown
            End Select
        End Get
    End Property

    ' Helper
    Public Function GetFirstGroup() As String
        If Not String.IsNullOrWhiteSpace(GROUP) Then Return GROUP
        If Not String.IsNullOrWhiteSpace(GROUP2) Then Return GROUP2
        If Not String.IsNullOrWhiteSpace(GROUP3) Then Return GROUP3
        If Not String.IsNullOrWhiteSpace(GROUP4) Then Return GROUP4
        Return Nothing
    End Function
    ' Added to avoid duplicate folder resolution
    Private _ResolvedFirstGroup As EncoGroup
    ''' <summary>
    ''' Filled in by callers rather than computed from the group fields, so it can get out of step
    ''' if GROUP is later changed.
    ''' </summary>
    Public Property ResolvedFirstGroup As EncoGroup
        Get
            Return _ResolvedFirstGroup
        End Get
        Set(value As EncoGroup)
            ' A new value is stored only when the field is empty or EncoGroup's Equals says the
            ' two differ. An equal but separate instance therefore leaves the first stored object
            ' in place.
            If _ResolvedFirstGroup Is Nothing OrElse Not _ResolvedFirstGroup.Equals(value) Then
                _ResolvedFirstGroup = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing and is never set from the record's fields here; only outside code assigns
    ''' it.
    ''' </summary>
    Public Property MediaItemType As MediaItemTypes?
End Class
