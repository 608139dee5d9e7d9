' Numeric type codes for news items; most run consecutively from 41 to 53, while Advert is 4 and
' Unknown is 0.
Namespace News.Enums
    Public Enum NewsItemTypeEnum
        Unknown = 0
        Story = 41
        Audio = 42
        Bulletin = 43
        Advert = 4
        NewsStart = 44
        NewsItem = 45
        PostRoll = 46
        StoryArchive = 47
        Category = 48
        StoryMedia = 49
        StoryImageAttachmentAdded = 50
        MediaItem = 51
        NewsBulletin_ElementGroup = 52
        NewsBulletin_Collection = 53
    End Enum
End Namespace
