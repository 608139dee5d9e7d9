' A marker drawn over a media item's waveform: what it marks (MarkType and the index of the loop
' or now-playing item), where it starts, how long it runs, its title and colour.
Imports System.ComponentModel

Public Class MediaItemMark
  Implements INotifyPropertyChanged

  Public Enum MarkType
    MediaStart
    MediaEnd
    Intro
    Hook
    Extro
    LoopInfo
    NowPlayingItem
  End Enum

  Public Sub New(markerType As MarkType, Optional markerTypeIndex As Integer = 0)
    _MarkerType = markerType
    _MarkerTypeIndex = markerTypeIndex
  End Sub

  Public ReadOnly Property MarkerType As MarkType
    Get
      Return _MarkerType
    End Get
  End Property
  Private _MarkerType As MarkType

  Public ReadOnly Property MarkerTypeIndex As Integer
    Get
      Return _MarkerTypeIndex
    End Get
  End Property
  Private _MarkerTypeIndex As Integer

  Public Property StartTime As TimeSpan
    Get
      Return _StartTime
    End Get
    Set(value As TimeSpan)
      If _StartTime.Equals(value) Then Exit Property
      _StartTime = value
      NotifyPropertyChanged("StartTime")
    End Set
  End Property
  Private _StartTime As TimeSpan

  Public Property Length As TimeSpan
    Get
      Return _Length
    End Get
    Set(value As TimeSpan)
      If _Length.Equals(value) Then Exit Property
      _Length = value
      NotifyPropertyChanged("Length")
    End Set
  End Property
  Private _Length As TimeSpan

  Public Property Title As String
    Get
      Return _Title
    End Get
    Set(value As String)
      If String.Equals(_Title, value) Then Exit Property
      _Title = value
      NotifyPropertyChanged("Title")
    End Set
  End Property
  Private _Title As String = ""

  Public Property MarkerColor As System.Windows.Media.Color
    Get
      Return _MarkerColor
    End Get
    Set(value As System.Windows.Media.Color)
      If _MarkerColor.Equals(value) Then Exit Property
      _MarkerColor = value
      NotifyPropertyChanged("MarkerColor")
    End Set
  End Property
  Private _MarkerColor As System.Windows.Media.Color

  Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub
End Class
