Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseCommands
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseUtil
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Stations
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Events"

    ''' <summary>
    ''' Numbers are explicit, so reordering members keeps them, but changing one alters what any
    ''' existing integer value maps to.
    ''' </summary>
    Public Enum DefaultSongCategorySets
        ''' <summary>
        ''' None is 0, so an unassigned field of this type reads as None.
        ''' </summary>
        None = 0
        Rotation = 1
        Genre = 2
        ImportFromMusic1 = 100
        ImportFromIxdeLin = 200
        ' Names the Schedule program's setup wizard uses: its two built-in sets in the order it
        ' offers them (by rotation, by genre), then the imports from Ixde Lin and from Music1.
        [ReadOnly] = Rotation
        ReadWrite = Genre
        NaturalData = ImportFromIxdeLin
        CategoryTextFile = ImportFromMusic1
    End Enum

    ''' <summary>
    ''' Sender is typed as MyriadDatabase, so handlers need no cast.
    ''' </summary>
    Public Delegate Sub SettingsChangedEventHandler(sender As MyriadDatabase, e As SettingsChangedBaseEventArgs)

#End Region

End Class
