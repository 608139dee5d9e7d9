Imports System.Collections.ObjectModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Partial Public Class MediaItem
  Implements INotifyPropertyChanged

  Public Shared Function GetEndingFromString(ByVal newValue As String, descriptionType As ItemDescriptionTypeEnum) As MediaEndingEnum
    ' newValue must not be Nothing. Matching is case-insensitive, so "slow fade" gives SlowFade,
    ' and anything unlisted, including "", gives None.
    Select Case newValue.ToUpper
      Case "SF", "SLOW", "SLOW FADE", "SLOW FADES", "SLOWFADE"
        'legacy DB values
        Return MediaEndingEnum.SlowFade

      Case "F", "FADE", "FADES"
        'legacy DB values
        Return MediaEndingEnum.Fade

      Case "S", "SUST", "SUSTAIN"
        'legacy DB values
        Return MediaEndingEnum.Sustain

      Case "E", "END", "ENDS"
        'legacy DB values
        Return MediaEndingEnum.ToNext

      Case Else
        'not recognised
        Return MediaEndingEnum.None

    End Select
  End Function

  ''' <summary>
  ''' This is set from a media file extro time if the content is from media. If searching by external reference (nextgen) then the database will at some point (likely from a server rule) be updated with media data including an out cue.
  ''' Although zero will represent media, sometimes the outcue will be set specifically {-1} meaning the entire in to end
  ''' </summary>
  ''' <remarks></remarks>
  Public Property OutCue As String
    Get
      Return _OutCue
    End Get
    Set(ByVal value As String)
      ' Ordinal, case-sensitive comparison. A Nothing current value always counts as a change, so
      ' setting Nothing twice notifies twice.
      If _OutCue Is Nothing OrElse Not _OutCue.Equals(value) Then
        _OutCue = value
        NotifyPropertyChanged(NameOf(OutCue))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Json.NET calls ShouldSerialize&lt;Name&gt; by convention, so blank or whitespace-only cue
  ''' values are not written.
  ''' </summary>
  Public Function ShouldSerializeOutCue() As Boolean
    Return Not String.IsNullOrWhiteSpace(_OutCue)
  End Function

  ''' <summary>
  ''' Respond to cases where OutCue is set but where JSON schema does not use it, to avoid an arbitrary output of 0 for importing as a media item
  ''' </summary>
  <DataMember(Name:="OutCue", EmitDefaultValue:=False)>
  Private Property OutCueSerializer As String
    Get
      ' Returning Nothing with EmitDefaultValue False keeps blank cues out of data contract output
      ' as well.
      If Not ShouldSerializeOutCue() Then
        Return Nothing
      Else
        Return _OutCue
      End If
    End Get
    Set(ByVal value As String)
      ' Loading writes the field directly, so no PropertyChanged is raised during deserialisation.
      _OutCue = value
    End Set
  End Property

  <DataMember(EmitDefaultValue:=False)>
  Public Property StartDateTime As DateTime?
    Get
      Return _StartDateTime
    End Get
    Set(newValue As DateTime?)
      ' The value is truncated before the equality test, so values that differ only in the dropped
      ' part raise no notification. IsValidForNow is also notified because it reads this bound.
      If newValue.HasValue Then newValue = newValue.Value.Truncate(TimeSpan.FromSeconds(1)) 'remove microseconds
      If Not _StartDateTime.Equals(newValue) Then
        _StartDateTime = newValue
        NotifyPropertyChanged(NameOf(StartDateTime))
        NotifyPropertyChanged(NameOf(IsValidForNow))
      End If
    End Set
  End Property

  <DataMember(EmitDefaultValue:=False)>
  Public Property EndDateTime As DateTime?
    Get
      Return _EndDateTime
    End Get
    Set(newValue As DateTime?)
      If newValue.HasValue Then newValue = newValue.Value.Truncate(TimeSpan.FromSeconds(1)) 'remove microseconds
      If Not _EndDateTime.Equals(newValue) Then
        _EndDateTime = newValue
        NotifyPropertyChanged(NameOf(EndDateTime))
        NotifyPropertyChanged(NameOf(IsValidForNow))
      End If
    End Set
  End Property

  ''' <summary>
  ''' True if the item is valid now
  ''' </summary>
  ''' <param name="testDateTimeUtc">A UTC time for testing</param>
  ''' <returns></returns>
  Public Function IsValidForDateTime(testDateTimeUtc As DateTime?) As Boolean
    ' A missing test time never invalidates the item.
    If Not testDateTimeUtc.HasValue Then
      Return True
    End If
    ' ToUniversalTime leaves Utc values alone but treats Unspecified values as local time. Both
    ' bounds are inclusive, so a test time equal to the start or end is still valid.
    If StartDateTime IsNot Nothing AndAlso testDateTimeUtc < StartDateTime.Value.ToUniversalTime() Then
      Return False
    End If
    If EndDateTime IsNot Nothing AndAlso testDateTimeUtc > EndDateTime.Value.ToUniversalTime() Then
      Return False
    End If

    'if this is a container then only return valid if any children are valid... or if none of them are valid, it's a special case for infomercials
    Return If(ContentType = MediaContentTypesEnum.AtomicCollectionAsset AndAlso RequireAllRelatedMediaItemsToBeValid, ModGeneral.HasItems(GetSelfAndRelatedAsFlattened(Nothing, Nothing, Nothing, testDateTimeUtc, True)), True)
  End Function

  ''' <summary>
  ''' True if the item is valid now
  ''' </summary>
  ''' <returns></returns>
  Public ReadOnly Property IsValidForNow As Boolean
    Get
      ' Recomputed on each read. Only the StartDateTime and EndDateTime setters raise its change
      ' notification, so time passing raises none.
      Return IsValidForDateTime(DateTime.UtcNow)
    End Get
  End Property

  ''' <summary>
  ''' True only when every check passes. A missing station or time, a negative station, an item not
  ''' valid at that time, or a station with no scheduling entry all mean unrestricted.
  ''' </summary>
  Public Function IsHourRestricted(hourRestrictionsStationId As Integer?, testDateTimeUtc As DateTime?) As Boolean
    'might need to change depending on whether item is current
    If Not hourRestrictionsStationId.HasValue OrElse Not testDateTimeUtc.HasValue Then Return False

    'no restrictions if we are checking for a station that everything is allowed (-1)
    If hourRestrictionsStationId < 0 Then Return False

    'no restrictions if the item itself is no longer valid
    If Not IsValidForDateTime(testDateTimeUtc) Then Return False

    'no restrictions if we can't find any
    If _ItemScheduling Is Nothing Then Return False

    'if we can find a specific scheduling rule then use that itemscheduling
    Dim itemScheduling As MediaItemScheduling = Nothing
    If Not _ItemScheduling.TryGetValue(hourRestrictionsStationId.Value, itemScheduling) Then
      Return False
    End If

    'test for a restriction here  and only return true if it is restricted
    Return itemScheduling.IsHourRestricted(testDateTimeUtc.Value)

  End Function

  <DataMember(EmitDefaultValue:=False)>
  Public Property DeleteDateTime As DateTime?
    Get
      Return _DeleteDateTime
    End Get
    Set(newValue As DateTime?)
      ' Unlike the start and end bounds, this value is not truncated, so any difference counts as
      ' a change.
      If Not _DeleteDateTime.Equals(newValue) Then
        _DeleteDateTime = newValue
        NotifyPropertyChanged(NameOf(DeleteDateTime))
      End If
    End Set
  End Property

  <DataMember(EmitDefaultValue:=False)>
  Public Property CreatedDateTime As DateTime?
    Get
      Return _CreatedDateTime
    End Get
    Set(newValue As DateTime?)
      If Not _CreatedDateTime.Equals(newValue) Then
        _CreatedDateTime = newValue
        NotifyPropertyChanged(NameOf(CreatedDateTime))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The wire name differs from the property name, so the property can be renamed freely but this
  ''' Name must stay for existing data to load.
  ''' </summary>
  <DataMember(EmitDefaultValue:=False, Name:="LastModDateTime")>
  Public Property LastModifiedDateTime As DateTime?
    Get
      Return _LastModifiedDateTime
    End Get
    Set(newValue As DateTime?)
      If Not _LastModifiedDateTime.Equals(newValue) Then
        _LastModifiedDateTime = newValue
        NotifyPropertyChanged(NameOf(LastModifiedDateTime))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Usually a UTC time of the most recent play in the past 6 weeks. May be used to eliminate recently played items from playlists. Not always set. Should not be assumed to be present.
  ''' </summary>
  ''' <remarks></remarks>
  <DataMember(EmitDefaultValue:=False, Name:="RecentPlayDateTime")>
  Public Property MostRecentPlayDateTimeUtc As DateTime?
    Get
      Return _MostRecentPlayDateTimeUtc
    End Get
    Set(newValue As DateTime?)
      ' While no value is held, every assignment notifies, including assigning Nothing.
      If Not _MostRecentPlayDateTimeUtc.HasValue OrElse Not _MostRecentPlayDateTimeUtc.Equals(newValue) Then
        _MostRecentPlayDateTimeUtc = newValue
        NotifyPropertyChanged(NameOf(MostRecentPlayDateTimeUtc))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The track title id
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember(EmitDefaultValue:=False, Name:="TitleId")>
  Public Property ItemTitleId As Integer
    Get
      Return _ItemTitleId
    End Get
    Set(newValue As Integer)
      If Not _ItemTitleId.Equals(newValue) Then
        _ItemTitleId = newValue
        NotifyPropertyChanged(NameOf(ItemTitleId))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The track title name
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember(EmitDefaultValue:=False, Name:="Title")>
  Public Property ItemTitle As String
    Get
      Return _ItemTitle
    End Get
    Set(newValue As String)
      ' Summary is notified because ToString reads ItemTitle.
      If _ItemTitle Is Nothing OrElse Not _ItemTitle.Equals(newValue) Then
        _ItemTitle = newValue
        NotifyPropertyChanged(NameOf(ItemTitle))
        NotifyPropertyChanged(NameOf(Summary))
      End If
    End Set
  End Property

  <DataMember(EmitDefaultValue:=False)>
  Public Property AlbumId As Integer
    Get
      Return _AlbumId
    End Get
    Set(newValue As Integer)
      If Not _AlbumId.Equals(newValue) Then
        _AlbumId = newValue
        NotifyPropertyChanged(NameOf(AlbumId))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The album title name
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember(EmitDefaultValue:=False)>
  Public Property AlbumTitle As String
    Get
      Return _AlbumTitle
    End Get
    Set(newValue As String)
      If _AlbumTitle Is Nothing OrElse Not _AlbumTitle.Equals(newValue) Then
        _AlbumTitle = newValue
        NotifyPropertyChanged(NameOf(AlbumTitle))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Adds, removes and replacements raise this. Renaming an artist inside the collection raises
  ''' nothing here.
  ''' </summary>
  Private Sub _Artists_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Artists.CollectionChanged
    NotifyPropertyChanged(NameOf(Artists))
    NotifyPropertyChanged(NameOf(ArtistNames))
    NotifyPropertyChanged(NameOf(ItemSubTitle))
  End Sub

  ''' <summary>
  ''' An array of one or more artists
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember(EmitDefaultValue:=False)>
  Public Property Artists As ObservableCollection(Of ArtistInfo)
    Get
      ' The getter never returns Nothing and creates an empty collection on first read. Internal
      ' code reads _Artists to avoid creating one.
      If _Artists Is Nothing Then
        _Artists = New ObservableCollection(Of ArtistInfo)
      End If
      Return _Artists
    End Get
    Set(newValue As ObservableCollection(Of ArtistInfo))
      ' ObservableCollection compares by reference, so assigning the same instance is ignored even
      ' if its contents differ.
      If _Artists Is Nothing OrElse Not _Artists.Equals(newValue) Then
        _Artists = newValue
        NotifyPropertyChanged(NameOf(Artists))
        NotifyPropertyChanged(NameOf(ArtistNames))
        NotifyPropertyChanged(NameOf(ItemSubTitle))
      End If
    End Set
  End Property

  ''' <summary>
  '''The artists array isn't serialised if it is empty
  ''' </summary>
  ''' <remarks></remarks>
  Public Function ShouldSerializeArtists() As Boolean
    ' An empty collection is not written, and when it is omitted the getter supplies an empty one
    ' on load.
    Return _Artists IsNot Nothing AndAlso _Artists.Count > 0
  End Function

  Public Function HasArtist(artistId As Integer) As Boolean
    If _Artists Is Nothing Then Return False
    ' Matches by id only. After ClearTitleAndArtistIds, every artist has id 0.
    Return _Artists.Any(Function(artist) artist.ArtistId = artistId)
  End Function

  ''' <summary>
  ''' Join the names of the given artists (if any) with commas, or return an empty string
  ''' </summary>
  Public Shared Function GetArtistNames(artists As ObservableCollection(Of ArtistInfo)) As String
    If artists IsNot Nothing Then
      ' A VB string comparison treats Nothing as "", so this drops both Nothing and empty names.
      ' "A", "", "B" gives "A, B".
      Return String.Join(", ", artists.Where(Function(artist) artist.ArtistName > "").Select(Function(artist) artist.ArtistName).ToArray)
    Else
      Return ""
    End If
  End Function

  Public Overridable ReadOnly Property ArtistNames As String
    Get
      Return GetArtistNames(_Artists)
    End Get
  End Property

  ''' <summary>
  ''' Add another artist, which may already exist in the collection. It might not have an id but if it does and is already present then it will not be added again.
  ''' </summary>
  ''' <param name="id"></param>
  ''' <param name="name"></param>
  ''' <remarks></remarks>
  Public Sub AddArtist(id As Integer, name As String)
    AddArtist(New ArtistInfo(id, name))
  End Sub

  Public Sub AddArtist(id As Integer, name As String, verified As Integer?)
    AddArtist(New ArtistInfo(id, name, verified))
  End Sub

  Public Sub AddArtist(newArtist As ArtistInfo)
    If newArtist IsNot Nothing Then
      ' Duplicates are detected by case-sensitive name only. The same name with another id is not
      ' added, and different names with the same id both are.
      If Not Artists.Where(Function(artist) artist.ArtistName IsNot Nothing AndAlso artist.ArtistName.Equals(newArtist.ArtistName)).Select(Function(artist) artist).Any Then
        Artists.Add(newArtist)
        NotifyPropertyChanged(NameOf(ItemSubTitle))
        NotifyPropertyChanged(NameOf(Summary))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Artist entries are kept and only their ids are zeroed in place, which raises no
  ''' CollectionChanged. Title and album ids go through their setters and notify.
  ''' </summary>
  Public Sub ClearTitleAndArtistIds()
    ItemTitleId = 0
    If _Artists IsNot Nothing Then
      For Each artist As ArtistInfo In _Artists
        artist.ArtistId = 0
      Next
    End If
    AlbumId = 0
  End Sub

  ''' <summary>
  ''' Return the forced sub title if set, otherwise the artist names
  ''' If a track does not have an artist if returns an empty string
  ''' This can be overridden in a derived object to provide custom Artist type display behaviors
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable ReadOnly Property ItemSubTitle As String
    Get
      ' A forced subtitle wins over the artists. DisplayBy is not applied here; ToString and
      ' SimpleTitle apply it on top.
      If _ForceItemSubTitle > "" Then
        Return _ForceItemSubTitle
      Else
        ' Every item type takes this branch.
        Select Case _ItemType
          Case Else
            If _Artists IsNot Nothing Then
              Return String.Join(", ", _Artists.Where(Function(artist) artist.ArtistName > "").Select(Function(artist) artist.ArtistName).ToArray)
            Else
              Return ""
            End If

        End Select


      End If
    End Get
  End Property

  ''' <summary>
  ''' Overrides the item sub title if set
  ''' </summary>
  <DataMember(EmitDefaultValue:=False)>
  Public Property ForceItemSubTitle As String
    Get
      Return _ForceItemSubTitle
    End Get
    Set(newValue As String)
      If _ForceItemSubTitle Is Nothing OrElse Not _ForceItemSubTitle.Equals(newValue) Then
        _ForceItemSubTitle = newValue
        NotifyPropertyChanged(NameOf(ForceItemSubTitle))
        NotifyPropertyChanged(NameOf(ItemSubTitle))
        NotifyPropertyChanged(NameOf(Summary))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Item description. By figure 1 for IMA5 this is most likely limited to 512 characters and should not carry CRLFs.
  ''' </summary>
  Public Property ItemDescription As String
    Get
      Return _ItemDescription
    End Get
    Set(value As String)
      If _ItemDescription Is Nothing OrElse Not _ItemDescription.Equals(value) Then
        _ItemDescription = value
        NotifyPropertyChanged(NameOf(ItemDescription))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same pattern as OutCue: the public property carries no DataMember and is written through
  ''' ItemDescriptionSerializer under the same name, only when not blank.
  ''' </summary>
  Public Function ShouldSerializeItemDescription() As Boolean
    Return Not String.IsNullOrWhiteSpace(_ItemDescription)
  End Function

  ''' <summary>
  ''' By figure 1, for IMA5 this is limited to 512 characters and should not carry CRLFs. It is a free format field, generally used for metadata import but may be set here if free text is required. Do not use CRLF.
  ''' </summary>
  <DataMember(Name:="ItemDescription", EmitDefaultValue:=False)>
  Private Property ItemDescriptionSerializer As String
    Get
      If Not ShouldSerializeItemDescription() Then
        Return Nothing
      Else
        Return _ItemDescription
      End If
    End Get
    Set(ByVal value As String)
      _ItemDescription = value
    End Set
  End Property

  ''' <summary>
  ''' Overrides the item title if set
  ''' </summary>
  Public Property DisplayAs As String
    Get
      Return _DisplayAs
    End Get
    Set(newValue As String)
      If _DisplayAs Is Nothing OrElse Not _DisplayAs.Equals(newValue) Then
        _DisplayAs = newValue
        NotifyPropertyChanged(NameOf(DisplayAs))
        NotifyPropertyChanged(NameOf(Summary))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Blank overrides are neither written nor, through the &gt; "" tests in ToString, applied.
  ''' </summary>
  Public Function ShouldSerializeDisplayAs() As Boolean
    Return Not String.IsNullOrWhiteSpace(_DisplayAs)
  End Function

  ''' <summary>
  ''' If set then display this name instead of the item title
  ''' </summary>
  <DataMember(Name:="DisplayAs", EmitDefaultValue:=False)>
  Private Property DisplayAsSerializer As String
    Get
      If Not ShouldSerializeDisplayAs() Then
        Return Nothing
      Else
        Return _DisplayAs
      End If
    End Get
    Set(ByVal value As String)
      _DisplayAs = value
    End Set
  End Property

  ''' <summary>
  ''' If set then display this name instead of the item subtitle (such as the artist name)
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DisplayBy As String
    Get
      Return _DisplayBy
    End Get
    Set(newValue As String)
      If _DisplayBy Is Nothing OrElse Not _DisplayBy.Equals(newValue) Then
        _DisplayBy = newValue
        NotifyPropertyChanged(NameOf(DisplayBy))
        NotifyPropertyChanged(NameOf(ItemSubTitle))
        NotifyPropertyChanged(NameOf(Summary))
      End If
    End Set
  End Property
  Public Function ShouldSerializeDisplayBy() As Boolean
    Return Not String.IsNullOrWhiteSpace(_DisplayBy)
  End Function

  ''' <summary>
  ''' If set then display this name instead of the item subtitle (such as the artist name)
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember(Name:="DisplayBy", EmitDefaultValue:=False)>
  Private Property DisplayBySerializer As String
    Get
      If Not ShouldSerializeDisplayBy() Then
        Return Nothing
      Else
        Return _DisplayBy
      End If
    End Get
    Set(ByVal value As String)
      _DisplayBy = value
    End Set
  End Property


  ''' <summary>
  ''' Display item details from fields either for media or today's music
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Summary As String
    Get
      Return ToString()
    End Get
  End Property

  ''' <summary>
  ''' Display item details from fields either for media or today's music
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ToString() As String

    Dim strTitle As String = ItemTitle
    If _DisplayAs > "" Then
      'use override title if it is set
      strTitle = _DisplayAs
    End If

    Dim strArtist As String = ItemSubTitle
    If _DisplayBy > "" Then
      'use override subtitle if it is set
      strArtist = _DisplayBy
    End If

    Dim _totalIdString As String = _MediaId.ToString
    ' When _MediaId is -4, ExternalReference is shown in place of the numeric id.
    If _MediaId = (-4) Then 'if it is a nextgen track
      _totalIdString = ExternalReference
    End If

    ' For id 123, title "Song" and artist "Band", this gives 123 : "Song" - "Band".
    If strArtist > "" Then
      Return (String.Format("{0} : ""{1}"" - ""{2}""", _totalIdString.ToString, strTitle, strArtist)).Trim
    Else
      Return (String.Format("{0} : ""{1}""", _totalIdString.ToString, strTitle)).Trim
    End If

  End Function

  ''' <summary>
  ''' Display item details in Artist - Title format
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function SimpleTitle(useDisplayAs As Boolean) As String
    'tidied up and simplified from 1999

    Dim strTitle As String = ItemTitle

    ' And evaluates both sides. The output puts the title first, as "Song - Band", or just "Song"
    ' when there is no artist.
    If useDisplayAs And _DisplayAs > "" Then
      'use override title if it is set
      strTitle = _DisplayAs
    End If

    Dim strArtist As String = ItemSubTitle

    If useDisplayAs And _DisplayBy > "" Then
      'use override subtitle if it is set
      strArtist = _DisplayBy
    End If

    If strArtist > "" Then
      Return (String.Format("{0} - {1}", strTitle, strArtist)).Trim
    Else
      Return (String.Format("{0}", strTitle)).Trim
    End If
  End Function

  ''' <summary>
  ''' The total duration of this item
  ''' Currently the value is not modified if the Medialength has been set
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property TotalLength As TimeSpan
    Get
      Return _TotalLength
    End Get
    Set(value As TimeSpan)
      If value <> _TotalLength Then
        _TotalLength = value

        ' Without a range, a full one is created from zero to the length, floored at zero, so -5s
        ' gives 0..0. Going through the MediaLength property runs CheckTimings and raises its
        ' notification.
        If _MediaLength Is Nothing Then
          'this will automatically set the range
          MediaLength = New MediaTiming(TimeSpan.Zero, _TotalLength.Max(TimeSpan.Zero))
        Else

          'and then constrain if neccessary
          If _MediaLength.Start > _TotalLength Then
            _MediaLength.Start = _TotalLength.Max(TimeSpan.Zero)
          End If

          If _MediaLength.End > _TotalLength Then
            _MediaLength.End = _TotalLength.Max(TimeSpan.Zero)
          End If
        End If

        NotifyPropertyChanged(NameOf(TotalLength))
        NotifyPropertyChanged(NameOf(HasLength))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The total duration of this item
  ''' Currently the value is not modified if the Medialength has been set
  ''' </summary>
  <JsonProperty(DefaultValueHandling:=DefaultValueHandling.Include, NullValueHandling:=NullValueHandling.Include)>
  <DataMember(Name:="TotalLength", EmitDefaultValue:=True, Order:=10)>
  Private Property TotalLengthSerializer As TimeSpan
    Get
      Return _TotalLength
    End Get
    Set(value As TimeSpan)
      'we don't run the TotalLength setter otherwise, because we the MediaLength range either gets destroyed or will be correct when loading from Json
      _TotalLength = value
    End Set
  End Property

  ''' <summary>
  ''' Only true if the total media duration is greater than zero
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property HasLength As Boolean
    Get
      ' Strictly positive. A zero or negative length counts as no length.
      Return _TotalLength.TotalMilliseconds > 0
    End Get
  End Property

  ''' <summary>
  ''' True if the item has a length or (for a RelatedMediaItems parent) has related media items.
  ''' for some content it might also have a shared library file with a length, but this is not tested for here
  ''' </summary>
  Public ReadOnly Property HasPlayableContent As Boolean
    Get
      Select Case _ContentType
        Case MediaContentTypesEnum.CAProd,
            MediaContentTypesEnum.SharedLibraryFile,
            MediaContentTypesEnum.ResponseContent,
            MediaContentTypesEnum.LegacyWave,
            MediaContentTypesEnum.LegacyLiveTrack,
            MediaContentTypesEnum.Image
          Return TotalLength <> TimeSpan.Zero AndAlso TotalLength > TimeSpan.Zero

        Case MediaContentTypesEnum.ExternalAudioReference,
            MediaContentTypesEnum.ExternalAudioWithCustomXFade,
            MediaContentTypesEnum.AtomicCollectionAsset,
            MediaContentTypesEnum.ScriptedCollectionAsset
          Return RelatedMediaItems.Count > 0

        Case MediaContentTypesEnum.Command
          ' A command is playable only with non-blank CommandText.
          Return Not String.IsNullOrWhiteSpace(CommandText)

        Case Else
          Return False
      End Select
    End Get
  End Property

  ''' <summary>
  ''' True if this content should have media start and end times
  ''' </summary>
  Public ReadOnly Property ShouldHaveMediaLength As Boolean
    Get
      Select Case _ContentType
        Case MediaContentTypesEnum.CAProd,
        MediaContentTypesEnum.SharedLibraryFile
          Return TotalLength <> TimeSpan.Zero AndAlso TotalLength > TimeSpan.Zero
        Case MediaContentTypesEnum.ExternalAudioReference,
            MediaContentTypesEnum.ExternalAudioWithCustomXFade,
            MediaContentTypesEnum.AtomicCollectionAsset,
            MediaContentTypesEnum.ScriptedCollectionAsset
          Return True 'children have media start and ends
        Case MediaContentTypesEnum.Command
          Return False
        Case MediaContentTypesEnum.ResponseContent,
            MediaContentTypesEnum.LegacyWave,
            MediaContentTypesEnum.LegacyLiveTrack,
            MediaContentTypesEnum.Image,
            MediaContentTypesEnum.Video
          Return True
        Case Else
          Return False
      End Select
    End Get
  End Property


  ''' <summary>
  ''' Watch for any MediaTiming property changes, recalculate current and change the TotalDuration, and foward any events.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks>only handles listening to MediaTiming property changed events for Intro, Extro and Hook as these are the only exposure the 
  ''' MediaItem has to MediaTiming. Some user controls will ask for the MediaLength. They'll need to see any changes in the internal values.
  ''' </remarks>
  Private Sub MediaTiming_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaLength.PropertyChanged, _Extro.PropertyChanged, _Intro.PropertyChanged, _Hook.PropertyChanged
    ' The sender is passed on so listeners can tell whether MediaLength, Intro, Extro or Hook
    ' changed.
    RaiseEvent MediaTimingPropertyChangedEvent(CType(sender, MediaTiming), e)
  End Sub

  ''' <summary>
  ''' Named in and out points in the media for this item
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks>By default media length only "takes" when a value other than the default is set</remarks>
  Public Property MediaLength As MediaTiming
    Get
      Return _MediaLength
    End Get
    Set(newValue As MediaTiming)
      ' MediaLength is replaced only when the new value is unequal. Setting Nothing still
      ' notifies, but CheckTimings runs only for a real timing.
      If _MediaLength Is Nothing OrElse Not _MediaLength.Equals(newValue) Then 'this includes the scenario for both being nothing
        _MediaLength = newValue
        If _MediaLength IsNot Nothing Then
          CheckTimings()
        End If
        NotifyPropertyChanged(NameOf(MediaLength))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Named in and out points in the media for this item. Only return something <> nothing if there are non-default settings
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks>Only return something <> nothing if there are non-default settings</remarks>
  <DataMember(Name:="MediaLength", EmitDefaultValue:=False, Order:=11)>
  Private Property MediaLengthSerializer As MediaTiming
    Get
      ' Omitted from output both when absent and when the timing has no non-default settings, so a
      ' default range is rebuilt from TotalLength on load.
      If _MediaLength Is Nothing Then
        Return Nothing
      Else
        If Not _MediaLength.HasSettings Then
          Return Nothing
        Else
          Return _MediaLength
        End If
      End If
    End Get
    Set(newValue As MediaTiming)
      ' Assigning the WithEvents field rewires the timing event handler, but this skips
      ' CheckTimings and raises no notification, so a loaded range is not re-checked against
      ' TotalLength.
      _MediaLength = newValue
    End Set
  End Property

End Class
