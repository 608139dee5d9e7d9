Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News

Namespace MyriadNewsDatabaseCore6

    ' The events the news databases raise when items are written, deleted and housekept.
    Public Delegate Sub StoryWrittenEventHandler(sender As Object, e As UnitaryEventArgs(Of NewsItemBase))
    Public Delegate Sub BulletinSavedEventHandler(sender As Object, e As UnitaryEventArgs(Of NewsItemBase))
    Public Delegate Sub ItemDeletedEventHandler(sender As Object, e As UnitaryEventArgs(Of NewsItemBase))
    Public Delegate Sub HouseKeepingStartedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub HouseKeepingCategoryEventHandler(sender As Object, e As Database.HousekeepingEventArgs)
    Public Delegate Sub HouseKeepingFinishedEventHandler(sender As Object, e As EventArgs)

End Namespace
