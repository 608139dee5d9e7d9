Namespace News.Stories

    <Flags> Public Enum SearchFlagsEnum
        ''' <summary>
        ''' All is 0, meaning no bits are set, so HasFlag(All) is true for any value.
        ''' </summary>
        All = 0
        ''' <summary>
        ''' Each takes its own bit, so Title Or Body is 3 and HasFlag tests each bit separately.
        ''' </summary>
        Title = 1
        Body = 2
        Author = 4
        ApprovedBy = 8
        None = 0
        ''' <summary>
        ''' Aliases with the same bits as Author (4) and ApprovedBy (8).
        ''' </summary>
        All_Journalists = Author
        Approved_By = ApprovedBy
    End Enum

    ''' <summary>
    ''' Unnumbered members count up from CreatedAscending (0) to Unknown (7); inserting a line among
    ''' them shifts the later numbers.
    ''' </summary>
    Public Enum SortOrderEnum
        CreatedAscending
        CreatedDescending
        TitleAscending
        LastModifiedAscending
        LastModifiedDescending
        PriorityThenCreatedDescending
        PresentationEnd
        Unknown
        ''' <summary>
        ''' The rest are aliases, e.g. Alphabetical equals TitleAscending (2), so Select Case cannot
        ''' tell them apart.
        ''' </summary>
        CreatedAsc = CreatedAscending
        CreatedOldestFirst = CreatedAscending
        CreatedDateUtcAsc = CreatedAscending
        CreatedDesc = CreatedDescending
        CreatedDsc = CreatedDescending
        CreatedNewestFirst = CreatedDescending
        LastModifiedAsc = LastModifiedAscending
        ModifiedAsc = LastModifiedAscending
        LastModifiedOldestFirst = LastModifiedAscending
        LastModifiedDesc = LastModifiedDescending
        ModifiedDsc = LastModifiedDescending
        LastModifiedNewestFirst = LastModifiedDescending
        TitleAsc = TitleAscending
        HeadlineAsc = TitleAscending
        Alphabetical = TitleAscending
        PriorityDesc = PriorityThenCreatedDescending
    End Enum

End Namespace
