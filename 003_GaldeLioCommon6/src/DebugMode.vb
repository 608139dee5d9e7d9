''' <summary>
''' Enumeration of the modes of debugging
''' </summary>
Public Enum DebugMode
    ''' <summary>
    ''' No debug output
    ''' </summary>
    Off = 0

    ''' <summary>
    ''' Normal debugging output
    ''' </summary>
    Normal = 5

    ''' <summary>
    ''' Maximum debugging output
    ''' </summary>
    Maximum = 10

    ''' <summary>
    ''' Special global disable for ad-hoc, not normally used - should Be filtered out.
    ''' </summary>
    AdHocDisable = 1000
End Enum
