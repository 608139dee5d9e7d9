''' <summary>
''' Flags enum. Normal is 0, the absence of every flag, so test Deleted (bit 15, 32768) with And
''' or HasFlag rather than by equality.
''' </summary>
<Flags>
Public Enum ItemStatusFlags
    ''' <summary>
    ''' The bit patterns marked [Unused] are free for new flags. Keep each new flag to a single
    ''' bit.
    ''' </summary>
    Normal = 0                  '0000 0000 0000 0000    0000 0000 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0100 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0010 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0001 0000 0000 0000
    Deleted = &H8000&           '0000 0000 0000 0000    1000 0000 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0100 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0010 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0001 0000 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 1000 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0100 0000   
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0010 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0001 0000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 1000
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0100
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0010
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0001

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    Active = 1
    Inactive = 2

End Enum
