Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports System.Xml.Serialization
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports CsvHelper.Configuration.Attributes

<DataContract>
Partial Public Class MediaItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised only through NotifyPropertyChanged, which setters call when a value really changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Can be called by parent classes that subscribe to the period based PropertyChanged which derived classes must raise
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' Callers also pass the names of read-only properties that depend on the changed value
        ' (for example EffectiveContentType), so bindings to those refresh too.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Constructors"

    Public Sub New()
        ' All constructors reach this one, so every new item starts from the InitValues defaults.
        InitValues()
    End Sub

    ''' <summary>
    ''' Also called from OnDeserializingMethod: DataContractSerializer creates objects without
    ''' running constructors or field initializers, so the defaults are applied here by hand.
    ''' </summary>
    Private Sub InitValues()
        ContentType = MediaContentTypesEnum.Audio
        ItemType = MediaItemTypes.Music
        BackColor = DefaultBackColor
        TextColor = DefaultTextColor
        ' Starts with a negative total length; OnDeserializedMethod clamps it to zero when it
        ' builds a missing MediaLength.
        TotalLength = TimeSpan.FromSeconds(-1)
    End Sub

    Public Sub New(newMediaId As Integer)
        Me.New()
        ' Goes through the property, so a non-zero id raises MediaId and Summary notifications.
        MediaId = newMediaId
    End Sub

    Public Sub New(newMediaId As Integer, itemTitle As String, newTotalLength As TimeSpan)
        Me.New(newMediaId)
        ' Writes the backing fields directly, so title and length changes raise no notifications.
        ' The media length ends at the total length and the extro starts there, so a 3:30 track
        ' has MediaLength.End and Extro.Start both at 3:30.
        _MediaId = newMediaId
        _ItemTitle = itemTitle
        _TotalLength = newTotalLength
        _MediaLength.End = newTotalLength
        _Extro.Start = newTotalLength
    End Sub

    Public Sub New(newMediaId As Integer, itemTitle As String, artists As String(), newTotalLength As TimeSpan)
        Me.New(newMediaId, itemTitle, newTotalLength)
        ' A Nothing array adds no artists; each name is passed to AddArtist with 0 as its first
        ' argument.
        If artists IsNot Nothing Then
            For Each artist As String In artists
                AddArtist(0, artist)
            Next
        End If
    End Sub

    <OnDeserializing>
    Private Sub OnDeserializingMethod(context As StreamingContext)
        ' The timing fields are set to Nothing so OnDeserializedMethod can tell which timings the
        ' stream actually supplied.
        _DeserializingInProgress = True
        InitValues()
        _MediaLength = Nothing
        _Extro = Nothing
        _Intro = Nothing
        _Hook = Nothing
    End Sub

    <OnDeserialized>
    Friend Sub OnDeserializedMethod(context As StreamingContext)
        ' Fills in only what the stream left out, then recomputes timings once everything is
        ' present. Example: with no MediaLength and the InitValues total length of -1 second, Max
        ' gives zero, so MediaLength runs 0–0 and the Extro is a zero-length span at 0.
        _DeserializingInProgress = False
        If _MediaLength Is Nothing Then
            MediaLength = New MediaTiming(TimeSpan.Zero, ModGeneral.Max(_TotalLength, TimeSpan.Zero))
        End If
        If _Extro Is Nothing Then
            ' Must come after MediaLength is rebuilt, because the default extro is an empty span
            ' at the media end.
            Extro = New MediaTiming(_MediaLength.End, _MediaLength.End)
        End If
        If _Intro Is Nothing Then
            Intro = New MediaTiming
        End If
        If _Hook Is Nothing Then
            Hook = New MediaTiming
        End If
        If _Loops Is Nothing Then
            Loops = New ObservableCollection(Of MediaLoopTiming)
        End If
        If CustomFields Is Nothing Then
            CustomFields = New Dictionary(Of Integer, String)
        End If
        If _Copyright Is Nothing Then
            Copyright = New MediaCopyright
        End If
        UpdateTimingFromRelated()
        CheckTimings()
    End Sub

#End Region 'Constructors

