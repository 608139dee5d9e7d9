''' <summary>
''' Flags enum. Requests combine with Or, e.g. MediaItem Or HasNotes = 6.
''' </summary>
<Flags>
Public Enum LogItemAdditionalInfoEnum
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0001
    MediaItem = &H2&            '0000 0000 0000 0000    0000 0000 0000 0010
    ''' <summary>
    ''' HasNotes and FullNotes are separate bits, so either or both can be requested.
    ''' </summary>
    HasNotes = &H4&             '0000 0000 0000 0000    0000 0000 0000 0100
    ''' <summary>
    ''' Full (&amp;HFFFF = 65535) sets all sixteen low bits, including unused ones, so any flag
    ''' added in that range is part of Full automatically.
    ''' </summary>
    FullNotes = &H8&            '0000 0000 0000 0000    0000 0000 0000 1000

    '[Unused]                   '0000 0000 0000 0000    0000 0000 0001 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0010 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0100 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 1000 0000
    MediaScheduling = &H100&    '0000 0000 0000 0000    0000 0001 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0001 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0010 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0100 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    1000 0000 0000 0000


    Full = &HFFFF               '1111 1111 1111 1111


End Enum
