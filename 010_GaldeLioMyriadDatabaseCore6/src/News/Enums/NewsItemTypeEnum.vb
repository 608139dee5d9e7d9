Namespace News.Enums
    Public Enum NewsItemTypeEnum
        Unknown = 0
        Story = 41
        Audio = 42
        Bulletin = 43
        ''' <summary>
        ''' Advert is 4, outside the 41 to 43 run. The numbers are explicit and need not be in
        ''' order.
        ''' </summary>
        Advert = 4
    End Enum
End Namespace