#Region "Properties - Basic"

    ''' <summary>
    ''' True only between OnDeserializingMethod and OnDeserializedMethod.
    ''' </summary>
    Private _DeserializingInProgress As Boolean

    ''' <summary>
    ''' The Myriad's numeric identifier for the item
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(ByVal value As Integer)
            ' Assigning the current value does nothing; Summary listeners are also told because
            ' they depend on the id.
            If value <> _MediaId Then
                _MediaId = value
                NotifyPropertyChanged("MediaId")
                NotifyPropertyChanged("Summary")
            End If
        End Set
    End Property
    Private _MediaId As Integer

    ''' <summary>
    ''' Sometimes an item's identifier from another system is included for reference
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property CutId As String
        Get
            Return _CutId
        End Get
        Set(ByVal value As String)
            ' A Nothing current value always counts as a change; otherwise the comparison is
            ' ordinal and case-sensitive.
            If _CutId Is Nothing OrElse Not _CutId.Equals(value) Then
                _CutId = value
                NotifyPropertyChanged("CutId")
            End If
        End Set
    End Property
    Private _CutId As String = ""

    <DataMember(EmitDefaultValue:=False)>
    Public Property Guid As Guid
        Get
            Return _Guid
        End Get
        Set(ByVal value As Guid)
            If Not _Guid.Equals(value) Then
                _Guid = value
                NotifyPropertyChanged("Guid")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each item built by a constructor gets a fresh random Guid. A deserialized item takes the
    ''' stored one, and because EmitDefaultValue is False an empty Guid is never written.
    ''' </summary>
    Private _Guid As Guid = System.Guid.NewGuid

    ''' <summary>
    ''' Track changes to the media item for change detection (e.g. so a synchronisation doesn't override newer changes)
    ''' </summary>
    Public Property Revision As Integer
        Get
            Return _Revision
        End Get
        Set(value As Integer)
            If Not _Revision.Equals(value) Then
                _Revision = value
                NotifyPropertyChanged("Revision")
            End If
        End Set
    End Property
    Private _Revision As Integer

    ''' <summary>
    ''' Media file's internal voice/comment reference number
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ExternalReference As String
        Get
            Return _ExternalReference
        End Get
        Set(ByVal value As String)
            If _ExternalReference Is Nothing OrElse Not _ExternalReference.Equals(value) Then
                _ExternalReference = value
                NotifyPropertyChanged("ExternalReference")
            End If
        End Set
    End Property
    Private _ExternalReference As String

    ''' <summary>
    ''' Builds a reference from up to the first three letters of the Artist description,
    ''' upper-cased, followed by the MediaId. Example: the description "Jingle" with MediaId 1234
    ''' gives "JIN1234", and "Ad" gives "AD1234".
    ''' </summary>
    Public Function GetSuggestedExternalReference() As String
        Dim str As String
        str = Me.ItemTypeDescription(ItemDescriptionTypeEnum.Artist)
        ' VB compares Nothing as equal to "", so this is true only for non-empty text; an empty
        ' description leaves just the id.
        If str > "" Then
            If str.Length > 3 Then
                str = str.Substring(0, 3)
            End If
            str = str.ToUpper
        End If
        str = str & ToInvariantString(MediaId)
        Return str
    End Function

    ''' <summary>
    ''' The source reference of the item (e.g. A00123, BR090126-001)
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember(EmitDefaultValue:=False)>
    Public Property SourceReference As String
        Get
            Return _SourceReference
        End Get
        Set(ByVal value As String)
            If _SourceReference Is Nothing OrElse Not _SourceReference.Equals(value) Then
                _SourceReference = value
                NotifyPropertyChanged("SourceReference")
            End If
        End Set
    End Property
    Private _SourceReference As String

#End Region 'Properties - Basic

#Region "Properties - Media Type and Location"

    ''' <summary>
    ''' Type of media content
    ''' </summary>
    Public Property ContentType As MediaContentTypesEnum
        Get
            Return _ContentType
        End Get
        Set(ByVal value As MediaContentTypesEnum)
            ' Besides its own notification, a change refreshes EffectiveContentType and reruns
            ' UpdateTimingFromRelated, because related-item timings can depend on the content
            ' type.
            If Not _ContentType.Equals(value) Then
                _ContentType = value
                NotifyPropertyChanged("ContentType")
                NotifyPropertyChanged("EffectiveContentType")
                Me.UpdateTimingFromRelated()
            End If
        End Set
    End Property
    Private _ContentType As MediaContentTypesEnum = MediaContentTypesEnum.Audio

    <DataMember(Name:="ContentType", EmitDefaultValue:=False, Order:=0)>
    Private Property ContentTypeSerializer As MediaContentTypesEnum?
        Get
            ' Audio and None are both written as absent. On reading, an absent value leaves the
            ' Audio set by InitValues, so an item saved as None comes back as Audio.
            If _ContentType <> MediaContentTypesEnum.None AndAlso Me.ContentType <> MediaContentTypesEnum.Audio Then
                Return _ContentType
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As MediaContentTypesEnum?)
            ' An explicit null is also read as Audio.
            If value IsNot Nothing Then
                Me.ContentType = value
            Else
                Me.ContentType = MediaContentTypesEnum.Audio
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the effective content type, ie FadeToItem or MuteParts is resolved as Audio
    ''' </summary>
    Public ReadOnly Property EffectiveContentType As MediaContentTypesEnum
        Get
            ' Example: MuteParts resolves to Audio and MutePartsVideo to AudioAndVideo. A tempo
            ' type takes the effective type of the first related item, following that item's own
            ' rules, and falls back to Audio when there are no related items.
            Select Case _ContentType
                Case MediaContentTypesEnum.FadeToItem, MediaContentTypesEnum.MuteParts, MediaContentTypesEnum.FadeToItemMuteParts
                    Return MediaContentTypesEnum.Audio

                Case MediaContentTypesEnum.MutePartsVideo
                    Return MediaContentTypesEnum.AudioAndVideo

                Case MediaContentTypesEnum.UpTempo, MediaContentTypesEnum.DownTempo, MediaContentTypesEnum.SteadyTempo, MediaContentTypesEnum.AnyTempo
                    If _RelatedMediaItems IsNot Nothing AndAlso _RelatedMediaItems.Count > 0 Then
                        Return _RelatedMediaItems.First.EffectiveContentType
                    Else
                        Return MediaContentTypesEnum.Audio
                    End If
                Case Else
                    Return _ContentType
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Stays Unchecked until CheckContentExists runs or a value is assigned.
    ''' </summary>
    Private _ContentExists As ContentExistsEnum = ContentExistsEnum.Unchecked

    ''' <summary>
    ''' A per-instance switch that stops the two existence getters from reaching the file system; it
    ''' is not serialized.
    ''' </summary>
    <JsonIgnore>
    <IgnoreDataMember>
    Public InhibitAutoCheckContentExists As Boolean = False

    ''' <summary>
    ''' Flag indicating whether (or not) the media file exists in the media location
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Order:=1)>
    Public Property ContentExists As ContentExistsEnum
        Get
            ' The check is lazy: it runs only while the value is still Unchecked and a location is
            ' set, so the first read may touch the file system and later reads return the stored
            ' result.
            If Not InhibitAutoCheckContentExists AndAlso MediaEngCoreShared.AutoCheckMediaItemContentExists _
               AndAlso _ContentExists = ContentExistsEnum.Unchecked _
               AndAlso _MediaLocation > "" Then CheckContentExists()
            Return _ContentExists
        End Get
        Set(value As ContentExistsEnum)
            If value <> _ContentExists Then
                _ContentExists = value
                NotifyPropertyChanged("ContentExists")
            End If
        End Set
    End Property

    Private _LocalContentExists As ContentExistsEnum = ContentExistsEnum.Unchecked

    ''' <summary>
    ''' Flag indicating whether (or not) the media file exists in the local media location
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Order:=1)>
    Public Property LocalContentExists As ContentExistsEnum
        Get
            ' Calls the same CheckContentExists, which sets both flags, so reading either one can
            ' update the other.
            If Not InhibitAutoCheckContentExists AndAlso MediaEngCoreShared.AutoCheckMediaItemContentExists _
               AndAlso _LocalContentExists = ContentExistsEnum.Unchecked _
               AndAlso _LocalMediaLocation > "" Then CheckContentExists()
            Return _LocalContentExists
        End Get
        Set(value As ContentExistsEnum)
            If value <> _LocalContentExists Then
                _LocalContentExists = value
                NotifyPropertyChanged("LocalContentExists")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Location of the item's media file (e.g. c:\audiofiles\piece.mp3)
    ''' </summary>
    Public Property MediaLocation As String
        Get
            Return _MediaLocation
        End Get
        Set(ByVal value As String)
            ' Changing the location here does not reset ContentExists;
            ' SetMediaLocationAndCheckExists is the path that rechecks.
            If _MediaLocation Is Nothing OrElse Not _MediaLocation.Equals(value) Then
                _MediaLocation = value
                NotifyPropertyChanged("MediaLocation")
            End If
        End Set
    End Property
    Private _MediaLocation As String

    ''' <summary>
    ''' Sets the new media location and checks the content exists
    ''' </summary>
    Public Function SetMediaLocationAndCheckExists(newMediaLocation As String) As ContentExistsEnum
        Dim mediaLocationChanged As Boolean
        Dim localMediaLocationReset As Boolean

        ' The comparison ignores case, and Nothing on either side counts as a change. Example:
        ' "C:\A.mp3" to "c:\a.mp3" stores the new text but triggers no recheck and no
        ' notification.
        mediaLocationChanged = _MediaLocation Is Nothing OrElse newMediaLocation Is Nothing OrElse Not _MediaLocation.Equals(newMediaLocation, StringComparison.OrdinalIgnoreCase)
        localMediaLocationReset = Not String.IsNullOrWhiteSpace(_LocalMediaLocation)
        Me._MediaLocation = newMediaLocation
        ' The local location is cleared on every call, so the check that follows sets
        ' LocalContentExists to DoesNotExist.
        Me._LocalMediaLocation = Nothing
        If mediaLocationChanged Then
            CheckContentExists()
            NotifyPropertyChanged("MediaLocation")
        End If
        If localMediaLocationReset Then
            NotifyPropertyChanged("LocalMediaLocation")
        End If

        ' Read through the getter, so an unchanged location that was never checked can still be
        ' checked lazily here.
        Return Me.ContentExists
    End Function

    ''' <summary>
    ''' Should serialize MediaLocation field?
    ''' </summary>
    Public Function ShouldSerializeMediaLocation() As Boolean
        ' Newtonsoft.Json calls ShouldSerialize<Name> methods, so a blank location is left out of
        ' JSON output as well.
        Return Not String.IsNullOrWhiteSpace(_MediaLocation)
    End Function

    <DataMember(Name:="MediaLocation", EmitDefaultValue:=False, Order:=2)>
    Private Property MediaLocationSerializer As String
        Get
            ' Whitespace-only locations are written as absent, the same as Nothing.
            If Not ShouldSerializeMediaLocation() Then Return Nothing
            Return _MediaLocation
        End Get
        Set(value As String)
            ' A deserialized value goes straight into the field, with no notification and no
            ' existence check.
            _MediaLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Location of the item's local media file (e.g. c:\audiofiles\piece.mp3)
    ''' If not empty this should be used in lieu of the MediaFileLocation. LocalContentExists
    ''' indicates whether it exists
    ''' </summary>
    Public Property LocalMediaLocation As String
        Get
            Return _LocalMediaLocation
        End Get
        Set(ByVal value As String)
            If _LocalMediaLocation Is Nothing OrElse Not _LocalMediaLocation.Equals(value) Then
                _LocalMediaLocation = value
                NotifyPropertyChanged("LocalMediaLocation")
            End If
        End Set
    End Property
    Private _LocalMediaLocation As String

    ''' <summary>
    ''' Should serialize LocalMediaFileLocation field?
    ''' </summary>
    Public Function ShouldSerializeLocalMediaLocation() As Boolean
        ' Same blank-skipping rule as for MediaLocation, applied to both JSON and data contract
        ' output.
        Return Not String.IsNullOrWhiteSpace(_LocalMediaLocation)
    End Function

    <DataMember(Name:="LocalMediaLocation", EmitDefaultValue:=False, Order:=2)>
    Private Property LocalMediaLocationSerializer As String
        Get
            If Not ShouldSerializeLocalMediaLocation() Then Return Nothing
            Return _LocalMediaLocation
        End Get
        Set(value As String)
            ' Assigns the field without resetting LocalContentExists.
            _LocalMediaLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Location of the item's media file if it was moved by the MoveOnAirMediaToLocalMediaLibrary process
    ''' </summary>
    Public Property OriginalMediaLocation As String
        Get
            Return _OriginalMediaLocation
        End Get
        Set(ByVal value As String)
            If _OriginalMediaLocation Is Nothing OrElse Not _OriginalMediaLocation.Equals(value) Then
                _OriginalMediaLocation = value
                NotifyPropertyChanged("OriginalMediaLocation")
            End If
        End Set
    End Property
    Private _OriginalMediaLocation As String

    Public Function ShouldSerializeOriginalMediaLocation() As Boolean
        ' Blank values are left out of JSON and data contract output.
        Return Not String.IsNullOrWhiteSpace(_OriginalMediaLocation)
    End Function

    <DataMember(Name:="OriginalMediaLocation", EmitDefaultValue:=False)>
    Private Property OriginalMediaLocationSerializer As String
        Get
            If Not ShouldSerializeOriginalMediaLocation() Then Return Nothing
            Return _OriginalMediaLocation
        End Get
        Set(value As String)
            _OriginalMediaLocation = value
        End Set
    End Property

    Public Property MusicBrainzId As String
        Get
            Return _MusicBrainzId
        End Get
        Set(newValue As String)
            ' Uses NameOf, so renaming the property keeps the notification name in step.
            If _MusicBrainzId Is Nothing OrElse Not _MusicBrainzId.Equals(newValue) Then
                _MusicBrainzId = newValue
                Me.NotifyPropertyChanged(NameOf(MusicBrainzId))
            End If
        End Set
    End Property
    Private _MusicBrainzId As String

    Public Function ShouldSerializeMusicBrainzId() As Boolean
        ' A blank id is not serialized.
        Return Not String.IsNullOrWhiteSpace(_MusicBrainzId)
    End Function

    <DataMember(Name:="MusicBrainzId", EmitDefaultValue:=False)>
    Private Property MusicBrainzIdSerializer As String
        Get
            If Not ShouldSerializeMusicBrainzId() Then Return Nothing
            Return _MusicBrainzId
        End Get
        Set(value As String)
            _MusicBrainzId = value
        End Set
    End Property

    ''' <summary>
    ''' Checks whether the item's media files exist in the media location and the local media location
    ''' </summary>
    Public Sub CheckContentExists()
        ' Files are checked only for Audio, AudioAndVideo and FadeToItem. Every other type,
        ' including the mute and tempo types, sets ContentExists to Unchecked and
        ' LocalContentExists to DoesNotExist.
        Select Case _ContentType
            Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.AudioAndVideo, MediaContentTypesEnum.FadeToItem
                ' An empty location means the content does not exist, and no file access is
                ' attempted.
                If String.IsNullOrEmpty(_MediaLocation) Then
                    ContentExists = ContentExistsEnum.DoesNotExist
                Else
                    Try
                        ' Any exception from CheckFileExists is treated as the file not existing
                        ' rather than being passed to the caller.
                        ContentExists = CInt(IIf(CheckFileExists(_MediaLocation), ContentExistsEnum.Exists, ContentExistsEnum.DoesNotExist))
                    Catch ex As Exception
                        ContentExists = ContentExistsEnum.DoesNotExist
                    End Try
                End If
                ' The local result is worked out on its own, so the main file can exist while the
                ' local copy does not.
                If String.IsNullOrEmpty(_LocalMediaLocation) Then
                    LocalContentExists = ContentExistsEnum.DoesNotExist
                Else
                    Try
                        LocalContentExists = CInt(IIf(CheckFileExists(_LocalMediaLocation), ContentExistsEnum.Exists, ContentExistsEnum.DoesNotExist))
                    Catch ex As Exception
                        LocalContentExists = ContentExistsEnum.DoesNotExist
                    End Try
                End If

            Case Else
                ContentExists = ContentExistsEnum.Unchecked
                LocalContentExists = ContentExistsEnum.DoesNotExist
        End Select
    End Sub

#End Region 'Properties - Media Type and Location

#Region "Properties - Levels"

    Private _Levels As MediaItemLevels

    ''' <summary>
    ''' Associated item levels (one for each associated MyriadStation heirarchy level)
    ''' </summary>
    <DataMember(Name:="Levels", EmitDefaultValue:=False)>
    Public Property Levels As MediaItemLevels
        Get
            Return _Levels
        End Get
        Set(ByVal value As MediaItemLevels)
            ' A Nothing current value always accepts the new one; otherwise Equals decides whether
            ' anything changes.
            If _Levels Is Nothing OrElse Not _Levels.Equals(value) Then
                _Levels = value
                NotifyPropertyChanged("Levels")
            End If
        End Set
    End Property

