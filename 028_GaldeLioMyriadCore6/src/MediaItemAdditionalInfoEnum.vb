''' <summary>
''' Flags enum. Requests combine with Or, e.g. HasNotes Or FullNotes = 12.
''' </summary>
<Flags>
Public Enum MediaItemAdditionalInfoEnum
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0001
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0010
    HasNotes = &H4&             '0000 0000 0000 0000    0000 0000 0000 0100 
    FullNotes = &H8&            '0000 0000 0000 0000    0000 0000 0000 1000

    ''' <summary>
    ''' FirstImage and AllImages are independent bits, so either or both can be set.
    ''' </summary>
    FirstImage = &H10&          '0000 0000 0000 0000    0000 0000 0001 0000 
    AllImages = &H20&           '0000 0000 0000 0000    0000 0000 0010 0000
    Copyright = &H40&           '0000 0000 0000 0000    0000 0000 0100 0000

    CustomFields = &H80&        '0000 0000 0000 0000    0000 0000 1000 0000
    FullAttributes = &H100&     '0000 0000 0000 0000    0000 0001 0000 0000
    FirstReleaseYear = &H200&   '0000 0000 0000 0000    0000 0010 0000 0000

    Album = &H400&              '0000 0000 0000 0000    0000 0100 0000 0000
    AllDates = &H800&           '0000 0000 0000 0000    0000 1000 0000 0000
    ItemScheduling = &H1000&    '0000 0000 0000 0000    0001 0000 0000 0000
    PerStationAllAttributes = &H2000&    '0000 0000 0000 0000    0010 0000 0000 0000
    FirstCategory = &H4000&     '0000 0000 0000 0000    0100 0000 0000 0000
    ExtraFields = &H2000&       '0000 0000 0000 0000    0010 0000 0000 0000

    ''' <summary>
    ''' MediaFormat is bit 15, 32768.
    ''' </summary>
    MediaFormat = &H8000&       '0000 0000 0000 0000 1000 0000 0000 0000

    ''' <summary>
    ''' Full (&amp;HFFFF = 65535) covers bits 0 to 15, including the unused bits 0 and 1 and
    ''' MediaFormat.
    ''' </summary>
    Full = &HFFFF&              '0000 0000 0000 0000 1111 1111 1111 1111

End Enum

''' <summary>
''' A separate flag set. Its bit 0 is not interchangeable with any bit of
''' MediaItemAdditionalInfoEnum.
''' </summary>
<Flags>
Public Enum MediaItemExtraInfoEnum
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    MostRecentPlay = &H1&

End Enum
