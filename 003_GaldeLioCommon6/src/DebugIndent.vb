''' <summary>
''' Enumeration of the debug indent operations
''' </summary>
Public Enum DebugIndent
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' No change to the indent level
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    None = 0

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Increase the indent level
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Indent = 1

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Decrease the indent level
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Outdent = 2

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Reset the indent to zero
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    ResetIndent = 3

    ' Names callers across the suite use for the operations above.
    DefaultIndent = None
    Normal = None
    NoDebugIndent = None
    Append = None
    IncrementBefore = Indent
    IncreaseIndent = Indent
    Upwards = Indent
    DecrementBefore = Outdent
    DecreaseIndent = Outdent
    Dedent = Outdent
    Downwards = Outdent
    Reset = ResetIndent
    Level0 = ResetIndent
End Enum
