''' <summary>
''' Friend, so these constants are visible only inside this assembly. Public enum members still
''' take their values from them, so a change here renumbers QueueEnum, TopicEnum and
''' DatabasePlayoutModeEnum members.
''' </summary>
Friend Module PrivateConstants

    Friend Const EXTERNALBASE As Integer = 256
    Friend Const STREAMBASE As Integer = 4096

    ''' <summary>
    ''' 5376 = 84 × 64, meeting the divisible-by-64 rule in the note.
    ''' </summary>
    Friend Const DEVICEBASE As Integer = 5376
    '    electronic device: such as Telephone Handsets or Built-in microphone
    '    Devices must have bases that are divisible by 64
    '    Combos: Existing: 320 + 5376 + 8192 = 13888
    '    Existing: 384 + 5376 + 8192 = 13952


    'Born from folders within musiclibrary/mediafiles
    Friend Const MEDIALISTBASE As Integer = 8192

    '----------------------------------------------------------------
    Friend Const SPLITGROUPBASE As Integer = 8448 'MULTIPURPOSE TEMPORARY

End Module
