' Defines the window's view choices and artist filter choices, plus two equality comparers for
' title and artist records. Each comparer treats two records as equal when their IDs match,
' whatever their other fields hold. Collections can then be deduplicated or compared as sets by
' identity.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.GridView
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.ComponentModel
Imports Xceed.Wpf.DataGrid

Partial Public Class ManageMediaInfoWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged, IDisposable, IViewTileEditable

#Region "  Definitions  "

    ''' <summary>
    ''' Selects which kind of record the window lists.
    ''' </summary>
    Public Enum ViewTypeEnum
        Artists
        ArtistGroups
        ItemTitles
    End Enum

    Public Enum ArtistViewTypeEnum
        All
        InUse
        InUseInSongs
        InUseInGroup
        NotInUse
        InGroup
    End Enum

#End Region

End Class

Public Class ItemTitleInfoComparer

    Implements IEqualityComparer(Of ItemTitleInfo)


    Public Overloads Function Equals(x As ItemTitleInfo, y As ItemTitleInfo) As Boolean Implements IEqualityComparer(Of ItemTitleInfo).Equals

        ' Only the ID counts, so two records with different text but the same ID are equal. Both
        ' arguments must be non-null, since each is dereferenced.
        Return x.ItemTitleId = y.ItemTitleId

    End Function

    Public Overloads Function GetHashCode(obj As ItemTitleInfo) As Integer Implements IEqualityComparer(Of ItemTitleInfo).GetHashCode

        ' Hashes the same ID that Equals compares, so equal records always produce equal hashes,
        ' as HashSet and Distinct require.
        Return obj.ItemTitleId.GetHashCode()

    End Function

End Class

Public Class ArtistInfoComparer

    Implements IEqualityComparer(Of ArtistInfo)


    Public Overloads Function Equals(x As ArtistInfo, y As ArtistInfo) As Boolean Implements IEqualityComparer(Of ArtistInfo).Equals

        ' Same ID-only rule as the title comparer, applied to artists.
        Return x.ArtistId = y.ArtistId

    End Function

    Public Overloads Function GetHashCode(obj As ArtistInfo) As Integer Implements IEqualityComparer(Of ArtistInfo).GetHashCode

        Return obj.ArtistId.GetHashCode()

    End Function

End Class
