' Builds and keeps in step the MediaItem's list of colored timing markers, taken from its media
' length, intro, hook, extro, loops and now-playing items. The list is created lazily, and it is
' serialized through MarkersSerializer, which writes nothing when the list is empty.
' CreateMarkersFromTiming clears and rebuilds the whole list, then hands off to UpdateLoopMarkers
' and UpdateNowPlayingItemMarkers. Those two can also be called alone to update their own marks in
' place, matched by index, without touching the rest.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization

Partial Public Class MediaItem
  Implements INotifyPropertyChanged

  Public Property Markers As ObservableCollection(Of MediaItemMark)
    Get
      ' Lazy creation means the getter never returns Nothing, so callers can Clear and Add without
      ' a null check.
      If _Markers Is Nothing Then
        _Markers = New ObservableCollection(Of MediaItemMark)
      End If
      Return _Markers
    End Get
    Private Set(value As ObservableCollection(Of MediaItemMark))
      ' ObservableCollection does not override Equals, so this is a reference check: assigning the
      ' same instance raises no PropertyChanged.
      If _Markers Is Nothing OrElse Not _Markers.Equals(value) Then
        _Markers = value
        NotifyPropertyChanged("Markers")
      End If
    End Set
  End Property

  <DataMember(Name:="Markers", EmitDefaultValue:=False)>
  Private Property MarkersSerializer As ObservableCollection(Of MediaItemMark)
    Get
      ' An empty list is returned as Nothing so that EmitDefaultValue:=False leaves the Markers
      ' element out of the serialized data.
      If _Markers Is Nothing OrElse _Markers.Count = 0 Then
        Return Nothing
      Else
        Return _Markers
      End If
    End Get
    Set(value As ObservableCollection(Of MediaItemMark))
      ' Sets the field directly, so loading data raises no change notification.
      _Markers = value
    End Set
  End Property

  Public Function ShouldSerializeMarkers() As Boolean
    ' Applies the same empty-list rule as MarkersSerializer.
    Return _Markers IsNot Nothing AndAlso _Markers.Count > 0
  End Function

  Public Function CreateMarkersFromTiming() As Boolean
    ' The list is cleared before the length check, so a False result also leaves Markers empty.
    Markers.Clear()
    If _MediaLength.Length > TimeSpan.Zero Then
      'The Media Length related timing
      If _MediaLength.Start > TimeSpan.Zero Then
        ' A start mark is only added when the media start is after zero, since a start at zero
        ' needs no mark.
        Dim mStartMark As New MediaItemMark(MediaItemMark.MarkType.MediaStart)
        mStartMark.StartTime = _MediaLength.Start
        mStartMark.Length = TimeSpan.Zero
        mStartMark.Title = "Media Start"
        mStartMark.MarkerColor = MyriadTimingColors.MediaLengthWpf
        Markers.Add(mStartMark)
      End If

      'The Intro, if any
      If _Intro IsNot Nothing Then
        If _Intro.HasLength Then
          Dim mIntroMark As New MediaItemMark(MediaItemMark.MarkType.Intro)
          mIntroMark.StartTime = _Intro.Start
          mIntroMark.Length = _Intro.Length
          mIntroMark.Title = "Intro"
          mIntroMark.MarkerColor = MyriadTimingColors.IntroWpf
          Markers.Add(mIntroMark)
        End If
        ' The intro middle is a zero-length point mark, separate from the intro span above.
        If _Intro.Middle > TimeSpan.Zero Then
          Dim mIntroMark As New MediaItemMark(MediaItemMark.MarkType.Intro)
          mIntroMark.StartTime = _Intro.Middle
          mIntroMark.Length = TimeSpan.Zero
          mIntroMark.Title = "Intro Mid"
          mIntroMark.MarkerColor = MyriadTimingColors.IntroMidWpf
          Markers.Add(mIntroMark)
        End If
      End If


      'The Hook, if any
      If _Hook IsNot Nothing Then
        If _Hook.HasLength Then
          Dim mHookMark As New MediaItemMark(MediaItemMark.MarkType.Hook)
          mHookMark.StartTime = _Hook.Start
          mHookMark.Length = _Hook.Length
          mHookMark.Title = "Hook"
          mHookMark.MarkerColor = MyriadTimingColors.HookWpf
          Markers.Add(mHookMark)
        End If
      End If


      'The Extro, if any
      If _Extro IsNot Nothing Then
        If _Extro.HasLength Then
          Dim mExtroMark As New MediaItemMark(MediaItemMark.MarkType.Extro)
          mExtroMark.StartTime = _Extro.Start
          ' Unlike the intro and hook, the extro is marked as a zero-length point at its start.
          mExtroMark.Length = TimeSpan.Zero
          mExtroMark.Title = "Extro"
          mExtroMark.MarkerColor = MyriadTimingColors.ExtroWpf
          Markers.Add(mExtroMark)
        End If
      End If

      'The Media End
      If _MediaLength.End < TotalLength Then
        ' The end mark is only added when the media end falls before TotalLength.
        Dim mEndMark As New MediaItemMark(MediaItemMark.MarkType.MediaEnd)
        mEndMark.StartTime = _MediaLength.End
        mEndMark.Length = TimeSpan.Zero
        mEndMark.Title = "Media End"
        mEndMark.MarkerColor = MyriadTimingColors.MediaLengthWpf
        Markers.Add(mEndMark)
      End If

      'Now the Media Loops
      UpdateLoopMarkers()

      'Now the Now Playing Items
      UpdateNowPlayingItemMarkers()

      Return True
    End If

    Return False

  End Function

  Public Function UpdateLoopMarkers()
    For i As Integer = 0 To Loops.Count - 1
      Dim L As MediaLoopTiming = _Loops.Item(i)
      Dim NewMark As Boolean = False
      ' The index i ties each mark to its position in Loops. For example, with 3 loops and
      ' existing marks for indices 0 to 4, marks 0 to 2 are updated in place and marks 3 and 4 are
      ' removed below.
      Dim loopMarker As MediaItemMark = (From m As MediaItemMark In Markers Where m.MarkerType = MediaItemMark.MarkType.LoopInfo And m.MarkerTypeIndex = i Select m).FirstOrDefault
      If loopMarker Is Nothing Then
        loopMarker = New MediaItemMark(MediaItemMark.MarkType.LoopInfo, i)
        loopMarker.MarkerColor = MyriadTimingColors.LoopInfoWpf
        NewMark = True
      End If
      loopMarker.StartTime = L.Start
      loopMarker.Length = L.Length
      ' VB compares Nothing as equal to "", so a missing or empty caption falls back to "Loop ".
      loopMarker.Title = If(L.Caption > "", L.Caption, "Loop ")
      If NewMark Then
        Markers.Add(loopMarker)
      End If
    Next


    ' ToList copies the matches first, because removing items while enumerating the collection
    ' would throw.
    Dim remove = (From m As MediaItemMark In Markers Where m.MarkerType = MediaItemMark.MarkType.LoopInfo And m.MarkerTypeIndex > Loops.Count - 1 Select m).ToList

    For Each m In remove
      Markers.Remove(m)
    Next

    Return True

  End Function


  Public Function UpdateNowPlayingItemMarkers()
    For i As Integer = 0 To NowPlayingItems.Count - 1
      Dim L As MediaNowPlayingItem = _NowPlayingItems.Item(i)
      Dim NewMark As Boolean = False
      ' Follows the same index matching as loop marks: existing marks are reused and only missing
      ' ones are added.
      Dim NowPlayingMarker As MediaItemMark = (From m As MediaItemMark In Markers Where m.MarkerType = MediaItemMark.MarkType.NowPlayingItem And m.MarkerTypeIndex = i Select m).FirstOrDefault
      If NowPlayingMarker Is Nothing Then
        NowPlayingMarker = New MediaItemMark(MediaItemMark.MarkType.NowPlayingItem, i)
        NowPlayingMarker.MarkerColor = MyriadTimingColors.NowPlayingInfoWpf
        NewMark = True
      End If
      NowPlayingMarker.StartTime = L.Start
      NowPlayingMarker.Length = L.Length
      NowPlayingMarker.Title = If(L.ItemTitle > "", L.ItemTitle, "Now Playing item")
      If NewMark Then
        Markers.Add(NowPlayingMarker)
      End If
    Next


    ' Removes marks whose index is past the end of NowPlayingItems, e.g. after items were deleted.
    Dim remove = (From m As MediaItemMark In Markers Where m.MarkerType = MediaItemMark.MarkType.NowPlayingItem And m.MarkerTypeIndex > NowPlayingItems.Count - 1 Select m).ToList

    For Each m In remove
      Markers.Remove(m)
    Next

    Return True

  End Function

End Class
