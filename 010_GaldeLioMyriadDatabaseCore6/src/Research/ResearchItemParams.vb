Namespace Research
''' <summary>
''' Some parameters to indicate how the media item research class should undertake
''' its research.  
''' </summary>
''' <remarks></remarks>
Public Class ResearchItemParams

    ''' <summary>
    ''' Indicates a time delay to wait before commencing any research operation.
    ''' </summary>
    ''' <remarks></remarks>
    Public StartDelay As TimeSpan = TimeSpan.FromSeconds(1.25)

    ''' <summary>
    ''' If set to true, then the date/time of each vote cast against
    ''' an media item will be read in and tabulated as "points".
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadVotes As Boolean = True

    ''' <summary>
    ''' If set to true, the media item research will access the current data
    ''' and count the total number of positive and negative votes cast.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadTotalVotes As Boolean = False

    ''' <summary>
    ''' If set to true, then the date/time of each play of an
    ''' media item will be read in and tabulated as "points".
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadNumberPlays As Boolean = True

    ''' <summary>
    ''' If set to true, the media item research class will access the current data
    ''' and count the total number of plays that have been counted.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadTotalPlays As Boolean = False

    ''' <summary>
    ''' If set to true, the media item research class will attempt to check 
    ''' the SmartInfo production server for information items.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadSmartInfo As Boolean = True

    ''' <summary>
    ''' If set to true, the media item research class will await for the
    ''' smart info information to be checked and returned before making the
    ''' OnResearchComplete call.
    ''' 
    ''' If set to False, the media item research class will immediately call OnResearchComplete
    ''' and then asynchronously call OnSmartInfoChecked when the SmartInfo check has completed.
    ''' </summary>
    ''' <remarks></remarks>
    Public WaitForSmartInfo As Boolean = False

    ''' <summary>
    ''' If set, the type of facts to read for the SmartInfo check.
    ''' This may include songfacts, jokes, quotes and any of the fact types.
    ''' </summary>
    ''' <remarks></remarks>
    Public SmartInfoSongFactsType As SongFacts.FactsTypeEnum?
End Class
End Namespace
