' Holds one entry of a now-playing list: its type, title, artist names, a start and end time
' window, and a category. Each setter raises PropertyChanged only when the value really changes.
' The Start and End setters keep each other in step so that Start does not end up after End, and
' both recompute Length, whose setter is private. GetXml and SetXml turn the item into an "item"
' XElement and back. SetXml assigns Start before End so that End can fall back to the Start it has
' just read. The DataMember attributes drive data-contract serialization, and the constructors
' build an item either from a time window or from a MediaItem.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

'only a few properties to be shown in PropertyGrids for the store, ...
<DebuggerDisplay("{Start}: {ItemTitle} by {ArtistNames}")>
Public Class MediaNowPlayingItem
  Implements INotifyPropertyChanged

#Region "Read/Write Properties"
  <DataMember(EmitDefaultValue:=False)>
  Public Property TrackNumber() As Integer
    Get
      Return _TrackNumber
    End Get

    Set(ByVal value As Integer)
      ' Each setter in this class returns early on an equal value, so listeners hear only about
      ' real changes.
      If _TrackNumber.Equals(value) Then Exit Property
      _TrackNumber = value
      NotifyPropertyChanged("TrackNumber")
    End Set
  End Property
  Private _TrackNumber As Integer

  ''' <summary>
  ''' Serialized under the name Type, and the JSON converter writes the enum value by its name.
  ''' </summary>
  <DataMember(Name:="Type", EmitDefaultValue:=False)>
  <DefaultValue(MediaItemTypes.Song)>
  <JsonConverter(GetType(EnumNameJsonConverter))>
  Public Property ItemType() As MediaItemTypes
    Get
      Return _ItemType
    End Get

    Set(ByVal value As MediaItemTypes)
      If _ItemType.Equals(value) Then Exit Property
      _ItemType = value
      NotifyPropertyChanged("ItemType")
    End Set
  End Property
  Private _ItemType As MediaItemTypes = MediaItemTypes.Song

  <DataMember(Name:="Title", EmitDefaultValue:=False)>
  <DefaultValue("")>
  Public Property ItemTitle() As String
    Get
      Return _ItemTitle
    End Get

    Set(ByVal value As String)
      ' When the stored title is Nothing the comparison is skipped, so any assignment, even of
      ' Nothing, still raises PropertyChanged.
      If _ItemTitle IsNot Nothing AndAlso _ItemTitle.Equals(value) Then Exit Property
      _ItemTitle = value
      NotifyPropertyChanged("ItemTitle")
    End Set
  End Property
  Private _ItemTitle As String = ""

  <DataMember(Name:="Artists", EmitDefaultValue:=False)>
  Public Property Artists() As List(Of String)
    Get
      ' The list is created on first read so that callers can Add without a null check. If the
      ' setter stores Nothing again, the next read replaces it with an empty list.
      If _Artists Is Nothing Then
        _Artists = New List(Of String)
      End If
      Return _Artists
    End Get

    Set(ByVal value As List(Of String))
      ' List.Equals compares references, not contents, so assigning a new list with the same names
      ' still raises PropertyChanged.
      If _Artists IsNot Nothing AndAlso _Artists.Equals(value) Then Exit Property
      _Artists = value
      NotifyPropertyChanged("Artists")
    End Set
  End Property
  Private _Artists As List(Of String)

  Public ReadOnly Property ArtistNames() As String
    Get
      ' Tests the backing field rather than Artists, so this check does not trigger the lazy
      ' creation. The names are joined with a comma and a space; for example, A and B give "A, B".
      If Not HasItems(_Artists) Then Return ""

      Return String.Join(", ", Artists)
    End Get
  End Property

  ''' <summary>
  ''' Order puts End before Start in serialized output, so on reading back the End setter runs first
  ''' and the Start setter then computes Length against the real End.
  ''' </summary>
  <DataMember(EmitDefaultValue:=False, Order:=1)>
  Public Property Start() As TimeSpan
    Get
      Return _Start
    End Get

    Set(ByVal value As TimeSpan)
      If _Start.Equals(value) Then Exit Property
      _Start = value

      'are we dealiung with 0 length?
      If _Start > _End Then
        [End] = _Start
      Else   'update the length
        UpdateLength()
      End If

      NotifyPropertyChanged("Start")
    End Set
  End Property
  Private _Start As TimeSpan

  ''' <summary>
  ''' Length is End minus Start. The only other writer of Length is the MediaItem constructor.
  ''' </summary>
  Private Sub UpdateLength()
    Length = _End - _Start
  End Sub
  <IgnoreDataMember>
  Public Property Length() As TimeSpan
    Get
      Return _Length
    End Get

    Private Set(ByVal value As TimeSpan)
      If _Length.Equals(value) Then Exit Property
      _Length = value
      NotifyPropertyChanged("Length")
    End Set
  End Property
  Private _Length As TimeSpan

  Public ReadOnly Property HasLength() As Boolean
    Get
      ' True only for a positive span, so a zero-length window reports False.
      Return _Length > TimeSpan.Zero
    End Get
  End Property

  <DataMember(EmitDefaultValue:=False, Order:=0)>
  Public Property [End]() As TimeSpan
    Get
      Return _End
    End Get

    Set(ByVal value As TimeSpan)
      If _End.Equals(value) Then Exit Property
      _End = value
      NotifyPropertyChanged("End")

      'are we dealiung with 0 length?
      If _End < _Start Then
        _Start = _End
        NotifyPropertyChanged("Start")
      End If
      'update the length
      UpdateLength()
    End Set
  End Property
  Private _End As TimeSpan

  ''' <summary>
  ''' Whenever newStart &lt;= newEnd the item ends with exactly that pair, whatever the old window
  ''' was. If newStart &gt; newEnd, End is assigned last and pulls Start down, so both become
  ''' newEnd.
  ''' </summary>
  Public Sub SetStartAndEnd(newStart As TimeSpan, newEnd As TimeSpan)
    Start = newStart
    [End] = newEnd
  End Sub

  <DataMember(EmitDefaultValue:=False)>
  Public Property CategoryName() As String
    Get
      Return _CategoryName
    End Get

    Set(ByVal value As String)
      ' Same rule as ItemTitle: with a Nothing field, every assignment raises the event.
      If _CategoryName IsNot Nothing AndAlso _CategoryName.Equals(value) Then Exit Property
      _CategoryName = value
      NotifyPropertyChanged("CategoryName")
    End Set
  End Property
  Private _CategoryName As String

#End Region


  'FROM SCHEDULE ITEM...
  '=========================================================================================================================
  Public Overridable Function GetXml() As XElement
    ' Writes type, an optional CDATA title, an artists element with one CDATA artist for each
    ' non-blank name, start, and end. TrackNumber and CategoryName are neither written here nor
    ' read by SetXml.
    Dim xml = New XElement(XName.Get("item"))
    xml.Add(ItemType.ToXElement("type"))
    ' Adding Nothing to an XElement adds no content, so a blank title, like each blank artist
    ' below, is left out instead of being written empty.
    xml.Add(If(String.IsNullOrWhiteSpace(ItemTitle), Nothing, ItemTitle.ToXElementCData("title")))

    'v6.3.3 quick fix to solve SMX <> Rds data: We store the SMX Artist String in the first artist...
    'v6.6: we now need to store the artists in a list; we keep the SMX string version for the RDS strings...
    xml.Add(
      New XElement(XName.Get("artists"),
        Enumerable.Select(Enumerable.Range(1, Artists.Count),
          Function(i) If(String.IsNullOrWhiteSpace(_Artists(i - 1)), Nothing, _Artists(i - 1).ToXElementCData("artist"))
        )
      )
    )

    xml.Add(_Start.ToXElement("start"))
    ' A zero-length item leaves out end. SetXml then defaults End to Start, so reading it back
    ' gives the same window.
    xml.Add(If(_End <= _Start, Nothing, _End.ToXElement("end")))

    Return xml
  End Function
  '-------------------------------------------------------------------------------------------------------------------------------------
  Public Function SetXml(itemX As XElement) As Boolean
    ' A missing or childless element returns False and changes nothing. Otherwise every field read
    ' below is overwritten.
    If itemX Is Nothing Then Return False
    If Not itemX.HasElements Then Return False

    ItemType = ReadSettingFromXml(itemX, "type", MediaItemTypes.Song)
    ItemTitle = ReadSettingFromXml(itemX, "title", "")

    'v6.6
    Me.Artists = New List(Of String)
    ' Takes every child of every artists element whatever its name, skipping blank values, which
    ' matches GetXml dropping blank artists.
    For Each artist In itemX.Elements(XName.Get("artists")).Elements().ToList
      If Not String.IsNullOrWhiteSpace(artist.Value) Then Me.Artists.Add(artist.Value)
    Next

    ' For example, with an old window of 0:00–1:40, a start of 0:10 and no end element, Start
    ' gives Length 1:30 and End then becomes 0:10, so Length is 0.
    Start = ReadSettingFromXml(itemX, "start", TimeSpan.Zero)
    [End] = ReadSettingFromXml(itemX, "end", Start)
    Return True
  End Function

  '-------------------------------------------------------------------------------------------------------------------------------------
  Public Sub New()
  End Sub

  '-------------------------------------------------------------------------------------------------------------------------------------
  Public Sub New(start As TimeSpan, ByVal [end] As TimeSpan)
    ' Goes through SetStartAndEnd so that Length is computed and the Start/End rule applies.
    Me.SetStartAndEnd(start, [end])
  End Sub

  '-------------------------------------------------------------------------------------------------------------------------------------
  Public Sub New(mediaItem As MediaItem)
    ' A Nothing mediaItem leaves the defaults. Length is copied from Extro.Start while Start and
    ' End stay zero, so HasLength can be True with an empty window. Any later change to Start or
    ' End recomputes Length from the window.
    If mediaItem IsNot Nothing Then
      With mediaItem
        Me.ItemType = .ItemType
        Me.ItemTitle = .ItemTitle
        'v6.6 artist list (strings)
        Me.Artists = .Artists.Select(Function(a) a.ArtistName).ToList
        Me.Length = .Extro.Start
      End With
    End If
  End Sub
#Region "INotifyPropertyChanged Members"

  '-------------------------------------------------------------------------------------------------------------------------------------
  Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  '-------------------------------------------------------------------------------------------------------------------------------------
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    ' Raised on the calling thread. A single Start or End assignment can raise several of these
    ' events in a row.
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub
#End Region
End Class
