Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel

Namespace AutoPlayer

  ''' <summary>
  ''' One entry in the autoplayer list. Every setter except ItemGroup raises PropertyChanged only
  ''' when the value differs, so bound views refresh on real changes.
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("{StartTime.DayOfWeekString} {StartTime.ToString}: {Title}")>
  Public Class AutoPlayerItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raises the event unconditionally; the equality check is the caller's job.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Has no change notification. Clone shares this reference rather than copying the group.
    ''' </summary>
    Private _ItemGroup As AutoPlayerItemGroup
    Public Property ItemGroup As AutoPlayerItemGroup
      Get
        Return Me._ItemGroup
      End Get
      Set(ByVal value As AutoPlayerItemGroup)
        Me._ItemGroup = value
      End Set
    End Property

    Public Sub New()
      ' Assigns the field directly, so a new item raises no GUID change. Each item starts with its
      ' own identifier.
      Me._GUID = Guid.NewGuid
    End Sub

    ''' <summary>
    ''' The clone keeps the same GUID, so it is treated as the same entry. MediaItem, MediaList,
    ''' TimePlayed and Exists are not copied and keep their defaults.
    ''' </summary>
    Public Function Clone() As AutoPlayerItem
      Dim NewItem As New AutoPlayerItem
      With NewItem
        .GUID = Me.GUID
        .ItemGroup = Me.ItemGroup
        .Title = Me.Title
        .Artist = Me.Artist
        ' Throws when StartTime is Nothing. The time is cloned so the copy's time can change
        ' without moving the original.
        .StartTime = Me.StartTime.Clone
        .PlayedStatus = Me.PlayedStatus
        .IsLocked = Me.IsLocked
        ' Must follow IsLocked. When the source is playing, this setter sets IsLocked to True on
        ' the clone, whatever was copied above.
        .IsPlaying = Me.IsPlaying
        .IsSelected = Me.IsSelected
        ' Copies into the clone's own list, so later Adds on either list do not affect the other.
        For MediaItemIdx = 0 To Me.MediaItemIds.Count - 1
          .MediaItemIds.Add(Me.MediaItemIds(MediaItemIdx))
        Next
        .Type = Me.Type
        .Duration = Me.Duration
        .PadFilename = Me.PadFilename
        .HasTimeClash = Me.HasTimeClash
      End With
      Return NewItem
    End Function

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' WithEvents moves the handler to whichever time object is assigned to StartTime.
    ''' </summary>
    Private WithEvents _StartTime As AutoPlayerItemTime
    ''' <summary>
    ''' Reports changes inside the time object as a change of this item's StartTime. IndexInGroup
    ''' changes are not passed on.
    ''' </summary>
    Private Sub _StartTime_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _StartTime.PropertyChanged
      Select Case e.PropertyName
        Case "Type", "StartTime"
          NotifyPropertyChanged("StartTime")
      End Select
    End Sub

    Private _GUID As Guid
    ''' <summary>
    ''' Unique identifier of this item (autoplayer list doesn't need to store items in order, so use ID)
    ''' </summary>
    Public Property GUID As Guid
      Get
        Return Me._GUID
      End Get
      Set(ByVal value As Guid)
        If Not Me._GUID.Equals(value) Then
          Me._GUID = value
          NotifyPropertyChanged("GUID")
        End If
      End Set
    End Property

    Private _MediaItemIds As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' The ids of the category items that are to be searched in the priority order given
    ''' </summary>
    Public Property MediaItemIds As List(Of Integer)
      Get
        Return Me._MediaItemIds
      End Get
      Set(ByVal value As List(Of Integer))
        ' List(Of Integer) compares by reference. A new list with the same ids still raises a
        ' change, and Add or Remove on the current list raises nothing.
        If Me._MediaItemIds Is Nothing OrElse Not Me._MediaItemIds.Equals(value) Then
          Me._MediaItemIds = value
          NotifyPropertyChanged("MediaItemIds")
        End If
      End Set
    End Property

    Private _MediaItem As MediaItem
    ''' <summary>
    ''' The specific media item assigned (once it is eligible for play)
    ''' </summary>
    Public Property MediaItem As MediaItem
      Get
        Return Me._MediaItem
      End Get
      Set(ByVal value As MediaItem)
        ' When no item is assigned, any assignment raises a change, even assigning Nothing again.
        If Me._MediaItem Is Nothing OrElse Not Me._MediaItem.Equals(value) Then
          Me._MediaItem = value
          NotifyPropertyChanged("MediaItem")
        End If
      End Set
    End Property

    Private _MediaList As MediaList
    ''' <summary>
    ''' The Playlist if type is PLAYLIST
    ''' </summary>
    Public Property MediaList As MediaList
      Get
        Return Me._MediaList
      End Get
      Set(ByVal value As MediaList)
        If Me._MediaList Is Nothing OrElse Not Me._MediaList.Equals(value) Then
          Me._MediaList = value
          NotifyPropertyChanged("MediaList")
        End If
      End Set
    End Property

    Private _Duration As TimeSpan
    ''' <summary>
    ''' The duration of this this asset
    ''' </summary>
    Public Property Duration As TimeSpan
      Get
        Return Me._Duration
      End Get
      Set(ByVal value As TimeSpan)
        If Not Me._Duration.Equals(value) Then
          Me._Duration = value
          NotifyPropertyChanged("Duration")
        End If
      End Set
    End Property

    Private _TimePlayed As TimeSpan
    ''' <summary>
    ''' how much time in the item has been played so far (in current playlist)
    ''' </summary>
    Public Property TimePlayed As TimeSpan
      Get
        Return Me._TimePlayed
      End Get
      Set(ByVal value As TimeSpan)
        If Not Me._TimePlayed.Equals(value) Then
          Me._TimePlayed = value
          NotifyPropertyChanged("TimePlayed")
        End If
      End Set
    End Property

    Private _HasTimeClash As Boolean
    ''' <summary>
    ''' If true, then this item's fixed "StartsAt" time will conflict
    ''' </summary>
    Public Property HasTimeClash As Boolean
      Get
        Return Me._HasTimeClash
      End Get
      Set(ByVal value As Boolean)
        If Not Me._HasTimeClash.Equals(value) Then
          Me._HasTimeClash = value
          NotifyPropertyChanged("HasTimeClash")
        End If
      End Set
    End Property

    Private _Exists As Boolean
    ''' <summary>
    ''' Whether or not the assigned MediaItem exists
    ''' </summary>
    Public Property Exists As Boolean
      Get
        Return Me._Exists
      End Get
      Set(ByVal value As Boolean)
        If Not Me._Exists.Equals(value) Then
          Me._Exists = value
          NotifyPropertyChanged("Exists")
        End If
      End Set
    End Property

    Private _PadFilename As String
    ''' <summary>
    ''' The expected filename for this playlist item
    ''' </summary>
    Public Property PadFilename As String
      Get
        Return Me._PadFilename
      End Get
      Set(ByVal value As String)
        If Me._PadFilename Is Nothing OrElse Not Me._PadFilename.Equals(value) Then
          Me._PadFilename = value
          NotifyPropertyChanged("PadFilename")
        End If
      End Set
    End Property

    ''' <summary>
    ''' The time (if any) this item is forced to start
    ''' </summary>
    Public Property StartTime As AutoPlayerItemTime
      Get
        Return Me._StartTime
      End Get
      Set(ByVal value As AutoPlayerItemTime)
        ' The time class has no Equals override, so this is a reference comparison. Assigning a
        ' new object with the same time still raises a change and rewires the handler.
        If Me._StartTime Is Nothing OrElse Not Me._StartTime.Equals(value) Then
          Me._StartTime = value
          NotifyPropertyChanged("StartTime")
        End If
      End Set
    End Property

    ''' <summary>
    ''' New items start queued, not Unknown.
    ''' </summary>
    Private _PlayedStatus As ItemPlayStateEnum = ItemPlayStateEnum.Queued
    ''' <summary>
    ''' The play state of this item
    ''' </summary>
    Public Property PlayedStatus As ItemPlayStateEnum
      Get
        Return Me._PlayedStatus
      End Get
      Set(ByVal value As ItemPlayStateEnum)
        If Not Me._PlayedStatus.Equals(value) Then
          Me._PlayedStatus = value
          NotifyPropertyChanged("PlayedStatus")
        End If
      End Set
    End Property

    Private _IsLocked As Boolean
    ''' <summary>
    ''' Whether this item is locked on the autoplayer list
    ''' </summary>
    Public Property IsLocked As Boolean
      Get
        Return Me._IsLocked
      End Get
      Set(ByVal value As Boolean)
        If Not Me._IsLocked.Equals(value) Then
          Me._IsLocked = value
          NotifyPropertyChanged("IsLocked")
        End If
      End Set
    End Property

    Private _IsPlaying As Boolean
    ''' <summary>
    ''' Whether this item is playing
    ''' </summary>
    Public Property IsPlaying As Boolean
      Set(ByVal value As Boolean)
        ' Starting play locks the item and stopping play unlocks it, replacing any earlier lock.
        ' IsLocked's change is raised before IsPlaying's.
        If Not value.Equals(Me._IsPlaying) Then
          Me._IsPlaying = value
          IsLocked = Me._IsPlaying
          NotifyPropertyChanged("IsPlaying")
        End If
      End Set
      Get
        Return Me._IsPlaying
      End Get
    End Property

    Private _isSelected As Boolean
    ''' <summary>
    ''' Represents this item's selection on the autoplayer list, regardless of whether
    ''' </summary>
    Public Property IsSelected As Boolean
      Set(ByVal value As Boolean)
        If Not value.Equals(Me._isSelected) Then
          Me._isSelected = value
          NotifyPropertyChanged("IsSelected")
        End If
      End Set
      Get
        Return Me._isSelected
      End Get
    End Property

    Private _Title As String
    ''' <summary>
    ''' The title for this item (in all but PROGRAM templates, blank/null is expected)
    ''' </summary>
    Public Property Title As String
      Get
        Return Me._Title
      End Get
      Set(ByVal value As String)
        ' Compares the raw value before line breaks are removed. Setting the same text with a
        ' CR-LF again raises another change.
        If Me._Title Is Nothing OrElse Not Me._Title.Equals(value) Then
          Me._Title = value
          If Not String.IsNullOrEmpty(Me._Title) Then
            ' Only the full Environment.NewLine sequence is removed. A lone CR or LF stays.
            Me._Title = Me._Title.Replace(Environment.NewLine, "")
          End If
          NotifyPropertyChanged("Title")
        End If
      End Set
    End Property

    Private _Artist As String
    ''' <summary>
    ''' The artist (only used in SONG categories)
    ''' </summary>
    Public Property Artist As String
      Get
        Return Me._Artist
      End Get
      Set(ByVal value As String)
        If Me._Artist Is Nothing OrElse Not Me._Artist.Equals(value) Then
          Me._Artist = value
          If Not String.IsNullOrEmpty(Me._Artist) Then
            Me._Artist = Me._Artist.Replace(Environment.NewLine, "")
          End If
          NotifyPropertyChanged("Artist")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Numbering starts at 1, so Type reads 0, which is not a named member, until it is set.
    ''' </summary>
    Public Enum ItemTypeEnum
      MediaItem = 1
      MediaItemPlaylist
      Media = MediaItem
      SingleItem = MediaItem
      Track = MediaItem
      MediaWall = 3
      Structured = 4
    End Enum

    Private _Type As ItemTypeEnum
    ''' <summary>
    ''' Indicates whether this is a media item or media playlist
    ''' </summary>
    Public Property Type As ItemTypeEnum
      Get
        Return Me._Type
      End Get
      Set(ByVal value As ItemTypeEnum)
        If Not Me._Type.Equals(value) Then
          Me._Type = value
          NotifyPropertyChanged("Type")
        End If
      End Set
    End Property

#Region "Priority"

    Public Enum ItemPlayStateEnum
      Unknown = 0
      ''' <summary>
      ''' item is queued to be played
      ''' </summary>
      Queued = 1
      ''' <summary>
      ''' Item is playing now
      ''' </summary>
      Playing = 2
      ''' <summary>
      ''' Item has played (should not be played again)
      ''' </summary>
      Played = 3
      ''' <summary>
      ''' Item has been restricted from playing
      ''' </summary>
      WouldNotPlay = 4
      ''' <summary>
      ''' Item was a playahead item that has been dropped and will not play
      ''' </summary>
      Dropped = 5
    End Enum

#End Region

  End Class

End Namespace
