' Holds the optional overrides that an import can apply to one media item, and the parameter
' objects that carry those overrides into a file import. ImportFileSettings is a bag of mostly
' nullable values covering artists, titles, timings, dates, attributes, advert lines, future
' moves, rights text, colours and scheduling. Some setters raise PropertyChanged only when the
' value changes, some always raise it, and the rest store the value silently. The JSON attributes
' keep unset values out of serialized settings. ImportItemBase owns exactly one
' ImportFileSettings, creating it when first needed, together with normalisation, history and
' progress options. ImportMediaFileParams extends ImportItemBase for media files, and
' ImportFileDetailsClass records one file's outcome together with the parameters it used.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.IO
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.Categories
Imports GaldeLio.MyriadMediaEngineCore6.PlaylistItemEvents
Imports GaldeLio.MyriadDatabaseCore6.Adverts

Partial Public Class MyriadMedia
    Implements IMedia
    Implements INotifyPropertyChanged

    ''' <summary>File import settings.<para /></summary>
    Partial Public Class ImportFileSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged with this settings object as sender, for the name it is given.
        ''' Every caller passes a string literal, so renaming a property without updating its
        ''' literal leaves bindings waiting for a name that is never raised. Because it is Protected
        ''' Friend, derived types and code in the same assembly can also raise it, for example for
        ''' the computed ArtistsSummary.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Backing list for ForceArtistNames. Whenever it is not Nothing it takes precedence over
        ''' _ForceFirstArtistName in ArtistsSummary.
        ''' </summary>
        Private _ForceArtistNames As List(Of String)

        ''' <summary>Name(s) of artist(s) of the media.<para /></summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public ReadOnly Property ArtistsSummary As String
            Get
                ' The list wins whenever it exists, even when it is empty. A list holding "A" and
                ' "B" gives "A, B", an empty list gives an empty string, and the single
                ' first-artist name is used only when the list is Nothing.
                If _ForceArtistNames IsNot Nothing Then
                    Return String.Join(", ", _ForceArtistNames)
                Else
                    ' This may itself be Nothing, which makes the summary Nothing. With
                    ' NullValueHandling.Ignore the summary is then left out of the JSON, and since
                    ' the property has no setter it is never read back in.
                    Return _ForceFirstArtistName
                End If
            End Get
        End Property

        ''' <summary>
        ''' Backing field for ForceFirstArtistName. It feeds ArtistsSummary only while
        ''' _ForceArtistNames is Nothing.
        ''' </summary>
        Private _ForceFirstArtistName As String

        ''' <summary>
        ''' Artists given for the item, in order, in place of those read from its file.
        ''' </summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceArtistNames As List(Of String)
            Get
                Return _ForceArtistNames
            End Get
            Set(value As List(Of String))
                ' Unlike most setters here, this one stores the value and notifies without
                ' comparing, so assigning the same list instance again still raises both events.
                _ForceArtistNames = value
                NotifyPropertyChanged("ForceArtistNames")
                ' ArtistsSummary is derived from this list, so its change is raised as well.
                ' Without it, a bound summary would keep showing the old text.
                NotifyPropertyChanged("ArtistsSummary")
            End Set
        End Property

        ''' <summary>
        ''' The first artist given for the item, used when no list of artists is given.
        ''' </summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceFirstArtistName As String
            Get
                Return _ForceFirstArtistName
            End Get
            Set(value As String)
                ' The string comparison is ordinal and case-sensitive, so changing "abc" to "ABC"
                ' counts as a change. While the stored value is Nothing the test passes for any
                ' incoming value, Nothing included, so every set raises the event until a
                ' non-Nothing value is held.
                If _ForceFirstArtistName Is Nothing OrElse Not _ForceFirstArtistName.Equals(value) Then
                    _ForceFirstArtistName = value
                    NotifyPropertyChanged("ForceFirstArtistName")
                    ' ArtistsSummary is raised too, because it falls back to this name whenever no
                    ' artist list is set.
                    NotifyPropertyChanged("ArtistsSummary")
                End If
            End Set
        End Property

        Private _ForceItemTitle As String

        ''' <summary>
        ''' A title given for the item in place of the one read from its file.
        ''' </summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceItemTitle As String
            Get
                Return _ForceItemTitle
            End Get
            Set(value As String)
                ' This uses the same change test as ForceFirstArtistName. The event fires on every
                ' set while the title is Nothing, and after that only when the new text differs by
                ' ordinal comparison.
                If _ForceItemTitle Is Nothing OrElse Not _ForceItemTitle.Equals(value) Then
                    _ForceItemTitle = value
                    NotifyPropertyChanged("ForceItemTitle")
                End If
            End Set
        End Property

        Private _ForceItemDescription As String

        ''' <summary>
        ''' NullValueHandling.Ignore leaves a Nothing description out of written JSON and skips null
        ''' tokens when reading, so a description that is absent or null stays Nothing.
        ''' </summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceItemDescription As String
            Get
                Return _ForceItemDescription
            End Get
            Set(ByVal value As String)
                If _ForceItemDescription Is Nothing OrElse Not _ForceItemDescription.Equals(value) Then
                    _ForceItemDescription = value
                    NotifyPropertyChanged("ForceItemDescription")
                End If
            End Set
        End Property

        Private _ForceIsSweeper As Boolean?

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceIsSweeper As Boolean?
            Get
                Return _ForceIsSweeper
            End Get
            Set(ByVal value As Boolean?)
                ' Equals on a nullable with a value returns True only for a boxed value that
                ' matches. Changing True to False or True to Nothing therefore raises the event,
                ' and so does any set made while the field is still Nothing.
                If Not _ForceIsSweeper.HasValue OrElse Not _ForceIsSweeper.Equals(value) Then
                    _ForceIsSweeper = value
                    NotifyPropertyChanged("ForceIsSweeper")
                End If
            End Set
        End Property

        Private _ForceEnding As MediaEndingEnum?

        ''' <summary>
        ''' IgnoreAndPopulate leaves the property out of JSON while it holds its default, which is
        ''' Nothing for a nullable. When the property is missing on reading it is filled with
        ''' Nothing, so an unset ending round-trips as no override.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceEnding As MediaEndingEnum?
            Get
                Return _ForceEnding
            End Get
            Set(ByVal value As MediaEndingEnum?)
                If Not _ForceEnding.HasValue OrElse Not _ForceEnding.Equals(value) Then
                    _ForceEnding = value
                    NotifyPropertyChanged("ForceEnding")
                End If
            End Set
        End Property

        Private _ForceAlbumTitle As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceAlbumTitle As String
            Get
                Return _ForceAlbumTitle
            End Get
            Set(ByVal value As String)
                If _ForceAlbumTitle Is Nothing OrElse Not _ForceAlbumTitle.Equals(value) Then
                    _ForceAlbumTitle = value
                    NotifyPropertyChanged("ForceAlbumTitle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The change test relies on whatever MediaTiming.Equals defines. If MediaTiming does not
        ''' override Equals, only the same instance counts as unchanged, and an equal copy still
        ''' raises the event.
        ''' </summary>
        Private _ForceMediaLength As MediaTiming
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceMediaLength As MediaTiming
            Get
                Return _ForceMediaLength
            End Get
            Set(ByVal value As MediaTiming)
                If _ForceMediaLength Is Nothing OrElse Not _ForceMediaLength.Equals(value) Then
                    _ForceMediaLength = value
                    NotifyPropertyChanged("ForceMediaLength")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The intro, hook and extro points below share this nullable change test and JSON
        ''' handling. Each is stored independently, and nothing here checks that a start falls
        ''' before its end or inside the media length.
        ''' </summary>
        Private _ForceIntroStart As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceIntroStart As TimeSpan?
            Get
                Return _ForceIntroStart
            End Get
            Set(ByVal value As TimeSpan?)
                If Not _ForceIntroStart.HasValue OrElse Not _ForceIntroStart.Equals(value) Then
                    _ForceIntroStart = value
                    NotifyPropertyChanged("ForceIntroStart")
                End If
            End Set
        End Property

        Private _ForceIntroEnd As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceIntroEnd As TimeSpan?
            Get
                Return _ForceIntroEnd
            End Get
            Set(ByVal value As TimeSpan?)
                If Not _ForceIntroEnd.HasValue OrElse Not _ForceIntroEnd.Equals(value) Then
                    _ForceIntroEnd = value
                    NotifyPropertyChanged("ForceIntroEnd")
                End If
            End Set
        End Property

        Private _ForceHookStart As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceHookStart As TimeSpan?
            Get
                Return _ForceHookStart
            End Get
            Set(ByVal value As TimeSpan?)
                If Not _ForceHookStart.HasValue OrElse Not _ForceHookStart.Equals(value) Then
                    _ForceHookStart = value
                    NotifyPropertyChanged("ForceHookStart")
                End If
            End Set
        End Property

        Private _ForceHookEnd As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceHookEnd As TimeSpan?
            Get
                Return _ForceHookEnd
            End Get
            Set(ByVal value As TimeSpan?)
                If Not _ForceHookEnd.HasValue OrElse Not _ForceHookEnd.Equals(value) Then
                    _ForceHookEnd = value
                    NotifyPropertyChanged("ForceHookEnd")
                End If
            End Set
        End Property

        Private _ForceExtro As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceExtro As TimeSpan?
            Get
                Return _ForceExtro
            End Get
            Set(ByVal value As TimeSpan?)
                If Not _ForceExtro.HasValue OrElse Not _ForceExtro.Equals(value) Then
                    _ForceExtro = value
                    NotifyPropertyChanged("ForceExtro")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The four UTC date overrides store their value without a change test and raise no
        ''' PropertyChanged, so a set made in code does not refresh a bound editor. Values are
        ''' stored exactly as given with no conversion, so callers must supply UTC themselves.
        ''' </summary>
        Private _ForceCreatedDateUtc As Date?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceCreatedDateUtc As Date?
            Get
                Return _ForceCreatedDateUtc
            End Get
            Set(ByVal value As Date?)
                _ForceCreatedDateUtc = value
            End Set
        End Property

        Private _ForceStartDateUtc As Date?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceStartDateUtc As Date?
            Get
                Return _ForceStartDateUtc
            End Get
            Set(ByVal value As Date?)
                _ForceStartDateUtc = value
            End Set
        End Property

        Private _ForceEndDateUtc As Date?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceEndDateUtc As Date?
            Get
                Return _ForceEndDateUtc
            End Get
            Set(ByVal value As Date?)
                _ForceEndDateUtc = value
            End Set
        End Property

        Private _ForceDeleteDateUtc As Date?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceDeleteDateUtc As Date?
            Get
                Return _ForceDeleteDateUtc
            End Get
            Set(ByVal value As Date?)
                _ForceDeleteDateUtc = value
            End Set
        End Property

        ''' <summary>
        ''' This follows the same nullable change test as the timing points, and with
        ''' IgnoreAndPopulate only a set item type is written to JSON.
        ''' </summary>
        Private _ForceItemType As MediaItemTypes?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceItemType As MediaItemTypes?
            Get
                Return _ForceItemType
            End Get
            Set(ByVal value As MediaItemTypes?)
                If Not _ForceItemType.HasValue OrElse Not _ForceItemType.Equals(value) Then
                    _ForceItemType = value
                    NotifyPropertyChanged("ForceItemType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backing list that is either assigned through ForceAttributes or created on demand by
        ''' AddForceAttribute. Entries are matched on StationId, AttributeType and AttributeIndex.
        ''' </summary>
        Private _ForceAttributes As List(Of ItemAttribute)

        ''' <summary>Attributes to force on the imported item.<para /></summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceAttributes As List(Of ItemAttribute)
            Get
                Return _ForceAttributes
            End Get
            Set(ByVal value As List(Of ItemAttribute))
                ' List.Equals compares references, so assigning a different list with identical
                ' entries still raises the event. Entries added to or updated in the current list
                ' through AddForceAttribute raise nothing.
                If _ForceAttributes Is Nothing OrElse Not _ForceAttributes.Equals(value) Then
                    _ForceAttributes = value
                    NotifyPropertyChanged("ForceAttributes")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A plain Boolean with IgnoreAndPopulate treats False as the default. It is therefore
        ''' written to JSON only when True, and a missing value reads back as False. The two Ignore
        ''' flags below work the same way.
        ''' </summary>
        Private _IgnoreSourceItemAttributes As Boolean

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property IgnoreSourceItemAttributes As Boolean
            Get
                Return _IgnoreSourceItemAttributes
            End Get
            Set(ByVal value As Boolean)
                If Not _IgnoreSourceItemAttributes.Equals(value) Then
                    _IgnoreSourceItemAttributes = value
                    NotifyPropertyChanged("IgnoreSourceItemAttributes")
                End If
            End Set
        End Property

        Private _IgnoreSourceItemAdvertLines As Boolean

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property IgnoreSourceItemAdvertLines As Boolean
            Get
                Return _IgnoreSourceItemAdvertLines
            End Get
            Set(ByVal value As Boolean)
                If Not _IgnoreSourceItemAdvertLines.Equals(value) Then
                    _IgnoreSourceItemAdvertLines = value
                    NotifyPropertyChanged("IgnoreSourceItemAdvertLines")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The advert line list is compared by reference in its setter, exactly like
        ''' ForceAttributes, so changes made inside the list go unnoticed by PropertyChanged.
        ''' </summary>
        Private _ForceAdvertLines As List(Of AdvertLine)

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceAdvertLines As List(Of AdvertLine)
            Get
                Return _ForceAdvertLines
            End Get
            Set(ByVal value As List(Of AdvertLine))
                If _ForceAdvertLines Is Nothing OrElse Not _ForceAdvertLines.Equals(value) Then
                    _ForceAdvertLines = value
                    NotifyPropertyChanged("ForceAdvertLines")
                End If
            End Set
        End Property

        Private _IgnoreSourceItemFutureMoves As Boolean

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property IgnoreSourceItemFutureMoves As Boolean
            Get
                Return _IgnoreSourceItemFutureMoves
            End Get
            Set(ByVal value As Boolean)
                If Not _IgnoreSourceItemFutureMoves.Equals(value) Then
                    _IgnoreSourceItemFutureMoves = value
                    NotifyPropertyChanged("IgnoreSourceItemFutureMoves")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The future move list also uses the reference comparison, so only assigning another list
        ''' instance, or any list while the field is Nothing, raises the event.
        ''' </summary>
        Private _ForceFutureMoves As List(Of FutureMoves.MediaItemFutureMove)

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceFutureMoves As List(Of FutureMoves.MediaItemFutureMove)
            Get
                Return _ForceFutureMoves
            End Get
            Set(ByVal value As List(Of FutureMoves.MediaItemFutureMove))
                If _ForceFutureMoves Is Nothing OrElse Not _ForceFutureMoves.Equals(value) Then
                    _ForceFutureMoves = value
                    NotifyPropertyChanged("ForceFutureMoves")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer? keeps "not set" apart from 0. With IgnoreAndPopulate only Nothing is omitted
        ''' from JSON, so an explicit 0 is still written.
        ''' </summary>
        Private _ForceTimeStretchOption As Integer?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceTimeStretchOption As Integer?
            Get
                Return _ForceTimeStretchOption
            End Get
            Set(ByVal value As Integer?)
                If Not _ForceTimeStretchOption.HasValue OrElse Not _ForceTimeStretchOption.Equals(value) Then
                    _ForceTimeStretchOption = value
                    NotifyPropertyChanged("ForceTimeStretchOption")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Because this is not nullable, 0 doubles as "not set". IgnoreAndPopulate omits a year of
        ''' 0 from JSON and reads a missing year back as 0, so 1999 is written while 0 never
        ''' appears.
        ''' </summary>
        Private _ForceFirstReleaseYear As Integer

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceFirstReleaseYear As Integer
            Get
                Return _ForceFirstReleaseYear
            End Get
            Set(ByVal value As Integer)
                If Not _ForceFirstReleaseYear.Equals(value) Then
                    _ForceFirstReleaseYear = value
                    NotifyPropertyChanged("ForceFirstReleaseYear")
                End If
            End Set
        End Property

        ''' <summary>
        ''' For a string, Nothing is the default, so IgnoreAndPopulate omits these references from
        ''' JSON when unset, just as NullValueHandling.Ignore does. The setter applies the same
        ''' ordinal change test as the title.
        ''' </summary>
        Private _ForceExternalReference As String

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceExternalReference As String
            Get
                Return _ForceExternalReference
            End Get
            Set(ByVal value As String)
                If _ForceExternalReference Is Nothing OrElse Not _ForceExternalReference.Equals(value) Then
                    _ForceExternalReference = value
                    NotifyPropertyChanged("ForceExternalReference")
                End If
            End Set
        End Property

        Private _ForceSourceReference As String

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceSourceReference As String
            Get
                Return _ForceSourceReference
            End Get
            Set(ByVal value As String)
                If _ForceSourceReference Is Nothing OrElse Not _ForceSourceReference.Equals(value) Then
                    _ForceSourceReference = value
                    NotifyPropertyChanged("ForceSourceReference")
                End If
            End Set
        End Property

        Private _ForceMusicBrainzId As String

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceMusicBrainzId As String
            Get
                Return _ForceMusicBrainzId
            End Get
            Set(ByVal value As String)
                If _ForceMusicBrainzId Is Nothing OrElse Not _ForceMusicBrainzId.Equals(value) Then
                    _ForceMusicBrainzId = value
                    NotifyPropertyChanged("ForceMusicBrainzId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The note list is compared by reference, so editing the existing list raises no event,
        ''' and only assigning another instance does.
        ''' </summary>
        Private _ForceNotes As List(Of MediaNote)

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceNotes As List(Of MediaNote)
            Get
                Return _ForceNotes
            End Get
            Set(ByVal value As List(Of MediaNote))
                If _ForceNotes Is Nothing OrElse Not _ForceNotes.Equals(value) Then
                    _ForceNotes = value
                    NotifyPropertyChanged("ForceNotes")
                End If
            End Set
        End Property

        ''' <summary>
        ''' From here to ForceOriginalMediaLocation, the string overrides are plain stores with no
        ''' change test and no PropertyChanged event. Any of them that is Nothing is left out of the
        ''' JSON.
        ''' </summary>
        Private _ForceISRC As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceISRC As String
            Get
                Return _ForceISRC
            End Get
            Set(ByVal value As String)
                _ForceISRC = value
            End Set
        End Property

        Private _ForceComposer As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceComposer As String
            Get
                Return _ForceComposer
            End Get
            Set(ByVal value As String)
                _ForceComposer = value
            End Set
        End Property

        Private _ForcePerformer As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForcePerformer As String
            Get
                Return _ForcePerformer
            End Get
            Set(ByVal value As String)
                _ForcePerformer = value
            End Set
        End Property

        Private _ForceLicense As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceLicense As String
            Get
                Return _ForceLicense
            End Get
            Set(ByVal value As String)
                _ForceLicense = value
            End Set
        End Property

        Private _ForceLyricist As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceLyricist As String
            Get
                Return _ForceLyricist
            End Get
            Set(ByVal value As String)
                _ForceLyricist = value
            End Set
        End Property

        Private _ForcePromoter As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForcePromoter As String
            Get
                Return _ForcePromoter
            End Get
            Set(ByVal value As String)
                _ForcePromoter = value
            End Set
        End Property

        Private _ForceAddress As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceAddress As String
            Get
                Return _ForceAddress
            End Get
            Set(ByVal value As String)
                _ForceAddress = value
            End Set
        End Property

        Private _ForcePRS As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForcePRS As String
            Get
                Return _ForcePRS
            End Get
            Set(ByVal value As String)
                _ForcePRS = value
            End Set
        End Property

        Private _ForcePublisher As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForcePublisher As String
            Get
                Return _ForcePublisher
            End Get
            Set(ByVal value As String)
                _ForcePublisher = value
            End Set
        End Property

        Private _ForceRecordLabel As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceRecordLabel As String
            Get
                Return _ForceRecordLabel
            End Get
            Set(ByVal value As String)
                _ForceRecordLabel = value
            End Set
        End Property

        Private _ForceRecordingNumber As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceRecordingNumber As String
            Get
                Return _ForceRecordingNumber
            End Get
            Set(ByVal value As String)
                _ForceRecordingNumber = value
            End Set
        End Property

        Private _ForceCopyrightTitle As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceCopyrightTitle As String
            Get
                Return _ForceCopyrightTitle
            End Get
            Set(ByVal value As String)
                _ForceCopyrightTitle = value
            End Set
        End Property

        Private _ForceCopyrightCustom1 As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceCopyrightCustom1 As String
            Get
                Return _ForceCopyrightCustom1
            End Get
            Set(ByVal value As String)
                _ForceCopyrightCustom1 = value
            End Set
        End Property

        Private _ForceCopyrightCustom2 As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceCopyrightCustom2 As String
            Get
                Return _ForceCopyrightCustom2
            End Get
            Set(ByVal value As String)
                _ForceCopyrightCustom2 = value
            End Set
        End Property

        Private _ForceCopyrightCustom3 As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceCopyrightCustom3 As String
            Get
                Return _ForceCopyrightCustom3
            End Get
            Set(ByVal value As String)
                _ForceCopyrightCustom3 = value
            End Set
        End Property

        Private _ForceCopyrightCustom4 As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceCopyrightCustom4 As String
            Get
                Return _ForceCopyrightCustom4
            End Get
            Set(ByVal value As String)
                _ForceCopyrightCustom4 = value
            End Set
        End Property

        Private _ForceOutCue As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceOutCue As String
            Get
                Return _ForceOutCue
            End Get
            Set(ByVal value As String)
                _ForceOutCue = value
            End Set
        End Property

        Private _ForceOriginalMediaLocation As String

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceOriginalMediaLocation As String
            Get
                Return _ForceOriginalMediaLocation
            End Get
            Set(ByVal value As String)
                _ForceOriginalMediaLocation = value
            End Set
        End Property

        ''' <summary>
        ''' A nullable WPF colour keeps "no colour given" apart from every real colour value, and
        ''' with IgnoreAndPopulate only a set colour is serialized. Like the text colour below,
        ''' setting it raises no event.
        ''' </summary>
        Private _ForceBackColor As Windows.Media.Color?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceBackColor As Windows.Media.Color?
            Get
                Return _ForceBackColor
            End Get
            Set(ByVal value As Windows.Media.Color?)
                _ForceBackColor = value
            End Set
        End Property

        Private _ForceTextColor As Windows.Media.Color?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceTextColor As Windows.Media.Color?
            Get
                Return _ForceTextColor
            End Get
            Set(ByVal value As Windows.Media.Color?)
                _ForceTextColor = value
            End Set
        End Property

        ''' <summary>
        ''' The offset is stored as given, with no event. No relation to ForceExtro or
        ''' ForceMediaLength is enforced here, so the two can disagree.
        ''' </summary>
        Private _ForceExtroOffsetFromMediaEnd As TimeSpan?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceExtroOffsetFromMediaEnd As TimeSpan?
            Get
                Return _ForceExtroOffsetFromMediaEnd
            End Get
            Set(ByVal value As TimeSpan?)
                _ForceExtroOffsetFromMediaEnd = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this replaces the whole dictionary reference and raises no event. A Nothing
        ''' dictionary is omitted from JSON, while an empty one is written.
        ''' </summary>
        Private _ForceItemScheduling As Dictionary(Of Integer, MediaItemScheduling)

        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property ForceItemScheduling As Dictionary(Of Integer, MediaItemScheduling)
            Get
                Return _ForceItemScheduling
            End Get
            Set(ByVal value As Dictionary(Of Integer, MediaItemScheduling))
                _ForceItemScheduling = value
            End Set
        End Property

        ''' <summary>
        ''' Being nullable, an explicit False is written to JSON and only Nothing is omitted, which
        ''' lets "leave as is" differ from "not inhibited".
        ''' </summary>
        Private _ForceSchedulingInhibited As Boolean?

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceSchedulingInhibited As Boolean?
            Get
                Return _ForceSchedulingInhibited
            End Get
            Set(ByVal value As Boolean?)
                _ForceSchedulingInhibited = value
            End Set
        End Property

        ''' <summary>
        ''' Builds an ItemAttribute by copying the station id, type and number, with a fixed 1 as
        ''' the third constructor argument. It then merges the result through the ItemAttribute
        ''' overload, so the same no-duplicate rule applies. A Nothing input is ignored.
        ''' </summary>
        Public Sub AddForceAttribute(stationAttr As StationAttribute)
            If stationAttr IsNot Nothing Then
                AddForceAttribute(New ItemAttribute(stationAttr.StationId, stationAttr.AttributeType, 1, stationAttr.AttributeNumber))
            End If
        End Sub

        ''' <summary>
        ''' Adds one forced attribute or updates an existing one. An entry that matches on
        ''' StationId, AttributeType and AttributeIndex has its AttributeNumber overwritten instead
        ''' of being duplicated, so the list keeps one entry per key as long as entries are added
        ''' only through here. A Nothing input changes nothing.
        ''' </summary>
        Public Sub AddForceAttribute(attr As ItemAttribute)
            If attr IsNot Nothing Then
                ' Creating the list through the property raises PropertyChanged for
                ' ForceAttributes once. Later additions and updates made here do not raise it.
                If ForceAttributes Is Nothing Then
                    ForceAttributes = New List(Of ItemAttribute)
                End If

                ' For example, with an entry for station 2, type 5, index 1 and number 7, adding
                ' station 2, type 5, index 1 and number 9 changes that entry's number to 9. Adding
                ' the same with index 2 appends a second entry instead. Only the first match is
                ' considered.
                Dim foundAttr As ItemAttribute = ForceAttributes.Where(Function(a) a.StationId = attr.StationId And a.AttributeType = attr.AttributeType And a.AttributeIndex = attr.AttributeIndex).FirstOrDefault
                If foundAttr Is Nothing Then
                    ForceAttributes.Add(attr)
                Else
                    ' The existing object is changed in place, so every holder of that object sees
                    ' the new number, while the attr that was passed in is not stored.
                    foundAttr.AttributeNumber = attr.AttributeNumber
                End If
            End If
        End Sub


        ''' <summary>
        ''' Like the other plain Booleans, this is written to JSON only when True and reads back as
        ''' False when missing. Its setter raises the event only on a real change.
        ''' </summary>
        Private _ForceGenerateRemotePreviews As Boolean

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceGenerateRemotePreviews As Boolean
            Get
                Return _ForceGenerateRemotePreviews
            End Get
            Set(ByVal value As Boolean)
                If Not _ForceGenerateRemotePreviews.Equals(value) Then
                    _ForceGenerateRemotePreviews = value
                    NotifyPropertyChanged("ForceGenerateRemotePreviews")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Base for import parameter objects. It always supplies a non-Nothing Settings and carries the
    ''' normalisation, history, override and progress options shared by every derived parameter
    ''' type.
    ''' </summary>
    Public MustInherit Class ImportItemBase
        Private _Settings As ImportFileSettings

        Public Property Settings As ImportFileSettings
            Get
                ' The settings are created on first read, so callers can write through Settings,
                ' for example Settings.ForceItemTitle, without checking for Nothing.
                If _Settings Is Nothing Then
                    _Settings = New ImportFileSettings
                End If
                Return _Settings
            End Get
            Set(ByVal value As ImportFileSettings)
                ' Assigning Nothing installs a fresh, empty settings object instead of storing
                ' Nothing, which keeps the getter's guarantee. PropertyChanged handlers attached
                ' to the old object stay with the old object.
                If value Is Nothing Then
                    value = New ImportFileSettings
                End If
                _Settings = value
            End Set
        End Property


        ''' <summary>
        ''' Explicit values keep stored or compared numbers stable even if the members are
        ''' reordered.
        ''' </summary>
        Public Enum NormaliseModeOverrideEnum As Integer
            UseRangeDefault = -1 'Leave normalisation mode as set in range settings
            Peak = 0 'Override default range normalisation setting and use Peak
            Rms = 1 'Override default range normalisation setting and use Rms
            Disabled = 65536 'Override default range normalisation setting and disable normalisation
        End Enum


        ''' <summary>
        ''' Not initialised here, so it stays Nothing unless a caller assigns it.
        ''' </summary>
        Public Progress As ProgressClass
        ''' <summary>
        ''' Defaults to True, so callers opt out of writing history instead of opting in.
        ''' </summary>
        Public WriteHistory As Boolean = True
        Public IsRemoteMode As Boolean
        ''' <summary>
        ''' The explicit initialiser matters because an enum field would otherwise default to 0,
        ''' which here means Peak rather than using the range default.
        ''' </summary>
        Public NormaliseModeOverride As NormaliseModeOverrideEnum = NormaliseModeOverrideEnum.UseRangeDefault
        ''' <summary>
        ''' This Single defaults to -4 and sits alongside NormaliseModeOverride. Nothing in this
        ''' class reads or range-checks it.
        ''' </summary>
        Public NormaliseOverridedB As Single = -4
        Public PreserveLastModifiedDate As Boolean = False
        Public ForceOverrideExistingItem As Boolean = False

        ''' <summary>
        ''' The progress items for each stage start as Nothing, and the base PrepareProgress leaves
        ''' them that way. Code that uses them must allow for Nothing unless an override fills them
        ''' in.
        ''' </summary>
        Public ScanFileProgress As ProgressItem = Nothing
        Public ImportFileProgress As ProgressItem = Nothing
        Public PostImportActionsProgress As ProgressItem = Nothing
        Public CreatePeakFileProgress As ProgressItem = Nothing
        Public GenerateRemotePreviewsProgress As ProgressItem = Nothing

        Private _SourceFileLocation As String
        ''' <summary>
        ''' Location of the source file if being imported, exported or copied.
        ''' </summary>
        Public Property SourceFileLocation As String
            Get
                Return _SourceFileLocation
            End Get
            Set(value As String)
                _SourceFileLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Set and read independently of SourceFileLocation, so nothing keeps the two in step.
        ''' </summary>
        Private _SourceFileNotes As String
        ''' <summary>
        ''' Text version of the <see cref="SourceFileLocation"/>. In the case of a compound transport file, gives details of the contents of that file.
        ''' </summary>
        Public Property SourceFileNotes As String
            Get
                Return _SourceFileNotes
            End Get
            Set(value As String)
                _SourceFileNotes = value
            End Set
        End Property

        ''' <summary>
        ''' An empty hook that receives the database and the file name. A derived type can override
        ''' it to set up its progress items, and calling the base version does nothing.
        ''' </summary>
        Public Overridable Sub PrepareProgress(database As MyriadDatabase, importFileName As String)
            'Do nothing
        End Sub

    End Class

    ''' <summary>
    ''' Records the outcome for one file: its name, the parameter object used, the resulting media
    ''' id, and the Success and Skipped flags. Until they are filled in, these public fields hold
    ''' Nothing, 0 and False.
    ''' </summary>
    Public Class ImportFileDetailsClass
        Public Filename As String
        Public Params As ImportItemBase
        Public MediaId As Integer
        Public Success As Boolean
        Public Skipped As Boolean
    End Class


    Partial Public Class ImportMediaFileParams
        Inherits ImportItemBase

        ''' <summary>
        ''' Both flags default to False, so the full import and the adjacent metadata file check
        ''' apply unless a caller sets them.
        ''' </summary>
        Public IsHeaderOnlyImport As Boolean
        Public SkipAdjacentMetadataFilesCheck As Boolean

        ''' <summary>
        ''' Friend fields can be set only from code in the same assembly, so outside callers cannot
        ''' mark a file as a transport import or choose its metadata level.
        ''' </summary>
        Friend IsImportingTransportFile As Boolean
        ''' <summary>
        ''' This plain field starts at the zero value of ReadFromFileResultEnum until assembly code
        ''' assigns it.
        ''' </summary>
        Friend metadataLevel As GaldeLio.MyriadMediaEngineCore6.MediaItem.ReadFromFileResultEnum
    End Class

    ''' <summary>
    ''' Levels of metadata that an import reads, on the scale of MediaItem.ReadFromFileResultEnum
    ''' that the import compares them with.
    ''' </summary>
    Public Enum ToolsMetadataScanningLevelEnum
        ''' <summary>
        ''' MetadataOnly takes its number from SimpleMetadata, so casting it to
        ''' ReadFromFileResultEnum yields SimpleMetadata and the two scales line up.
        ''' </summary>
        MetadataOnly = GaldeLio.MyriadMediaEngineCore6.MediaItem.ReadFromFileResultEnum.SimpleMetadata
    End Enum

End Class
