Imports System.Diagnostics.CodeAnalysis
Imports GaldeLio.MyriadCore6

Public Class MediaItems
    Inherits ObjectModel.ObservableCollection(Of MediaItem)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(list As IEnumerable(Of MediaItem))
        MyBase.New(list)
    End Sub

    Public Function IndexOf(mediaId As Integer) As Integer
        ' Returns -1 when no item has the id, because FirstOrDefault then gives Nothing and
        ' IndexOf finds no Nothing entry.
        Return MyBase.IndexOf(Me.Items.Where(Function(m) m.MediaId = mediaId).FirstOrDefault())
    End Function

    Public Function ItemById(mediaId As Integer) As MediaItem
        Return Me.Items.Where(Function(m) m.MediaId = mediaId).FirstOrDefault()
    End Function

    ''' <summary>
    ''' An item qualifies when its content is not known to be missing or a local copy exists, it is
    ''' valid for the date, and it is not hour-restricted. The hour check only runs when a station
    ''' id is given.
    ''' </summary>
    Public Function RandomItem(generator As Random, hourRestrictionsStationId As Integer?, validForDateTimeUtc As Date?) As MediaItem
        ' Check to make sure the song file from a secondary content provider actually exists on the server
        Dim itemList = Me.Items.Where(Function(i) (i.ContentExists <> (ContentExistsEnum.No) OrElse i.LocalContentExists = (ContentExistsEnum.Yes)) AndAlso i.IsValidForDateTime(validForDateTimeUtc) AndAlso (Not hourRestrictionsStationId.HasValue OrElse Not i.IsHourRestricted(hourRestrictionsStationId, validForDateTimeUtc))).ToList()
        Dim count = itemList.Count

        ' Returns Nothing when nothing qualifies, so callers must handle an empty pick.
        If count <= 0 Then Return Nothing

        ' Passing one shared generator avoids the repeated seeds that Random instances created
        ' close together can get.
        If generator Is Nothing Then generator = New Random()
        ' The upper bound is exclusive, so the index runs from 0 to count-1.
        Dim item = itemList(generator.Next(0, count))

        Return item
    End Function

    ''' <summary>
    ''' The items in a random order, as a new list; this collection is left as it is.
    ''' </summary>
    Public Function RandomizeList() As IList(Of MediaItem)
        Dim result As New List(Of MediaItem)(Me.Items)
        Dim generator As New Random()
        ' Fisher-Yates: each position takes a random item from those not yet placed.
        For i As Integer = result.Count - 1 To 1 Step -1
            Dim j As Integer = generator.Next(0, i + 1)
            Dim swap As MediaItem = result(i)
            result(i) = result(j)
            result(j) = swap
        Next
        Return result
    End Function

    Public Property SelectedListItemIndex As Integer?

End Class