#End Region 'Properties - Levels

#Region "Properties - Time Length and Timing"

    ''' <summary>
    ''' Object's item type
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Name:="Type")>
    Public Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
        Set(ByVal value As MediaItemTypes)
            ' Also notifies the item-type-dependent flag properties, since they are worked out
            ' from the item type.
            If value <> _ItemType Then
                _ItemType = value
                NotifyPropertyChanged("ItemType")
                NotifyPropertyChanged("IsItemTypeSchedulable")
                NotifyPropertyChanged("IsItemTypeCategorisable")
                NotifyPropertyChanged("ItemTypeHasExtendedAttributes")
                NotifyPropertyChanged("ItemTypeHasTagAttributes")
            End If
        End Set
    End Property
    Private _ItemType As MediaItemTypes = MediaItemTypes.Music

    '"Gets the item types descriptions"
    Default Public Property ItemTypeDescription(ByVal descriptionType As ItemDescriptionTypeEnum) As String
        Get
            ' Gets the text for the requested description kind from the shared item-type name
            ' lookup.
            Return MediaEngCoreShared.GetItemTypeName(_ItemType, descriptionType)
        End Get
        Set(ByVal value As String)
            Dim parsedItemType As MyriadItemTypes
            ' Text that parses to None is ignored, so unrecognised text leaves ItemType as it was.
            parsedItemType = MediaEngCoreShared.ParseItemType(value)
            If parsedItemType <> MyriadItemTypes.None Then
                Me.ItemType = parsedItemType
            End If
        End Set
    End Property


    Private WithEvents _ItemAttributes As ObservableCollection(Of ItemAttribute)
    Public Property ItemAttributes As ObservableCollection(Of ItemAttribute)
        Get
            ' Created on first read, so this getter never returns Nothing.
            If _ItemAttributes Is Nothing Then
                _ItemAttributes = New ObservableCollection(Of ItemAttribute)
            End If
            Return _ItemAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of ItemAttribute))
            ' The old collection is emptied before it is replaced, so any code still holding it
            ' sees it cleared.
            If _ItemAttributes Is Nothing OrElse Not _ItemAttributes.Equals(value) Then
                If _ItemAttributes IsNot Nothing Then
                    _ItemAttributes.Clear()
                End If
                _ItemAttributes = value
                NotifyPropertyChanged("ItemAttributes")
            End If
        End Set
    End Property

    <DataMember(Name:="Attributes", EmitDefaultValue:=False)>
    Private Property ItemAttributesSerializer As ObservableCollection(Of ItemAttribute)
        Get
            ' An empty collection is written as absent. On reading, the field is assigned directly
            ' without notification.
            If _ItemAttributes Is Nothing OrElse _ItemAttributes.Count = 0 Then
                Return Nothing
            End If
            Return _ItemAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of ItemAttribute))
            _ItemAttributes = value
        End Set
    End Property

    Public Function GetFirstAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum) As Integer
        ' Goes through the ItemAttributes getter, so it also works when no attributes were loaded;
        ' with no match the Integer FirstOrDefault gives 0.
        Return (From t In ItemAttributes Where t.StationId = stationId AndAlso t.AttributeType = attributeType Select t.AttributeNumber).FirstOrDefault()
    End Function

    Private WithEvents _ItemScheduling As Dictionary(Of Integer, MediaItemScheduling)

    Private _IngestCategoryName As String

    Private _IsSweeper As Boolean

    Private _Ending As MediaEndingEnum

    Private _OutCue As String

    Private _StartDateTime As Date?

    Private _EndDateTime As Date?

    Private _DeleteDateTime As Date?

    Private _CreatedDateTime As Date?

    Private _LastModifiedDateTime As Date?

    Private _MostRecentPlayDateTimeUtc As Date?

    Private _ItemTitleId As Integer

    Private _ItemTitle As String

    Private _AlbumId As Integer

    Private _AlbumTitle As String

    Private WithEvents _Artists As ObservableCollection(Of ArtistInfo)

    Private _ForceItemSubTitle As String

    Private _ItemDescription As String

    Private _DisplayAs As String

    Private _DisplayBy As String

    ''' <summary>
    ''' Same negative-length start as InitValues, used by items built through constructors.
    ''' </summary>
    Private _TotalLength As TimeSpan = TimeSpan.FromSeconds(-1)

    Public Event MediaTimingPropertyChangedEvent As MediaTimingPropertyChangedEventEventHandler

    ''' <summary>
    ''' Constructed items start with empty timing objects; deserialization sets these to Nothing
    ''' first and rebuilds any that the stream did not supply.
    ''' </summary>
    Private WithEvents _MediaLength As MediaTiming = New MediaTiming

    Private WithEvents _Extro As MediaTiming = New MediaTiming

    ''' <summary>
    ''' Kept apart from the Extro timing span.
    ''' </summary>
    Private _ExtroOffset As TimeSpan

    Private WithEvents _Intro As MediaTiming = New MediaTiming

    Private WithEvents _Hook As MediaTiming = New MediaTiming

    Private _ReferenceLength As TimeSpan

    Private _TimeStretchOption As Integer

