' Declares the data types that the MyriadMedia class passes to callers and listeners: search and
' file-info results built on ResultBase, library statistics, media event arguments, a short-lived
' read cache entry, import and export parameters, and a serializable copy of a media range's
' settings. The event argument classes share one base that holds the action, media id and free
' parameters, and a preview argument can be copied into an action argument through CloneInto.
' WriteMultipleFieldsClass pairs each value with a Has flag and raises PropertyChanged for a
' value, its flag and the summary properties that read that flag. MediaRangeDbSettings converts to
' and from MediaRangeSettings, with -999 dB as the marker for a level held only as a percentage.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

Partial Public Class MyriadMedia
  Implements Media.IMedia

#Region "Results Classes"

  Partial Public Class QuickSearchResults
    Inherits ResultBase

    Private _ExcludedItemsCount As Integer

    ''' <summary>Number of items that were excluded by the filter.</summary>
    Public Property ExcludedItemsCount As Integer
      Get
        Return _ExcludedItemsCount
      End Get
      Set(value As Integer)
        _ExcludedItemsCount = value
      End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the state of an existing result, so another operation's outcome can be returned as a
    ''' quick search result.
    ''' </summary>
    Public Sub New(fromResult As ResultBase)
      MyBase.New(fromResult)
    End Sub

    Public Sub New(failMessage As String)
      ' Builds a failed result with a message and no exception.
      MyBase.New(failMessage, Nothing)
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
      MyBase.New(failMessage, ex)
    End Sub

  End Class

  ''' <summary>
  ''' Totals for one item type; the same type is also the key this entry is stored under in
  ''' MediaStatistics.ItemTypes.
  ''' </summary>
  Public Class MediaStatisticsItem
    Public Property ItemType As MediaItemTypes
    Public Property Count As Integer
    Public Property TotalDuration As TimeSpan
  End Class

  Public Class MediaStatistics
    Public Property TotalItemCount As Integer
    Public Property TotalDuration As TimeSpan
    Public Property TotalRecycledDuration As TimeSpan
    ''' <summary>
    ''' Keyed by item type; it is Nothing until a caller assigns a dictionary.
    ''' </summary>
    Public Property ItemTypes As Dictionary(Of MediaItemTypes, MediaStatisticsItem)
  End Class

#End Region

