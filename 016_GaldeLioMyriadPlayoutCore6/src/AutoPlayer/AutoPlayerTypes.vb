' Defines AutoPlayer data holders. One describes moving or inserting an item into a destination
' group at an index, and ItemType picks which of the three payload properties applies. The other
' pairs a DayOfWeek with a display name.
Imports GaldeLio.MyriadDatabaseCore6

Namespace AutoPlayer
    Public Class AutoPlayerInsertItemInfo
        Public Property Action As DragActionEnum
        Public Enum DragActionEnum
            Move = 1
            Insert = 2
            ''' <summary>
            ''' These aliases share the values of Move and Insert, so either name compares equal.
            ''' </summary>
            DragToMove = Move
            DragToInsert = Insert
        End Enum
        Public Enum ItemTypeEnum
            PadList = 0
            MediaItem = 1
            APItem = 2
            ''' <summary>
            ''' Playlist and PadList are both 0, which is also the value of an unset ItemType.
            ''' AutoPlayerItem and APItem are both 2.
            ''' </summary>
            Playlist = PadList
            AutoPlayerItem = APItem
        End Enum

        Public Property StartTime As TimeSpan
        Public Property SourceGroup As AutoPlayerItemGroup
        Public Property DestinationGroup As AutoPlayerItemGroup
        Public Property IndexInDestinationGroup As Integer

        Public Property PadFilename As String
        Public Property MediaItemViewModel As MediaItemViewModel
        Public Property APItem As AutoPlayerItem

        Public Property ItemType As ItemTypeEnum

    End Class

    Public Class AutoPlayerDayInfo
        Public Property DayOfWeek As DayOfWeek
        Public Property DayName As String
    End Class
End Namespace
