Namespace News.Stories

    <Flags> Public Enum SearchFlagsEnum
        ''' <summary>
        ''' All is 0, meaning no bits are set, so HasFlag(All) is true for any value.
        ''' </summary>
        All = 0
        Title = 1
        Body = 2
        Author = 4
        ApprovedBy = 8
    End Enum

    Public Enum SortOrderEnum
        CreatedAscending
        CreatedDescending
        TitleAscending
        LastModifiedAscending
        LastModifiedDescending
        PriorityThenCreatedDescending
    End Enum

End Namespace