#Region "Events"

  ''' <summary>
  ''' Only the members marked DataMember are serialized; the read-only MediaItem property is rebuilt
  ''' from ParamObject.
  ''' </summary>
  <Runtime.Serialization.DataContractAttribute()>
  Public MustInherit Class MyriadMediaEventArgsBase
    Inherits MessageableEventArgsBase

    <Flags()>
    Public Enum ActionFlags As Integer
      ''' <summary>
      ''' No values are given, so members number in declaration order from 0 (WriteMediaItem) to 16
      ''' (PacketDeleted); the aliases below reuse those numbers, and Reloaded,
      ''' RemoteLibraryConnected and ClearDownloadGroups continue at 17 to 19.
      ''' </summary>
      WriteMediaItem
      ImportMediaFile
      ImportTransportFile
      ImportImageForMediaItem
      ExportMediaFile
      ExportTransportFile
      ImportMediaList
      RotatingItemNextToPlayChanged
      ItemDeleted
      ItemCopied
      ItemMoved
      AddedItemToDeck
      AddedItemToPacket
      AddedPacketToDeck
      PacketItemsChanged
      PacketWritten
      PacketDeleted
      ' The names the media report uses: an item imported, written or deleted.
      AddMedia = ImportMediaFile
      ''' <summary>
      ''' ModifyMedia and _FlagBase are both 0, the same as WriteMediaItem, so comparing Action with
      ''' any of the three gives the same answer.
      ''' </summary>
      ModifyMedia = WriteMediaItem
      DisableMedia = ItemDeleted
      ' The names the pad uses: an item written, and a rotating item's next to play chosen.
      _FlagBase = WriteMediaItem
      MediaSelectRelatedMediaItemIndex = RotatingItemNextToPlayChanged
      ' The Schedule program's main window: the library read again, a remote library connected,
      ' the download groups cleared.
      Reloaded = 17
      RemoteLibraryConnected = 18
      ClearDownloadGroups = 19
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(newAction As ActionFlags)
      Me.Action = newAction
    End Sub

    ''' <summary>
    ''' The Int32 id widens into the Int64 MediaId.
    ''' </summary>
    Public Sub New(id As Int32, newAction As ActionFlags)
      Me.MediaId = id
      Me.Action = newAction
    End Sub

    Public Sub New(item As MediaItem, newAction As ActionFlags)
      ' A Nothing item gives MediaId 0 and leaves ParamObject Nothing, so MediaItem then returns
      ' Nothing.
      Me.MediaId = If(item?.MediaId, 0)
      Me.ParamObject = item
      Me.Action = newAction
    End Sub

    ''' <summary>
    ''' Copies only the five base members; derived members such as Cancel or Completed are not
    ''' carried over, and a Nothing destination is ignored.
    ''' </summary>
    Public Sub CloneInto(destination As MyriadMediaEventArgsBase)
      If (destination IsNot Nothing) Then
        destination.MediaId = Me.MediaId
        destination.Action = Me.Action
        destination.ParamObject = Me.ParamObject
        destination.ParamString = Me.ParamString
        destination.ParamValue = Me.ParamValue
      End If
    End Sub

    ''' <summary>
    ''' With EmitDefaultValue False a 0 value is left out, so WriteMediaItem (0) is not written and
    ''' reads back as the default 0.
    ''' </summary>
    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)> _
    Public Property Action As ActionFlags

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)> _
    Public Property MediaId As Int64

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)> _
    Public Property ParamString As String

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)> _
    Public Property ParamValue As Int32

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property ParamObject As Object

    Public ReadOnly Property MediaItem As MediaItem
      Get
        ' Any other type in ParamObject, or none, gives Nothing rather than a cast error.
        If (TypeOf Me.ParamObject Is MediaItem) Then
          Return DirectCast(Me.ParamObject, MediaItem)
        Else
          Return Nothing
        End If
      End Get
    End Property

  End Class

  <Runtime.Serialization.DataContractAttribute()>
  Public Class MyriadMediaPreviewActionEventArgs
    Inherits MyriadMediaEventArgsBase

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(newAction As ActionFlags)
      MyBase.New(newAction)
    End Sub

    Public Sub New(id As Int32, newAction As ActionFlags)
      MyBase.New(id, newAction)
    End Sub

#Region "Members"

    ''' <summary>
    ''' Set by a handler of the preview event; since CloneInto does not copy it, it is lost when the
    ''' preview is turned into a MyriadMediaActionEventArgs.
    ''' </summary>
    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)> _
    Public Property Cancel As Boolean

#End Region

  End Class

  <Runtime.Serialization.DataContractAttribute()>
  Public Class MyriadMediaActionEventArgs
    Inherits MyriadMediaEventArgsBase

#Region "Constructors"

    Public Sub New()
    End Sub

    Public Sub New(newAction As ActionFlags)
      MyBase.New(newAction)
    End Sub

    Public Sub New(id As Int32, newAction As ActionFlags)
      MyBase.New(id, newAction)
    End Sub

    Public Sub New(item As MediaItem, newAction As ActionFlags)
      MyBase.New(item, newAction)
    End Sub

    Public Sub New(fromPreviewArgs As MyriadMediaPreviewActionEventArgs)
      ' Takes the action, id and parameters from the preview; Completed, Flags and StationId keep
      ' their initial values of True, 0 and -1.
      fromPreviewArgs.CloneInto(Me)
    End Sub

    Public Overrides Function ToString() As String
      ' Gives the action name followed by the id, for example an action of ItemDeleted on media 42
      ' produces "ItemDeleted 42".
      Return $"{Me.Action} {Me.MediaId.ToString}"
    End Function

#End Region

