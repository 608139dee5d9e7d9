' Holds one music item's details for display and serialization: title, artists, album, year,
' identifiers, notes, images and the state of the Wikipedia, Bluesky and Songfacts lookups. The
' constructors call FillFromMediaItem or FillFromLogItem, which copy values in through the public
' setters, so each assignment raises PropertyChanged for that value and for derived read-only
' properties such as ItemTitleYear, HasItemNotes or SelectedArtistName. Replacing the artist, note
' or image list empties the old list, then resets its selection index, which is held within the
' new list's bounds. The selected image is loaded only when first read. Dispose empties and drops
' the collections once.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6.Music.Database
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Songfacts
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Windows.Media.Imaging

Namespace SmartInfo

    ''' <summary>
    ''' Class stores a single smart-info item: One or two pieces of related music information in a SmartInfo segment.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>

    <DataContract>
    Public Class SmartInfoItem
        Implements INotifyPropertyChanged
        Implements IDisposable

#Region "Properties Sent to the Screen"

        ''' <summary>
        ''' Value-type setters in this class compare with Equals and raise PropertyChanged only on a
        ''' real change, so bindings do not refresh for repeated assignments.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        Public Property ItemType As MyriadItemTypes
            Get
                Return _ItemType
            End Get
            Set(ByVal value As MyriadItemTypes)
                If Not _ItemType.Equals(value) Then
                    _ItemType = value
                    NotifyPropertyChanged("ItemType")
                End If
            End Set
        End Property
        <DataMember(EmitDefaultValue:=False)>
        Public Property MediaId As Integer
            Get
                Return _MediaId
            End Get
            Set(ByVal value As Integer)
                ' An unchanged id raises nothing; any other value, including 0, is stored and
                ' announced.
                If Not _MediaId.Equals(value) Then
                    _MediaId = value
                    NotifyPropertyChanged("MediaId")
                End If
            End Set
        End Property
        <DataMember(EmitDefaultValue:=False)>
        Public Property ExternalReference As String
            Get
                Return _ExternalReference
            End Get
            Set(ByVal value As String)
                ' String setters treat a Nothing backing field as changed, so the first assignment
                ' always notifies, even when the new value is also Nothing; otherwise
                ' String.Equals compares ordinally and case-sensitively.
                If _ExternalReference Is Nothing OrElse Not _ExternalReference.Equals(value) Then
                    _ExternalReference = value
                    NotifyPropertyChanged("ExternalReference")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property ItemTitle As String
            Get
                Return _ItemTitle
            End Get
            Set(ByVal value As String)
                ' ItemTitleYear is built from this title, so it is announced alongside it.
                If _ItemTitle Is Nothing OrElse Not _ItemTitle.Equals(value) Then
                    _ItemTitle = value
                    NotifyPropertyChanged("ItemTitle")
                    NotifyPropertyChanged("ItemTitleYear")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property DisplayAs As String
            Get
                Return _DisplayAs
            End Get
            Set(value As String)
                ' Same change test as the other string setters: ordinal, case-sensitive, and
                ' always notifying while the field is still Nothing.
                If _DisplayAs Is Nothing OrElse Not _DisplayAs.Equals(value) Then
                    _DisplayAs = value
                    NotifyPropertyChanged("DisplayAs")
                End If
            End Set
        End Property

        ''' <summary> A collection of artist info items. This may be multiple artists featured on a single recording. </summary>

        <DataMember(EmitDefaultValue:=False)>
        Public Property Artists As List(Of ArtistInfo)
            Get
                ' Reading Artists before any list exists creates an empty list through the setter,
                ' so callers never get Nothing from the property, unlike the field-based checks
                ' below.
                If _Artists Is Nothing Then
                    Artists = New List(Of ArtistInfo)
                End If
                Return _Artists
            End Get
            Set(ByVal value As List(Of ArtistInfo))
                If _Artists Is Nothing OrElse Not _Artists.Equals(value) Then
                    ' The old list is emptied before it is replaced, so any other holder of that
                    ' list object sees it become empty.
                    _Artists?.Clear()
                    _Artists = value
                    NotifyPropertyChanged("Artists")
                    NotifyPropertyChanged("HasMultipleArtists")
                    NotifyPropertyChanged("HasArtistSplitSuggestions")
                    ' Resetting through the SelectedArtistIndex setter keeps the index valid: an
                    ' empty list gives -1, and a non-empty list selects the first artist.
                    SelectedArtistIndex = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reads the field rather than the property so that it does not create an empty list; with
        ''' artists named A and B it returns "A, B".
        ''' </summary>
        Public ReadOnly Property ArtistNames As String
            Get
                If _Artists Is Nothing Then
                    Return Nothing
                End If
                Return String.Join(", ", _Artists.Select(Function(a) a.ArtistName).ToArray)
            End Get
        End Property

        Public ReadOnly Property HasMultipleArtists As Boolean
            Get
                ' Counts the field directly, so a list that was never created gives False without
                ' being created.
                Return _Artists IsNot Nothing AndAlso _Artists.Count > 1
            End Get
        End Property

        ''' <summary>
        ''' A split is suggested only for exactly one artist whose name is not blank, whose Verified
        ''' score is 0 or less, and whose name the splitter breaks into two or more names.
        ''' </summary>
        Public ReadOnly Property HasArtistSplitSuggestions As Boolean
            Get
                If _Artists Is Nothing OrElse _Artists.Count <> 1 Then
                    Return False
                End If
                Dim value As String = _Artists(0).ArtistName
                If String.IsNullOrWhiteSpace(value) Then
                    Return False
                ElseIf _Artists(0).Verified > 0 Then
                    'Any info score indicates the Artist was matched with the database.
                    'Database Verified. Ignore the result. Do not suggest a split.
                    'It's important that we check the Verified property because the name in the database may already contain one of the separator strings, like "&", in the name. We don't need to suggest a split in this case. The smarts track database can show the corrected artist name.
                    Return False
                End If
                ' A Nothing result or a single name means the string could not be split, so no
                ' suggestion is made.
                Dim names As List(Of String) = MediaEngCoreShared.SmartProcessArtistNameString(value)
                If names Is Nothing OrElse names.Count <= 1 Then
                    Return False
                End If
                Return True
            End Get
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property SelectedArtistIndex As Integer
            Get
                Return _SelectedArtistIndex
            End Get
            Set(ByVal value As Integer)
                ' With no artists the index is forced to -1, meaning no selection; otherwise
                ' ToRange bounds it by 0 and Count - 1.
                If _Artists Is Nothing OrElse _Artists.Count = 0 Then
                    value = -1
                Else
                    value = ToRange(value, 0, _Artists.Count - 1)
                End If
                ' The Id and Name getters depend on this index, so they are announced together
                ' with it.
                If Not _SelectedArtistIndex.Equals(value) Then
                    _SelectedArtistIndex = value
                    NotifyPropertyChanged("SelectedArtistIndex")
                    NotifyPropertyChanged("SelectedArtistId")
                    NotifyPropertyChanged("SelectedArtistName")
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedArtistId As Integer
            Get
                ' Returns 0 when nothing is selected or when the list is missing or empty, so
                ' callers can treat 0 as "no artist".
                If _SelectedArtistIndex < 0 Then
                    Return 0
                ElseIf _Artists Is Nothing OrElse _Artists.Count = 0 Then
                    Return 0
                Else
                    Return _Artists(_SelectedArtistIndex).ArtistId
                End If
            End Get
        End Property

        Public ReadOnly Property SelectedArtistName As String
            Get
                ' Returns Nothing in the same cases where SelectedArtistId returns 0.
                If _SelectedArtistIndex < 0 Then
                    Return Nothing
                ElseIf _Artists Is Nothing OrElse _Artists.Count = 0 Then
                    Return Nothing
                Else
                    Return _Artists(_SelectedArtistIndex).ArtistName
                End If
            End Get
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property DisplayBy As String
            Get
                Return _DisplayBy
            End Get
            Set(ByVal value As String)
                ' DisplayBy is stored independently of Artists; changing one does not update the
                ' other.
                If _DisplayBy Is Nothing OrElse Not _DisplayBy.Equals(value) Then
                    _DisplayBy = value
                    NotifyPropertyChanged("DisplayBy")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property AlbumTitle As String
            Get
                Return _AlbumTitle
            End Get
            Set(ByVal value As String)
                ' Like the other strings, an unchanged album title raises nothing.
                If _AlbumTitle Is Nothing OrElse Not _AlbumTitle.Equals(value) Then
                    _AlbumTitle = value
                    NotifyPropertyChanged("AlbumTitle")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property Year As Short
            Get
                Return _Year
            End Get
            Set(ByVal value As Short)
                ' ItemTitleYear appends this year, so both names are raised.
                If Not _Year.Equals(value) Then
                    _Year = value
                    NotifyPropertyChanged("Year")
                    NotifyPropertyChanged("ItemTitleYear")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ISRC international standard recording code.
        ''' </summary>

        <DataMember(EmitDefaultValue:=False)>
        Public Property ISRC As String
            Get
                Return _ISRC
            End Get
            Set(ByVal value As String)
                ' Stored as given; no format check is made on the code.
                If _ISRC Is Nothing OrElse Not _ISRC.Equals(value) Then
                    _ISRC = value
                    NotifyPropertyChanged("ISRC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' https://musicbrainz.org/doc/MusicBrainz_Identifier.
        ''' </summary>
        ''' <remarks></remarks>

        <DataMember(EmitDefaultValue:=False)>
        Public Property MusicBrainzId As String
            Get
                Return _MusicBrainzId
            End Get
            Set(ByVal value As String)
                ' Fill methods assign this only when the source id is non-empty, so an empty
                ' source keeps any earlier value.
                If _MusicBrainzId Is Nothing OrElse Not _MusicBrainzId.Equals(value) Then
                    _MusicBrainzId = value
                    NotifyPropertyChanged("MusicBrainzId")
                End If
            End Set
        End Property

        Public ReadOnly Property ItemTitleYear As String
            Get
                ' Example: title "Song" with Year 1999 gives "Song (1999)"; Year 0 gives "Song"; a
                ' blank title gives "" whatever the year.
                If String.IsNullOrWhiteSpace(_ItemTitle) Then
                    Return ""
                ElseIf Year <= 0 Then
                    Return _ItemTitle
                Else
                    ' Year is formatted with ToInvariantString, keeping the display independent of
                    ' the current culture's number formatting.
                    Return String.Format("{0} ({1})", ItemTitle, ToInvariantString(Year))
                End If
            End Get
        End Property

        'notes
        '///////////////////////////////////////////////////////////////

        <DataMember(EmitDefaultValue:=False)>
        Public Property ItemNotesInfoLevel As InformationLevelEnum
            Get
                Return _ItemNotesInfoLevel
            End Get
            Set(ByVal value As InformationLevelEnum)
                ' The fill methods set this to Results when notes exist; otherwise it keeps its
                ' earlier level, which is Loading by default.
                If Not _ItemNotesInfoLevel.Equals(value) Then
                    _ItemNotesInfoLevel = value
                    NotifyPropertyChanged("ItemNotesInfoLevel")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property ItemNotes As ObservableCollection(Of ItemNote)
            Get
                Return _ItemNotes
            End Get
            Set(ByVal value As ObservableCollection(Of ItemNote))
                ' Replacing notes empties the previous collection first, then selects the first
                ' note, or -1 when the new collection is Nothing or empty.
                If _ItemNotes Is Nothing OrElse Not _ItemNotes.Equals(value) Then
                    _ItemNotes?.Clear()
                    _ItemNotes = value
                    NotifyPropertyChanged("ItemNotes")
                    ' HasItemNotes depends on the collection, so it is announced along with it.
                    NotifyPropertyChanged("HasItemNotes")
                    If _ItemNotes IsNot Nothing AndAlso _ItemNotes.Count > 0 Then
                        SelectedItemNoteIndex = 0
                    Else
                        SelectedItemNoteIndex = -1
                    End If
                End If
            End Set
        End Property
        Public ReadOnly Property HasItemNotes As Boolean
            Get
                ' Nothing and an empty collection both count as having no notes.
                If _ItemNotes Is Nothing OrElse _ItemNotes.Count = 0 Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property
        Public Property SelectedItemNoteIndex As Integer
            Get
                Return _SelectedItemNoteIndex
            End Get
            Set(ByVal value As Integer)
                If _ItemNotes Is Nothing OrElse _ItemNotes.Count < 0 Then
                    value = -1
                Else
                    ' When a notes collection exists, ToRange bounds the requested index by 0 and
                    ' Count - 1.
                    value = ToRange(value, 0, _ItemNotes.Count - 1)
                End If
                If Not _SelectedItemNoteIndex.Equals(value) Then
                    _SelectedItemNoteIndex = value
                    NotifyPropertyChanged("SelectedItemNoteIndex")
                    ' SelectedItemNote is computed from the index, so both names are raised.
                    NotifyPropertyChanged("SelectedItemNote")
                End If
            End Set
        End Property
        Public ReadOnly Property SelectedItemNote As ItemNote
            Get
                ' Guards against an index of -1 or one left behind by a shorter collection; either
                ' case returns Nothing rather than throwing.
                If _ItemNotes Is Nothing OrElse Not IsInRange(_SelectedItemNoteIndex, 0, _ItemNotes.Count - 1) Then
                    Return Nothing
                End If
                Return _ItemNotes(_SelectedItemNoteIndex)
            End Get
        End Property

        'images
        '///////////////////////////////////////////////////////////////

        Public Property ImageLocations As ObservableCollection(Of MediaImage)
            Get
                ' Image locations carry no DataMember attribute, so they are not serialized with
                ' the item and are only filled when a fill method is called with fillImages set.
                Return _ImageLocations
            End Get
            Set(ByVal value As ObservableCollection(Of MediaImage))
                If _ImageLocations Is Nothing OrElse Not _ImageLocations.Equals(value) Then
                    ' The old collection is emptied before it is replaced, as with artists and
                    ' notes.
                    _ImageLocations?.Clear()
                    _ImageLocations = value
                    NotifyPropertyChanged("ImageLocations")
                    ' The selection moves to the first image only when the new collection has
                    ' entries; otherwise the previous index stays.
                    If _ImageLocations.Count > 0 Then
                        SelectedImageLocationIndex = 0
                    End If
                End If
            End Set
        End Property
        Public Property SelectedImageLocationIndex As Integer
            Get
                Return _SelectedImageLocationIndex
            End Get
            Set(ByVal value As Integer)
                If _ImageLocations Is Nothing OrElse _ImageLocations.Count < 0 Then
                    value = -1
                Else
                    ' When images exist, ToRange bounds the index by 0 and Count - 1.
                    value = ToRange(value, 0, _ImageLocations.Count - 1)
                End If
                If Not _SelectedImageLocationIndex.Equals(value) Then
                    _SelectedImageLocationIndex = value
                    ' Dropping the cached bitmap makes the next read of SelectedImage load the
                    ' picture for the newly selected location.
                    _SelectedImage = Nothing
                    NotifyPropertyChanged("SelectedImageLocationIndex")
                    NotifyPropertyChanged("SelectedImageLocation")
                    NotifyPropertyChanged("SelectedImage")
                End If
            End Set
        End Property
        Public ReadOnly Property SelectedImageLocation As MediaImage
            Get
                ' Returns Nothing for an index of -1 or one outside the current collection.
                If _ImageLocations Is Nothing OrElse Not IsInRange(_SelectedImageLocationIndex, 0, _ImageLocations.Count - 1) Then
                    Return Nothing
                End If
                Return _ImageLocations(_SelectedImageLocationIndex)
            End Get
        End Property
        ''' <summary>
        ''' Cache for the loaded bitmap; it is Nothing until first read or after the selection
        ''' changes.
        ''' </summary>
        Private _SelectedImage As BitmapImage
        Public Property SelectedImage As BitmapImage
            Get
                'load the image on first use.
                If _SelectedImage Is Nothing AndAlso SelectedImageLocation IsNot Nothing Then
                    ' The converter turns the location into a BitmapImage; any failure leaves the
                    ' cache at Nothing, so the next read tries again.
                    Try
                        Dim x As New UriToCachedBitmapImageConverter
                        _SelectedImage = DirectCast(x.Convert(SelectedImageLocation.Location, GetType(BitmapImage), Nothing, Nothing), BitmapImage)
                    Catch ex As Exception
                        _SelectedImage = Nothing
                    End Try
                End If
                Return _SelectedImage
            End Get
            Set(value As BitmapImage)
                ' Assigning a bitmap directly replaces the lazily loaded one until the selection
                ' index changes.
                If _SelectedImage Is Nothing OrElse Not _SelectedImage.Equals(value) Then
                    _SelectedImage = value
                    NotifyPropertyChanged("SelectedImage")
                End If
            End Set
        End Property

        'Wikipedia
        '/////////////////////////////////////////////

        <DataMember(EmitDefaultValue:=False)>
        Public Property WikipediaInfoLevel As InformationLevelEnum
            Get
                Return _WikipediaInfoLevel
            End Get
            Set(ByVal value As InformationLevelEnum)
                ' The constructors set this to Loading when online lookups are on and Disabled
                ' when they are off; the fill methods may lower it to None.
                If Not _WikipediaInfoLevel.Equals(value) Then
                    _WikipediaInfoLevel = value
                    NotifyPropertyChanged("WikipediaInfoLevel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The name of the Wikipedia page (article).
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember(EmitDefaultValue:=False)>
        Public Property WikipediaPage As String
            Get
                Return _WikipediaPage
            End Get
            Set(value As String)
                ' HasWikipediaPage reads this value, so it is announced as well.
                If _WikipediaPage Is Nothing OrElse Not _WikipediaPage.Equals(value) Then
                    _WikipediaPage = value
                    NotifyPropertyChanged("WikipediaPage")
                    NotifyPropertyChanged("HasWikipediaPage")
                End If
            End Set
        End Property

        Public ReadOnly Property HasWikipediaPage As Boolean
            Get
                ' Whitespace-only page names count as no page.
                Return Not String.IsNullOrWhiteSpace(_WikipediaPage)
            End Get
        End Property
        Public Property WikipediaPageSavedInDatabase As Boolean
            Get
                ' Not a DataMember, so this flag is lost when the item is serialized.
                Return _WikipediaPageSavedInDatabase
            End Get
            Set(value As Boolean)
                If Not _WikipediaPageSavedInDatabase.Equals(value) Then
                    _WikipediaPageSavedInDatabase = value
                    NotifyPropertyChanged("WikipediaPageSavedInDatabase")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property WikipediaIntroHtml As String
            Get
                Return _WikipediaIntroHtml
            End Get
            Set(value As String)
                ' The value is wrapped in a themed HTML page before the comparison, so the stored
                ' text is the full page, and Nothing is treated as an empty body.
                value = WrapHtmlWithColors(If(value, ""))
                If _WikipediaIntroHtml Is Nothing OrElse Not _WikipediaIntroHtml.Equals(value) Then
                    _WikipediaIntroHtml = value
                    NotifyPropertyChanged("WikipediaIntroHtml")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Wraps an HTML fragment in a full page whose html and body styles use the application's
        ''' main window colors, falling back to fixed palette colors when those resources cannot be
        ''' read.
        ''' </summary>
        Public Shared Function WrapHtmlWithColors(value As String) As String

            ' Do not wrap html. Use this mode during testing with sample content providers etc.
            If SmartInfoEngines.RemoteEditServerMode Then Return value

            ' The unwrapped Wikipedia HTML uses light gray color, but we're going to build an HTML frame with the theme colors to override this.

            Dim success As Boolean = False

            Dim mainPageBackground As System.Windows.Media.Color
            Dim mainPageForeground As System.Windows.Media.Color

            ' If there is no current application or either resource is missing or of another type,
            ' an exception is thrown here and caught, leaving success False.
            Try
                ' This might be a RENDER. And we're not even sure what this THREAD is.
                Dim t = System.Windows.Application.Current.Resources("MainWindowBackgroundColor")
                mainPageBackground = CType(t, System.Windows.Media.Color)

                Dim t1 = System.Windows.Application.Current.Resources("MainWindowForegroundColor")
                mainPageForeground = CType(t1, System.Windows.Media.Color)

                ' In the render case it will throw an exception when it tries to read from the resources. And it doesn't seem possible to check for existence of resources in a RENDER, from this code.
                success = True
            Catch ex As Exception
                ' INSUFFICIENT RESOURCES
            End Try

            ' Fallback colors keep the output well-formed when it is built outside the running UI.
            If Not success Then
                mainPageBackground = Telerik.Windows.Controls.Office2019Palette.Palette.MainBackgroundColor
                mainPageForeground = Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor
            End If

            ' The WPF colors are converted to System.Drawing colors so that ColorTranslator can
            ' produce HTML color strings such as "#RRGGBB".
            Dim htmlBackgroundColor As String = System.Drawing.ColorTranslator.ToHtml(HelperWpf.GetWinformsColor(mainPageBackground))
            Dim htmlForegroundColor As String = System.Drawing.ColorTranslator.ToHtml(HelperWpf.GetWinformsColor(mainPageForeground))
            ' The fragment is inserted into the body unchanged, without escaping, so any markup it
            ' contains is kept.
            Return "<html><head><style>" &
                "html { background-color: " & htmlBackgroundColor & "; color: " & htmlForegroundColor & "; } " &
                "body { background-color: " & htmlBackgroundColor & "; color: " & htmlForegroundColor & "; }" &
                "</style></head><body>" & value & "</body></html>"
        End Function
        <DataMember(EmitDefaultValue:=False)>
        Public Property WikipediaFullHtml As String
            Get
                Return _WikipediaFullHtml
            End Get
            Set(value As String)
                ' Wrapped the same way as WikipediaIntroHtml, so both HTML properties always hold
                ' a full page unless remote edit server mode returns the text unwrapped.
                value = WrapHtmlWithColors(If(value, ""))
                If _WikipediaFullHtml Is Nothing OrElse Not _WikipediaFullHtml.Equals(value) Then
                    _WikipediaFullHtml = value
                    NotifyPropertyChanged("WikipediaFullHtml")
                End If
            End Set
        End Property

        'Bluesky
        '/////////////////////////////////////////////

        <DataMember(EmitDefaultValue:=False)>
        Public Property BlueskyHandle As String
            Get
                Return _BlueskyHandle
            End Get
            Set(value As String)
                ' Stored as given, with the same change test as the other strings.
                If _BlueskyHandle Is Nothing OrElse Not _BlueskyHandle.Equals(value) Then
                    _BlueskyHandle = value
                    NotifyPropertyChanged("BlueskyHandle")
                End If
            End Set
        End Property

        Public Property BlueskyHandleSavedInDatabase As Boolean
            Get
                ' Like WikipediaPageSavedInDatabase, this flag is not a DataMember and is not
                ' serialized.
                Return _BlueskyHandleSavedInDatabase
            End Get
            Set(value As Boolean)
                If Not _BlueskyHandleSavedInDatabase.Equals(value) Then
                    _BlueskyHandleSavedInDatabase = value
                    NotifyPropertyChanged("BlueskyHandleSavedInDatabase")
                End If
            End Set
        End Property

        'Songfacts
        '/////////////////////////////////////////////

        <DataMember(EmitDefaultValue:=False)>
        Public Property SongfactsInfoLevel As InformationLevelEnum
            Get
                Return _SongfactsInfoLevel
            End Get
            Set(ByVal value As InformationLevelEnum)
                ' Starts at Loading or Disabled according to the constructor's onlineEnabled
                ' argument.
                If Not _SongfactsInfoLevel.Equals(value) Then
                    _SongfactsInfoLevel = value
                    NotifyPropertyChanged("SongfactsInfoLevel")
                End If
            End Set
        End Property
        <DataMember(EmitDefaultValue:=False)>
        Public Property ItemFacts As ItemFactsViewModel
            Get
                Return _ItemFacts
            End Get
            Set(ByVal value As ItemFactsViewModel)
                If _ItemFacts Is Nothing OrElse Not _ItemFacts.Equals(value) Then
                    ' The previous view model's Facts collection is emptied before the reference
                    ' is replaced.
                    _ItemFacts?.Facts?.Clear()
                    _ItemFacts = value
                    NotifyPropertyChanged("ItemFacts")
                End If
            End Set
        End Property
