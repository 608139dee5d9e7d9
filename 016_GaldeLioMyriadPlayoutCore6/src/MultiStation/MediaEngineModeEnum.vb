Namespace MultiStation

    ''' <summary>
    ''' Which media engine a station of a multi-station automation plays through: the engine the
    ''' stations share (the default), one of its own on this machine, or a remote engine.
    ''' </summary>
    Public Enum MediaEngineModeEnum
        SharedEngine = 0
        Local = 1
        Remote = 2
    End Enum

End Namespace