#Region "Members"

    ''' <summary>
    ''' EmitDefaultValue drops False, so only a True value is written.
    ''' </summary>
    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property Completed As Boolean = True

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property Flags As Integer = 0

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <ComponentModel.DefaultValue(-1)>
    Public Property StationId As Integer = -1

#End Region

  End Class

#End Region

  Public Structure ReadItemCacheItem
    Public MediaItem As MediaItem
    Public CacheExpiryUtc As DateTime

    Public Sub New(item As MediaItem)
      Me.MediaItem = item
      ' The entry is meant to count as current for one second after it is built, measured in UTC.
      Me.CacheExpiryUtc = DateTime.UtcNow.AddSeconds(1)
    End Sub
  End Structure

#Region "Media Items and Files"

  Public Class MediaItemLengthLastModified
    Public Property TotalLength As TimeSpan
    Public Property LastModifiedUtc As DateTime?
  End Class

#End Region

#Region "Media Item Reading"

  ''' <summary>
  ''' Pairs a requested id with the item read for it; the one-argument constructor leaves MediaItem
  ''' Nothing until the read fills it.
  ''' </summary>
  Private Class ReadItemsClass
    Public MediaId As Int32
    Public MediaItem As MediaItem

    Public Sub New(id As Int32)
      Me.MediaId = id
    End Sub

    Public Sub New(id As Int32, item As MediaItem)
      Me.MediaId = id
      Me.MediaItem = item
    End Sub

  End Class

  Public Class ReadMediaItemFileInfoResult
    Inherits ResultBase

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Success constructor: stores the file's time and size; the other constructors leave
    ''' LastModifiedUtc Nothing.
    ''' </summary>
    Public Sub New(lastModifiedUtc As DateTime, fileSizeBytes As Int64)
      Me.LastModifiedUtc = lastModifiedUtc
      Me.FileSizeBytes = fileSizeBytes
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
      MyBase.New(failMessage, ex)
    End Sub

    Public LastModifiedUtc As DateTime?
    Public FileSizeBytes As Int64

  End Class

#End Region

#Region "Media Item Writing"

  Public Class WriteMultipleFieldsClass
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _HasFirstReleaseYear As Boolean = False
    Private _FirstReleaseYear As Short = 0

    ''' <summary>
    ''' Start offset, in seconds, of the MediaCopyright row the copyright changes are written to;
    ''' 0 is the item's first.
    ''' </summary>
    Public Property StartOffset As Double

    Public Property HasFirstReleaseYear As Boolean
      Get
        Return _HasFirstReleaseYear
      End Get
      Set(value As Boolean)
        ' Events are raised only on a real change, so setting the same value twice stays silent.
        If (_HasFirstReleaseYear.Equals(value) = False) Then
          _HasFirstReleaseYear = value
          Me.NotifyPropertyChanged("HasFirstReleaseYear")
          ' HasItemChanges reads this flag, so listeners bound to it are told too.
          Me.NotifyPropertyChanged("HasItemChanges")
        End If
      End Set
    End Property

    Public Property FirstReleaseYear As Short
      Get
        Return _FirstReleaseYear
      End Get
      Set(value As Short)
        If (_FirstReleaseYear.Equals(value) = False) Then
          _FirstReleaseYear = value
          ' A positive year switches the flag on through its property, raising its events; setting
          ' the year back to 0 leaves the flag as it was.
          If (_FirstReleaseYear > 0) Then Me.HasFirstReleaseYear = True
          Me.NotifyPropertyChanged("FirstReleaseYear")
        End If
      End Set
    End Property

    Private _HasISRC As Boolean = False
    Private _ISRC As String = ""

    Public Property HasISRC As Boolean
      Get
        Return _HasISRC
      End Get
      Set(value As Boolean)
        If (_HasISRC.Equals(value) = False) Then
          _HasISRC = value
          Me.NotifyPropertyChanged("HasISRC")
          ' HasCopyrightChanges returns this flag, so its listeners are notified as well.
          Me.NotifyPropertyChanged("HasCopyrightChanges")
        End If
      End Set
    End Property

    Public Property ISRC As String
      Get
        Return _ISRC
      End Get
      Set(value As String)
        ' A Nothing current value is always replaced, which avoids calling Equals on Nothing.
        If (_ISRC Is Nothing) OrElse (_ISRC.Equals(value) = False) Then
          _ISRC = value
          ' VB string comparison treats Nothing like "", so only a non-empty ID turns HasISRC on;
          ' clearing the ID never turns it off.
          If (_ISRC > "") Then Me.HasISRC = True
          Me.NotifyPropertyChanged("ISRC")
        End If
      End Set
    End Property

    Private _HasMusicBrainzId As Boolean = False
    Private _MusicBrainzId As String = ""

    Public Property HasMusicBrainzId As Boolean
      Get
        Return _HasMusicBrainzId
      End Get
      Set(value As Boolean)
        If (_HasMusicBrainzId.Equals(value) = False) Then
          _HasMusicBrainzId = value
          Me.NotifyPropertyChanged("HasMusicBrainzId")
          Me.NotifyPropertyChanged("HasCopyrightChanges")
        End If
      End Set
    End Property

    Public Property MusicBrainzId As String
      Get
        Return _MusicBrainzId
      End Get
      Set(value As String)
        If (_MusicBrainzId Is Nothing) OrElse (_MusicBrainzId.Equals(value) = False) Then
          _MusicBrainzId = value
          ' As for ISRC, a non-empty ID sets the flag, and emptying it leaves the flag alone.
          If (_MusicBrainzId > "") Then Me.HasMusicBrainzId = True
          Me.NotifyPropertyChanged("MusicBrainzId")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Builds a summary of the flagged fields only, each with a leading space; for example HasISRC
    ''' with ISRC "ABC" and no other flags gives " ISRC: ABC", and no flags give "".
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim ret As String = ""
      If (Me.HasFirstReleaseYear) Then
        ret &= String.Format(My.Resources.DatabaseResources.SpaceYearColon0Text, Me.FirstReleaseYear.ToString)
      End If
      If Me.HasISRC Then
        ret &= " ISRC: " & Me.ISRC
      End If
      If Me.HasMusicBrainzId Then
        ret &= " MBID: " & Me.MusicBrainzId
      End If
      Return ret
    End Function

    Public ReadOnly Property HasItemChanges As Boolean
      Get
        ' Reads the flags, not the values, so a field whose value is empty but whose flag is set
        ' still counts as a change.
        Return (_HasFirstReleaseYear Or _HasISRC Or _HasMusicBrainzId)
      End Get
    End Property

    Public ReadOnly Property HasCopyrightChanges As Boolean
      Get
        Return _HasISRC
      End Get
    End Property

  End Class

