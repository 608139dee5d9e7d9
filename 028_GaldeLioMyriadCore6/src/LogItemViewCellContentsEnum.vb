Imports System.ComponentModel

Public Enum LogItemViewCellContentsEnum
    Empty = 0
    <Description("Item Title")> ItemTitle = 1
    <Description("Artists/Sub Title")> SubTitle = 2
    <Description("Album Title")> AlbumTitle = 3
    Year = 4

    ''' <summary>
    ''' MediaItemDescription is &amp;H65 = 101, well apart from the basic fields 1 to 4.
    ''' </summary>
    <Description("Item Description (Media Item)")> MediaItemDescription = &H65

    ' Members the callers use, numbered on from the ones above.
    Description = 102
    Length = 103
    StartId = 104
    Unknown = 105

End Enum