#End Region 'Properties - Time Length and Timing

#Region "Properties - Notes etc"

    Private _ItemStatus As ItemStatusFlags

    Private _ItemStatusReference As String

    Private _HasNotes As Boolean

    Private WithEvents _Notes As New ObservableCollection(Of MediaNote)

    Public Event NotesPropertyChanged As NotesPropertyChangedEventHandler

    ''' <summary>
    ''' Excluded from JSON, and having no DataMember it is also left out of data contract output.
    ''' </summary>
    <JsonIgnore>
    Public AudioDataIsKnownInvalid As Boolean = False ' If audio data has been found as invalid (when generating waveforms) 

#End Region 'Properties - Notes etc

#Region "Properties - Audio"

    ''' <summary>
    ''' Audio data in the format and resolution required to generate audio
    ''' </summary>
    Private _AudioFormat As AudioFormat

    Private WithEvents _Loops As ObservableCollection(Of MediaLoopTiming)

    Public Event LoopsPropertyChanged As LoopsPropertyChangedEventHandler

#End Region 'Properties - Audio

#Region "Properties - Colors"

    Private _UseCustomColors As Boolean

    ''' <summary>
    ''' For deserialized items these initializers do not run, so InitValues applies the same
    ''' defaults.
    ''' </summary>
    Private _TextColor As Color = DefaultTextColor

    Private _BackColor As Color = DefaultBackColor

    ''' <summary>
    ''' Shared and writable: changing it affects items initialized afterwards, not existing ones.
    ''' </summary>
    Public Shared DefaultBackColor As Color = Colors.AliceBlue

    Public Shared DefaultTextColor As Color = Colors.DarkBlue

    Private _CommandText As String

#End Region 'Properties - Colors

#Region "Properties - Related/Bound Media Items"

    ''' <summary>
    ''' The first entry decides EffectiveContentType for the tempo content types.
    ''' </summary>
    Private WithEvents _RelatedMediaItems As MediaItems

    Private _SelectedRelatedMediaItemIndex As Integer

    Private _RequireAllRelatedMediaItemsToBeValid As Boolean

    Private _NowPlayingItems As List(Of MediaNowPlayingItem)

    'For sub-elements of some other playback element (e.g. repeats within an ad)
    Private _BoundItemMediaId As Integer

    Private _BoundItemPosition As BoundItemPositionEnum = BoundItemPositionEnum.None
