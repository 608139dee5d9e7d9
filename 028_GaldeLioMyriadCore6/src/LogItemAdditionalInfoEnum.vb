''' <summary>
''' Flag set that chooses which extra details to load with a log item. Members combine with Or and
''' are tested bit by bit. The first block uses single bits, and Full sets all sixteen low bits. The
''' later block puts new members on bits left free and adds aliases that share an earlier value.
''' </summary>
<Flags>
Public Enum LogItemAdditionalInfoEnum
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0001
    MediaItem = &H2&            '0000 0000 0000 0000    0000 0000 0000 0010
    HasNotes = &H4&             '0000 0000 0000 0000    0000 0000 0000 0100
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

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    AdditionalInfoEnumFix = 1
    ''' <summary>
    ''' All, AllInformation and Full all equal 65535. They cover every member from 1 to 32768 but
    ''' none from LiveDataSet (131072) upward.
    ''' </summary>
    All = Full
    AllInformation = Full
    AlwaysShowNotes = 16
    Artist = 32
    BroadcastLogItemAddons = 64
    CartNumber = 128
    Categories = 512
    Client = 1024
    [End] = 2048
    ExternalSchedulerData = 4096
    ExtraTimings = 8192
    ''' <summary>
    ''' This alias, like NoteReferences, has the same bit as HasNotes (4), so setting either one
    ''' sets both.
    ''' </summary>
    FirstNoteReference = HasNotes
    Information = 32768
    ItemNotes = FullNotes
    LiveDataSet = 131072
    MediaAndScheduled = 262144
    MediaExternalReference = 524288
    MediaFilenames = 1048576
    MediaLibrary = 2097152
    MediaSong = 4194304
    Minimum = 8388608
    NoteReferences = HasNotes
    Notes = FullNotes
    QaeMedItemLoadInfo = 67108864
    SegueInfo = 134217728
    SequenceTypeName = 268435456
    SerialNumberInformation = 536870912
    Title = 1073741824

End Enum