#Region "Items read classes"

  Public Class ReadItemStatusResult
    Public MediaId As Integer

    Public ItemTitle As String
    Public ItemStatus As MediaItem.ItemStatusFlags
    Public ItemStatusReference As String
    Public TotalLength As TimeSpan
    ''' <summary>
    ''' Date and time (UTC), truncated to the nearest second, when the media item was last modified.
    ''' </summary>
    Public LastModifiedUtc As DateTime

    Public Overrides Function ToString() As String
      ' Fills six placeholders in the resource text; the time is formatted to whole seconds, in
      ' line with the truncation noted on LastModifiedUtc.
      Return String.Format(My.Resources.DatabaseResources.MediaId0Title1Status2Reference3Length4LastModified5ColonText,
                           Me.MediaId, Me.ItemTitle, Me.ItemStatus.ToString, Me.ItemStatusReference, Me.TotalLength.ToString, Me.LastModifiedUtc.ToString("yyyy-MM-dd HH:mm:ss"))
    End Function

  End Class

  Public Class DeletedItemInfo
    Public Property DeletionDateUtc As Date
    Public Property SimpleTitle As String
    Public Property Path As String
  End Class

#End Region

#End Region

#Region "Media Item file import and export"

  Public Class ImportMediaListParams
    Inherits ImportItemBase

    Public Items As MediaList
    Public HookMode As Boolean
    Public SilentMode As Boolean
    Public SetFileTemporaryAttribute As Boolean
    Public ItemTitleOverride As String = ""
    Public ItemDescriptionOverride As String = ""

    ''' <summary>
    ''' Returns the MediaItem that was created.
    ''' </summary>
    Public ResultingMediaItem As MediaItem

  End Class

  Public Class ExportFileParams

    Public Progress As ProgressClass
    Public Item As MediaItem
    ''' <summary>
    ''' An optional list of ad lines to be included in the export to the transmission mixer.
    ''' </summary>
    Public ItemAdvertLines As List(Of Adverts.AdvertLine)

    Public FutureMoves As List(Of FutureMoves.MediaItemFutureMove)
    Public AudioFormat As AudioFormat
    Public WriteHistory As Boolean = True


    ''' <summary>
    ''' The default 0 means no options; options combine bitwise, for example PreventCallbacks Or
    ''' ExportCueFile is &amp;HC000.
    ''' </summary>
    Public Overridable Property Flags As ExportFlags = ExportFlags.SimpleExport

    <Flags()>
    Public Enum ExportFlags As Integer
      SimpleExport = 0
      PreventCallbacks = &H4000
      ExportCueFile = &H8000
      UseMyriadAttributes = &H10000
    End Enum

  End Class

  Public Class ExportTransportFileParams
    Inherits ExportFileParams

    Public ExtraFiles() As String

    ''' <summary>
    ''' Nullable so that leaving it Nothing is distinct from choosing any CompressionLevel value.
    ''' </summary>
    Public CompressionLevel As IO.Compression.CompressionLevel?

  End Class