#End Region 'Properties - Related/Bound Media Items

#Region "Properties - Copyright"

    ''' <summary>
    ''' If the stream omits it, OnDeserializedMethod replaces it with a new MediaCopyright.
    ''' </summary>
    Private WithEvents _Copyright As MediaCopyright = New MediaCopyright


    Public Event CopyrightPropertyChanged As CopyrightPropertyChangedEventHandler

#End Region 'Properties - Copyright

#Region "Properties - Images"

    Private _ImageLocations As ObservableCollection(Of MediaImage)

    Private _TemporaryImageFiles As List(Of String)

#End Region 'Properties - Images

#Region "Properties - Others"

    Private _FirstReleaseYear As Short?

    ''' <summary>
    ''' Rebuilt as an empty dictionary after deserialization if the stream did not supply one.
    ''' </summary>
    Private WithEvents _CustomFields As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

    ''' <summary>
    ''' A fixed mask of MediaItemAdditionalInfoEnum flags, built from an integer constant.
    ''' </summary>
    Public Const ALLOWED_LEGACY_ADDITIONAL_INFOS As MediaItemAdditionalInfoEnum = CType(8188, MediaItemAdditionalInfoEnum)

    Private _InformationLevel As MediaItemAdditionalInfoEnum

    Private _SavedInDatabase As Boolean

    Private _IsEdited As Boolean

    ''' <summary>
    ''' Starts as an empty string rather than Nothing for constructed items.
    ''' </summary>
    Private _TemporaryReference As String = ""

    Private _RelatedMediaItemStationId As Integer

    Private _Markers As ObservableCollection(Of MediaItemMark) = New ObservableCollection(Of MediaItemMark)

#End Region 'Properties - Others

End Class
