''' <summary>
''' Unknown is 0, so an unset CueSheetTypeEnum field defaults to Unknown. Values are explicit,
''' so reordering members keeps each one's number.
''' </summary>
Public Class MediaMetadata

#Region "Enums"
    ''' <summary>
    ''' Cue Sheet Type enumerator
    ''' </summary>
    Public Enum CueSheetTypeEnum
        ''' <summary>
        ''' Type unknown
        ''' </summary>
        Unknown = 0
        ''' <summary>
        ''' Type Myriad5
        ''' </summary>
        Myriad5 = 1
        ''' <summary>
        ''' Type DAO
        ''' </summary>
        DAO = 2
        ''' <summary>
        ''' Type PlayoutONE
        ''' </summary>
        PlayoutONE = 3
        ''' <summary>
        ''' Type Cue Generator
        ''' </summary>
        CueGenerator = 4

    End Enum

#End Region

End Class