#End Region

  ''' <summary>
  ''' Serialized form of a media range's settings; FillFromMediaRange and SetIntoMediaRange convert
  ''' between it and MediaRangeSettings.
  ''' </summary>
  <Runtime.Serialization.DataContractAttribute()>
  Private Class MediaRangeDbSettings

#Region "Stored Members"

    Public Sub New()
      Me.NormaliseMode = NormaliseModeEnum.Off
      ' -999 dB is the marker that no decibel level is held, so SetIntoMediaRange works the level
      ' out from this 63 percent instead.
      Me.NormaliseLevel = 63
      Me.NormaliseLeveldB = -999
      Me.RecycleHours = 24

    End Sub

    ''' <summary>
    ''' Defaults are set first, so a Nothing range leaves the same values as the parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(fromRange As MediaRangeSettings)
      Me.NormaliseMode = NormaliseModeEnum.Off
      Me.NormaliseLevel = 63
      Me.NormaliseLeveldB = -999
      Me.RecycleHours = 24
      Me.FillFromMediaRange(fromRange)

    End Sub

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <ComponentModel.DefaultValue(NormaliseModeEnum.Off)>
    <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
    Public Property NormaliseMode As NormaliseModeEnum

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <ComponentModel.DefaultValue(63.0F)>
    <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
    Public Property NormaliseLevel As Single

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <ComponentModel.DefaultValue(-999.0R)>
    <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
    Public Property NormaliseLeveldB As Double

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
    Public Property BackColor As Windows.Media.Color?

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
    Public Property TextColor As Windows.Media.Color?

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
    Public Property UseRecycleOverride As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <ComponentModel.DefaultValue(1)>
    <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
    Public Property RecycleHours As Integer

#End Region

    Public Sub FillFromMediaRange(source As MediaRangeSettings)
      If (source IsNot Nothing) Then
        With source
          Me.NormaliseMode = .Normalisation.Mode
          ' DatabaseLevels mode stores the marker pair 63 and -999; any other mode keeps the
          ' range's dB level and a whole-number percentage derived from it.
          Select Case Me.NormaliseMode
            Case NormaliseModeEnum.DatabaseLevels
              Me.NormaliseLevel = 63
              Me.NormaliseLeveldB = -999
            Case Else
              Me.NormaliseLeveldB = .Normalisation.LeveldB
              Me.NormaliseLevel = Math.Round(MultimediaApi.ConvertDecibelsToPercentage(.Normalisation.LeveldB), 0)
          End Select
          Me.BackColor = .BackColor
          Me.TextColor = .TextColor
          Me.UseRecycleOverride = .UseRecycleOverride
          Me.RecycleHours = .RecycleHours
        End With
      End If
    End Sub

    Public Sub SetIntoMediaRange(dest As MediaRangeSettings)
      If (dest IsNot Nothing) Then
        With dest
          ' Only a level above the -999 marker is copied as it is; at the marker, for example
          ' after a DatabaseLevels fill, the dB level is derived from NormaliseLevel and rounded
          ' to one decimal place.
          If (Me.NormaliseLeveldB > -999) Then
            .Normalisation.LeveldB = Me.NormaliseLeveldB
          Else
            .Normalisation.LeveldB = Math.Round(MultimediaApi.ConvertPercentageToDecibels(Me.NormaliseLevel), 1)
          End If
          ' The mode is copied whatever the level, so a range in DatabaseLevels mode still gets
          ' the dB level derived from 63 percent.
          .Normalisation.Mode = Me.NormaliseMode
          .BackColor = Me.BackColor
          .TextColor = Me.TextColor
          .UseRecycleOverride = Me.UseRecycleOverride
          .RecycleHours = Me.RecycleHours
        End With
      End If
    End Sub

  End Class

End Class