#End Region

#Region "Class Methods"

        ''' <summary>
        ''' Raised when a property value changes.
        ''' </summary>

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Give the user interface an opportunity to react to changed properties.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            ' RaiseEvent does nothing when no handlers are attached, so notifications are harmless
            ' before binding.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Leaves every field at its declared default, so the info levels start at Loading and all
        ''' selection indexes at -1.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' For SmartInfoItem, create an instance and prepare for background loading.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Public Sub New(onlineEnabled As Boolean)

            ' With online lookups off, both lookups are marked Disabled from the start; otherwise
            ' they wait in Loading until a fill method or lookup changes them.
            WikipediaInfoLevel = If(onlineEnabled, InformationLevelEnum.Loading, InformationLevelEnum.Disabled)
            SongfactsInfoLevel = If(onlineEnabled, InformationLevelEnum.Loading, InformationLevelEnum.Disabled)

        End Sub

        ''' <summary>
        ''' Create a new instance with data from a media item.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Public Sub New(item As MediaItem, onlineEnabled As Boolean)
            ' The shared constructor runs first so the info levels exist before the fill may lower
            ' them to None.
            Me.New(onlineEnabled)
            ' Images are not filled here; a later call to FillFromMediaItem with fillImages True
            ' is needed to load them.
            FillFromMediaItem(item, False, onlineEnabled)
        End Sub

        ''' <summary>
        ''' Fill this info item from a current media item.
        ''' </summary>
        ''' <remarks></remarks>

        Friend Sub FillFromMediaItem(item As MediaItem, fillImages As Boolean, onlineEnabled As Boolean)

            ' A Nothing item leaves the item as the constructor prepared it.
            If item Is Nothing Then
                Return
            End If

            ' Keeps a reference to the source item so that callers can get it back with
            ' GetInternalMediaItem.
            SetInternalMediaItem(item)

            MediaId = item.MediaId
            ExternalReference = item.ExternalReference
            ItemType = item.ItemType
            ItemTitle = item.ItemTitle
            AlbumTitle = item.AlbumTitle
            DisplayAs = item.DisplayAs
            ' Artists are replaced only when the source has some; otherwise any earlier list
            ' stays. Each entry is rebuilt with the ArtistInfo constructor.
            If item.Artists.Count > 0 Then
                Dim newArtists As New List(Of ArtistInfo)
                For Each innerartist As ArtistInfo In item.Artists
                    newArtists.Add(New ArtistInfo(innerartist))
                Next
                Artists = newArtists
            End If
            DisplayBy = item.DisplayBy

            If onlineEnabled Then
                ' Items of type Other keep their current lookup levels; other types are checked
                ' for whether a lookup can have any input.
                If ItemType <> MyriadItemTypes.Other Then
                    ' Songfacts is marked None only when both title and selected artist are blank;
                    ' for example, a title "X" with no artists keeps it Loading.
                    If String.IsNullOrWhiteSpace(ItemTitle) And String.IsNullOrWhiteSpace(SelectedArtistName) Then

                        SongfactsInfoLevel = InformationLevelEnum.None

                    End If
                    ' The fill never sets WikipediaPage, so on a fresh item this always sets
                    ' WikipediaInfoLevel to None unless a page was assigned earlier.
                    If String.IsNullOrWhiteSpace(WikipediaPage) Then

                        WikipediaInfoLevel = InformationLevelEnum.None

                    End If
                End If
            Else
                ' Offline mode overrides both levels regardless of item type.
                WikipediaInfoLevel = InformationLevelEnum.Disabled
                SongfactsInfoLevel = InformationLevelEnum.Disabled
            End If
            ' Without a release year the previous Year stays.
            If item.FirstReleaseYear.HasValue Then
                Year = item.FirstReleaseYear.Value
            End If
            If item.Copyright IsNot Nothing Then
                ISRC = item.Copyright.ISRC
            End If
            ' VB string comparison treats Nothing as empty, so this is true only for a non-empty
            ' id.
            If item.MusicBrainzId > "" Then
                MusicBrainzId = item.MusicBrainzId
            End If

            If item.Notes IsNot Nothing Then

                ' The notes are copied into a new collection; assigning it selects the first note
                ' through the setter.
                ItemNotes = New ObservableCollection(Of ItemNote)(item.Notes)

            End If

            ' Only the presence of notes moves the level to Results; an item without notes keeps
            ' its previous level.
            If HasItemNotes Then
                ItemNotesInfoLevel = InformationLevelEnum.Results
            End If

            'IMAGES
            '/////////////////////////////////////////////////////////////////
            If fillImages And item.ImageLocations IsNot Nothing Then
                ' Images are copied only when requested; the setter selects the first image when
                ' there is one.
                ImageLocations = New ObservableCollection(Of MediaImage)(item.ImageLocations)
            End If

            'FACTS
            '//////////////////////////////////////////////////////////////////////
            ItemFacts = Nothing

        End Sub

        ''' <summary>
        ''' Replaces each note that looks like a file reference with the text of that file, so
        ''' referenced scripts are shown live.
        ''' </summary>
        Friend Sub ResolveNoteReferences(ByVal databaseBasic As MyriadDatabaseBase)

            ' Without a database or without notes there is nothing to resolve.
            If databaseBasic Is Nothing OrElse Not HasItemNotes Then Return

            ' This type of note can reference the contents of a standalone text file that can be read live. Load the reference file here for display.

            For Each n In ItemNotes
                ' A note counts as a file reference when it has no carriage return and contains a
                ' dot followed by at least three characters; for example, "news.txt" matches,
                ' while "See p.2" does not.
                If n.Notes.IndexOf(vbCr, StringComparison.InvariantCultureIgnoreCase) < 0 And n.Notes Like "*.???*" Then
                    ' A Nothing result leaves the note text unchanged.
                    Dim fileContents = databaseBasic.ReadLiveReadScript(n.Notes)
                    If fileContents IsNot Nothing Then
                        ' File contents containing "<html" in any case are not shown; a fixed
                        ' resource message takes their place.
                        If fileContents.IndexOf("<html", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            n.Notes = My.Resources.DatabaseResources.SmartInfoCannotDisplayHtmlNotesText
                        Else
                            n.Notes = fileContents
                        End If

                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Create a new instance with data from a log item.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Public Sub New(item As LogItem, onlineEnabled As Boolean)
            ' As with media items, the shared constructor sets the initial levels before the fill.
            Me.New(onlineEnabled)
            FillFromLogItem(item, False, onlineEnabled)
            ' Repeated after the fill so the levels are Disabled even when FillFromLogItem returns
            ' early for a log item without the Good flag.
            If Not onlineEnabled Then
                SongfactsInfoLevel = InformationLevelEnum.Disabled
                WikipediaInfoLevel = InformationLevelEnum.Disabled
            End If
        End Sub

        ''' <summary>
        ''' Fills this info item from a past log item.
        ''' </summary>
        ''' <remarks></remarks>

        Friend Sub FillFromLogItem(item As LogItem, fillImages As Boolean, onlineEnabled As Boolean)

            ' Log items without the Good status bit are skipped entirely; for example, a status
            ' with that bit clear fills nothing.
            If item Is Nothing OrElse
            (item.ItemStatus And LogItemStatusEnum.Good) = 0 Then
                Return
            End If

            ' Also stores the log item's media item, so both references stay consistent.
            SetInternalLogItem(item)

            MediaId = item.MediaId
            ' Prefers the linked media item's external reference when it is non-empty, and
            ' otherwise uses the reference recorded on the log item.
            ExternalReference = If(item?.MediaItem?.ExternalReference > "", item.MediaItem.ExternalReference, item.MediaExternalReference)
            ItemType = item.ItemType
            ItemTitle = item.ItemTitle

            ' These become Nothing when the log item has no media item, replacing any earlier
            ' values.
            AlbumTitle = item?.MediaItem?.AlbumTitle
            DisplayAs = item?.MediaItem?.DisplayAs
            DisplayBy = item?.MediaItem?.DisplayBy
            ' The media item's title overrides the log title only when it is not blank.
            If Not String.IsNullOrWhiteSpace(item?.MediaItem?.ItemTitle) Then
                ItemTitle = item.MediaItem.ItemTitle
            End If
            ' The log's artists are the default, and the media item's list replaces them when it
            ' has at least one entry; for example, log [A] with media [A, B] gives [A, B].
            Dim itemArtists As List(Of ArtistInfo) = item?.Artists?.ToList()
            If item?.MediaItem?.Artists IsNot Nothing AndAlso item.MediaItem.Artists.Count > 0 Then
                itemArtists = item.MediaItem.Artists.ToList
            End If
            If itemArtists IsNot Nothing AndAlso itemArtists.Any() Then
                Dim newArtists As New List(Of ArtistInfo)
                For Each innerartist As ArtistInfo In itemArtists
                    ' Artists with a Nothing or empty name are dropped, because VB treats Nothing
                    ' as empty in this comparison.
                    If innerartist.ArtistName > "" Then
                        newArtists.Add(New ArtistInfo(innerartist))
                    End If
                Next
                Artists = newArtists
            End If

            'first, decide whether we need to look anything up at all.
            If onlineEnabled Then
                ' Same lookup decisions as in FillFromMediaItem: Songfacts becomes None only
                ' without title and artist, and Wikipedia becomes None when no page is set.
                If ItemType <> MyriadItemTypes.Other Then
                    If String.IsNullOrWhiteSpace(ItemTitle) And String.IsNullOrWhiteSpace(SelectedArtistName) Then

                        SongfactsInfoLevel = InformationLevelEnum.None

                    End If
                    If String.IsNullOrWhiteSpace(WikipediaPage) Then

                        WikipediaInfoLevel = InformationLevelEnum.None

                    End If
                End If
            Else
                ' Offline mode disables both lookups whatever the item type.
                SongfactsInfoLevel = InformationLevelEnum.Disabled
                WikipediaInfoLevel = InformationLevelEnum.Disabled
            End If

            If item.Notes IsNot Nothing Then
                ' Log notes are ordered by NoteType before they are stored, so notes of one type
                ' sit together.
                ItemNotes = New ObservableCollection(Of ItemNote)(item.Notes.OrderBy(Function(n) n.NoteType).Select(Function(n) n))
            End If

            ' Everything below comes from the linked media item and is skipped for log entries
            ' without one.
            If item.MediaItem IsNot Nothing Then

                ' Reassigned here from the media item; the values match those set near the top of
                ' the method.
                DisplayBy = item.MediaItem.DisplayBy
                DisplayAs = item.MediaItem.DisplayAs

                ' The year, ISRC and MusicBrainz id follow the same conditions as in
                ' FillFromMediaItem.
                If item.MediaItem.FirstReleaseYear.HasValue Then
                    Year = item.MediaItem.FirstReleaseYear.Value
                End If

                If item.MediaItem.Copyright IsNot Nothing Then
                    ISRC = item.MediaItem.Copyright.ISRC
                End If

                If item.MediaItem.MusicBrainzId > "" Then
                    MusicBrainzId = item.MediaItem.MusicBrainzId
                End If

                If item.MediaItem.Notes IsNot Nothing Then

                    ' Media notes are accumulative. The content is developed as an editor works and the media note is a work in progress or scratchpad. For that reason, we reference only the valid media notes for each type.

                    ' Obtain the most recent version of all valid notes, including those more recent than the log item time.
                    Dim mediaNotes As IEnumerable(Of ItemNote) = item.MediaItem.Notes.Where(Function(n) n.IsValidNow).OrderBy(Function(n) n.NoteType).Select(Function(n) New ItemNote(n.Notes, n.NoteType))

                    ' Add each valid media note that is not already among the log-item notes.
                    For Each mediaNote In mediaNotes
                        ' A media note matches a log note when both the type and the text agree,
                        ' ignoring case under the current culture.
                        Dim logNote As ItemNote = ItemNotes.Where(Function(n) n.NoteType = mediaNote.NoteType AndAlso
                    n.Notes.Equals(mediaNote.Notes, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault()
                        If logNote Is Nothing Then
                            ItemNotes.Add(mediaNote)
                        End If
                    Next

                    ' When at least one valid media note exists, the collection ends up holding
                    ' only the media notes; otherwise the log notes remain.
                    If mediaNotes.Count > 0 Then
                        ' Overwrite all of the "item notes" with the new media notes.
                        ItemNotes = New ObservableCollection(Of ItemNote)(mediaNotes)
                    End If

                End If

                'IMAGES
                '/////////////////////////////////////////////////////////////////
                If fillImages And item.MediaItem.ImageLocations IsNot Nothing Then
                    ' Images come from the media item, not the log item, and only when requested.
                    ImageLocations = New ObservableCollection(Of MediaImage)(item.MediaItem.ImageLocations)
                End If

            End If

            ' The level becomes Results only when notes remain after the merge.
            If HasItemNotes Then
                ItemNotesInfoLevel = InformationLevelEnum.Results
            End If

            'FACTS
            '//////////////////////////////////////////////////////////////////////
            ItemFacts = Nothing

        End Sub

        ''' <summary>
        ''' Sets only the media item reference; no displayed property changes.
        ''' </summary>
        Public Sub SetInternalMediaItem(item As MediaItem)
            _MediaItem = item
        End Sub
        ''' <summary>
        ''' Returns whatever was last stored, which is Nothing for items that were not filled from a
        ''' source.
        ''' </summary>
        Public Function GetInternalMediaItem() As MediaItem
            Return _MediaItem
        End Function

        Public Sub SetInternalLogItem(item As LogItem)
            ' Also replaces the stored media item with the log's, or with Nothing when the log
            ' item has none.
            _LogItem = item
            SetInternalMediaItem(item?.MediaItem)
        End Sub
        Public Function GetInternalLogItem() As LogItem
            ' Nothing unless the item was filled from, or set with, a log item.
            Return _LogItem
        End Function

        ''' <summary>
        ''' Determines whether this info item has the same title and artist name(s) (if any) as indicated.
        ''' </summary>
        ''' <remarks>
        ''' This is used to determine whether two SmartInfoItems are the same, without exposing the internal artist
        ''' list or the information properties.
        ''' </remarks>

        Public Function IsSame(title As String, artists As List(Of ArtistInfo)) As Boolean

            ' Titles must match exactly under ordinal, case-sensitive comparison; a Nothing title
            ' matches only Nothing.
            If _ItemTitle Is Nothing Then
                If title IsNot Nothing Then
                    Return False
                End If
            Else
                If Not _ItemTitle.Equals(title) Then
                    Return False
                End If
            End If

            ' Artists are compared only when both lists exist; if either is Nothing, the titles
            ' alone decide.
            If _Artists IsNot Nothing And artists IsNot Nothing Then

                ' Names are joined in order, so [A, B] against [B, A] gives "A|B" against "B|A",
                ' which counts as different.
                Dim a1 As String = String.Join("|", _Artists.Select(Function(a) a.ArtistName))
                Dim a2 As String = String.Join("|", artists.Select(Function(a) a.ArtistName))

                If Not String.Equals(a1, a2) Then
                    Return False
                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' The first call empties and drops the facts, artists, images and notes; later calls do
        ''' nothing because disposedValue is set.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    ItemFacts?.Facts?.Clear()
                    ' Goes through the Artists property, which creates an empty list first if none
                    ' exists; the field is then set to Nothing below.
                    Artists?.Clear()
                    ImageLocations?.Clear()
                    ItemNotes?.Clear()
                End If

                ' The references are released even when disposing is False, so the collections
                ' become eligible for collection.
                _ItemFacts = Nothing
                _Artists = Nothing
                _ImageLocations = Nothing
                _ItemNotes = Nothing
                disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "Private Properties"

        ''' <summary>
        ''' The information that belongs to the media item.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Private _ItemType As MyriadItemTypes
        Private _MediaId As Integer
        Private _ExternalReference As String
        Private _ItemTitle As String
        Private _DisplayAs As String
        Private _Artists As List(Of ArtistInfo)
        ''' <summary>
        ''' -1 means no artist is selected; the Artists setter and the SelectedArtistIndex setter
        ''' keep it at -1 or within the list.
        ''' </summary>
        Private _SelectedArtistIndex As Integer = -1
        Private _DisplayBy As String
        Private _AlbumTitle As String
        Private _Year As Short
        Private _ISRC As String
        Private _MusicBrainzId As String

        ''' <summary>
        ''' A plain field: changing it raises no PropertyChanged, and it is not serialized.
        ''' </summary>
        Friend InfoStatus As InfoStatusEnum = InfoStatusEnum.None
        Public Enum InfoStatusEnum
            None = 0
            Loading = 1
            Finished = 2
            Cancelled = 3
        End Enum

        ''' <summary>
        ''' The aliases share values with the main names, for example Found equals Results, so
        ''' either name matches the same state in comparisons.
        ''' </summary>
        Public Enum InformationLevelEnum
            None = 0
            NoResults = 1
            Loading = 2
            Results = 4
            Disabled = 10
            ' Names the lookup windows use for the same states.
            NotAvailable = None
            Waiting = Loading
            NotFound = NoResults
            Found = Results
        End Enum

        'notes
        '////////////////////////////////////////
        Private _ItemNotesInfoLevel As InformationLevelEnum = InformationLevelEnum.Loading
        ''' <summary>
        ''' Starts as Nothing; HasItemNotes and SelectedItemNote both handle that case.
        ''' </summary>
        Private _ItemNotes As ObservableCollection(Of ItemNote)
        Private _SelectedItemNoteIndex As Integer = -1

        'images
        '/////////////////////////////////////////
        Private _ImageLocations As ObservableCollection(Of MediaImage)
        Private _SelectedImageLocationIndex As Integer = -1
        ''' <summary>
        ''' Lookups start at Loading until a constructor or fill method sets another level.
        ''' </summary>
        Private _WikipediaInfoLevel As InformationLevelEnum = InformationLevelEnum.Loading
        Private _WikipediaPage As String
        Private _WikipediaPageSavedInDatabase As Boolean
        Private _WikipediaIntroHtml As String
        Private _WikipediaFullHtml As String
        Private _BlueskyHandle As String
        Private _BlueskyHandleSavedInDatabase As Boolean
        ''' <summary>
        ''' With EmitDefaultValue False, a level of None (0) is not written during serialization.
        ''' </summary>
        Private _SongfactsInfoLevel As InformationLevelEnum = InformationLevelEnum.Loading
        Private _ItemFacts As ItemFactsViewModel

        'register a connection to the source media item as programmed or in the log.
        'There is no way to populate this from a remote edit server. However, we must not require data from this when actually in remote edit server mode. The purpose of this property is to improve efficiency when getting the item from the same local database that the SmartInfoEngine lives in.
        Private _MediaItem As MediaItem = Nothing

        'register connection to the item in the main log.
        Private _LogItem As LogItem = Nothing

#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Set by the first Dispose call so that cleanup runs only once.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls
#End Region

    End Class

End Namespace
