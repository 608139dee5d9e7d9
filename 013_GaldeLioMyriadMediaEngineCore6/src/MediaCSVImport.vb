' Describes media records for import and saving: rows read from a CSV file, image locations,
' hour-of-day restrictions for one weekday, and typed info rows. CsvHelper maps each CSV column
' onto a row property by any of the header names the attributes list. Images and info rows write
' themselves to XML elements that their SetXml methods read back. Restrictions store 24 hourly
' flags and, for data contract serialization, pack them into one integer. Property setters return
' early when the value is unchanged and otherwise raise PropertyChanged.
Imports System.IO
Imports GaldeLio.Common.Logging
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization

Imports CsvHelper
Imports CsvHelper.Configuration
Imports CsvHelper.Configuration.Attributes

''' <summary>
''' One CSV row. A Name attribute with an array lets CsvHelper accept any of those headers for the
''' column, so "Song Title" and "songtitle" both fill SongTitle. Properties without the attribute
''' are matched by their own name.
''' </summary>
Public Class SimpleMediaCSV
#Region "Properties"

    <Name("Album ID")> Public Property AlbumID As Long 'Populated with the ISBN number (NB not validated)
    <Name("Track No")> Public Property TrackNo As Integer 'Track No of the track on the Album (NB not validated)
    <Name(New String() {"Title", "Song Title", "Item Title", "ItemTitle", "songtitle"})> Public Property SongTitle As String
    <Name(New String() {"displayas", "display as"})> Public Property DisplayAs As String 'Display As comment
    <Name(New String() {"Artist Name", "artistname", "artist", "artist1", "artist1name", "artist 1", "agency"})> Public Property ArtistName As String
    <Name(New String() {"artist2", "artist2name", "artist 2"})> Public Property Artist2 As String
    <Name(New String() {"artist3", "artist3name", "artist 3"})> Public Property Artist3 As String
    <Name(New String() {"displayby", "display by"})> Public Property DisplayBy As String 'Display By comment
    <Name(New String() {"license", "licenseorg"})> Public Property License As String 'License Organisation Name
    <Name(New String() {"Composer(s)", "Composer", "composers"})> Public Property Composers As String
    <Name(New String() {"Publisher(s)", "Publisher", "publishers"})> Public Property Publishers As String
    <Name(New String() {"Record Label", "Label", "RecordLabel"})> Public Property Label As String
    Public Property ISRC As String
    Public Property MusicBrainzId As String
    <Name(New String() {"PRS TuneCode", "PRS"})> Public Property PRSTunecode As String
    <Name(New String() {"record no", "recording no", "record number", "recording number"})> Public Property RecordingNumber As String
    <Name("ISWC Number")> Public Property ISWCNumber As String
    <Name(New String() {"Album Title", "Album", "albumtitle"})> Public Property AlbumTitle As String
    ''' <summary>
    ''' Held as a DateTime, so the column text must be something CsvHelper's DateTime conversion
    ''' accepts.
    ''' </summary>
    Public Property Duration As DateTime
    <Name("Product Artist")> Public Property ProductArtist As String
    Public Property TrackNoB As Integer
    <Name("Work Title")> Public Property WorkTitle As String
    <Name(New String() {"Track Release Year", "trackreleaseyear", "Year"})> Public Property TrackReleaseYear As Integer
    <Name("Product Release Year")> Public Property ProductReleaseYear As String
    <Name(New String() {"ExtRef", "ExternalReference", "external ref", "external reference", "ext ref", "reference"})> Public Property ExtRef As String
    <Name(New String() {"Item Type", "ItemType"})> Public Property ItemType As String

#End Region

End Class

''' <summary>
''' Holds up to three locations, one for each image size, addressed by ImageTypeEnum.
''' </summary>
<DataContract> Public Class MediaImage
    Public Sub New()

    End Sub

    Public Sub New(filename As String)
        Me.Location = filename
    End Sub

    ''' <summary>
    ''' The alias members share numbers with the first three, so Small returns the same value as
    ''' SmallThumbNail. The three crop kinds have no location and return "".
    ''' </summary>
    Function GetLocation(picType As ImageTypeEnum) As String
        Select Case picType
            Case ImageTypeEnum.Standard
                Return Location
            Case ImageTypeEnum.SmallThumbNail
                Return SmallThumbnailLocation
            Case ImageTypeEnum.MediumThumbnail
                Return MediumThumbnailLocation
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns False without storing anything for the crop kinds, and True once a location is
    ''' written.
    ''' </summary>
    Function SetLocation(picType As ImageTypeEnum, value As String) As Boolean
        Select Case picType
            Case ImageTypeEnum.Standard
                Me.Location = value
            Case ImageTypeEnum.SmallThumbNail
                Me.SmallThumbnailLocation = value
            Case ImageTypeEnum.MediumThumbnail
                Me.MediumThumbnailLocation = value
            Case Else
                Return False
        End Select

        Return True
    End Function

    <DataMember(EmitDefaultValue:=False)> Public Property Location As String
    <DataMember(EmitDefaultValue:=False)> Public Property SmallThumbnailLocation As String
    <DataMember(EmitDefaultValue:=False)> Public Property MediumThumbnailLocation As String

    ''' <summary>
    ''' The aliases share values, so UncroppedImage and ArtistPicture are both 0. The crop kinds
    ''' follow as 3, 4 and 5.
    ''' </summary>
    Public Enum ImageTypeEnum
        Standard
        SmallThumbNail
        MediumThumbnail
        ' Other names the callers give these images, then the square crops they ask for.
        UncroppedImage = Standard
        Small = SmallThumbNail
        Medium = MediumThumbnail
        ArtistPicture = Standard
        StretchToFitSquare
        CropSquare
        CropThumbnail
    End Enum

    ''' <summary>
    ''' DeLocalised strips each location down to its file name, so "C:\img\a.jpg" is written as
    ''' "a.jpg". Every other mode writes the stored values unchanged.
    ''' </summary>
    Public Function GetXml(fieldContents As FieldContentsTypeEnum) As System.Xml.Linq.XElement
        Select Case fieldContents
            Case FieldContentsTypeEnum.DeLocalised
                'Collapse paths to just be filenames.
                Dim imageX As New System.Xml.Linq.XElement(XName.Get("image", ""))

                imageX.Add(XmlFn.ToXElement(Path.GetFileName(Me.Location), XName.Get("location")))
                imageX.Add(XmlFn.ToXElement(Path.GetFileName(Me.SmallThumbnailLocation), XName.Get("smallThumbnailLocation")))
                imageX.Add(XmlFn.ToXElement(Path.GetFileName(Me.MediumThumbnailLocation), XName.Get("mediumThumbnailLocation")))
                Return imageX

            Case Else
                Dim imageX As New System.Xml.Linq.XElement(XName.Get("image", ""))

                imageX.Add(XmlFn.ToXElement(_Location, XName.Get("location")))
                imageX.Add(XmlFn.ToXElement(_SmallThumbnailLocation, XName.Get("smallThumbnailLocation")))
                imageX.Add(XmlFn.ToXElement(_MediumThumbnailLocation, XName.Get("mediumThumbnailLocation")))
                Return imageX
        End Select
    End Function

    ''' <summary>
    ''' Rejects a null element or one not named "image", compared case-insensitively. Each read
    ''' passes the current value as its fallback argument.
    ''' </summary>
    Public Function SetXml(imageX As XElement) As Boolean
        If (imageX Is Nothing) Then Return False

        If imageX.Name.LocalName.ToLower <> "image" Then Return False

        Me.Location = XmlFn.ReadSettingFromXml(imageX, "location", Me.Location)
        Me.SmallThumbnailLocation = XmlFn.ReadSettingFromXml(imageX, "smallThumbnailLocation", Me.SmallThumbnailLocation)
        Me.MediumThumbnailLocation = XmlFn.ReadSettingFromXml(imageX, "mediumThumbnailLocation", Me.MediumThumbnailLocation)

        Return True
    End Function

End Class

''' <summary>
''' Stores one weekday's 24 hourly flags. Index 0 is hour 0, and any nonzero entry counts as
''' restricted.
''' </summary>
<DataContract> Public Class DayHourRestriction
    Implements IDisposable, INotifyPropertyChanged

    <DataMember(EmitDefaultValue:=False)> Public Property DayOfWeek As Integer
    ''' <summary>
    ''' WeekdayName is called with Monday as the first day, so DayOfWeek 1 shows as Monday's short
    ''' name. It expects values 1 to 7.
    ''' </summary>
    Public ReadOnly Property DayOfWeekCaption As String
        Get
            Return WeekdayName(DayOfWeek, True, FirstDayOfWeek.Monday)
        End Get
    End Property

    Private _HourRestrictions As ObservableCollection(Of Integer) = New ObservableCollection(Of Integer)

    Public Property HourRestrictions() As ObservableCollection(Of Integer)
        Get
            Return _HourRestrictions
        End Get
        Set(ByVal value As ObservableCollection(Of Integer))
            ' ObservableCollection compares by reference here, so only the same collection
            ' instance is skipped. An equal copy still replaces the list and raises
            ' PropertyChanged.
            If _HourRestrictions Is Nothing = False AndAlso _HourRestrictions.Equals(value) Then Return

            _HourRestrictions = value
            Me.NotifyPropertyChanged("HourRestrictions")
        End Set
    End Property

    ''' <summary>
    ''' Sets bit ctr for each nonzero entry. If only hours 0 and 3 are nonzero, the result is 1 + 8
    ''' = 9.
    ''' </summary>
    Public Function GetDayHourRestrictionValue() As Integer
        Dim retVal As Integer = 0
        For ctr As Integer = 0 To Me.HourRestrictions.Count - 1
            If Me.HourRestrictions(ctr) = 0 Then Continue For

            retVal = CInt(retVal Or CLng(Math.Pow(2, ctr)))
        Next
        Return retVal
    End Function
    ''' <summary>
    ''' Always builds exactly 24 entries, so bits above 23 are ignored. Each entry is 1 or 0, which
    ''' means an entry of 5 comes back as 1 after a round trip. A value of 9 sets entries 0 and 3.
    ''' </summary>
    Public Sub SetDayHourRestrictionValue(value As Integer)
        Dim ar As New ObservableCollection(Of Integer)
        For ctr As Integer = 0 To 23
            ar.Add(If(CBool(value And CLng(Math.Pow(2, ctr))), 1, 0))
        Next
        Me.HourRestrictions = ar
    End Sub
    ''' <summary>
    ''' The data contract stores this packed integer under the name "HourRestrictions" in place of
    ''' the collection, which has no DataMember. When every hour is clear the value is 0, and it is
    ''' left out.
    ''' </summary>
    <DataMember(Name:="HourRestrictions", EmitDefaultValue:=False)>
    Private Property HourRestrictionsSerializer() As Integer
        Get
            Return GetDayHourRestrictionValue()
        End Get
        Set(ByVal value As Integer)
            SetDayHourRestrictionValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Data contract deserialization does not run the constructor or field initializers. Without
    ''' this reset, an object whose hours were omitted as 0 would end up with no collection at all.
    ''' </summary>
    <OnDeserializing>
    Private Sub OnDeserializingHours(context As StreamingContext)
        SetDayHourRestrictionValue(0)
    End Sub

    ''' <summary>
    ''' A new object starts with 24 zero entries, so GetDayHourRestrictionValue returns 0 and
    ''' CheckIsSetToDefaults returns True.
    ''' </summary>
    Public Sub New()
        Dim ar As New List(Of Integer)
        For ctr As Integer = 0 To 23
            ar.Add(0)
        Next
        Me.HourRestrictions = New ObservableCollection(Of Integer)(ar)
    End Sub
#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clearing the list and setting it to Nothing raises PropertyChanged. Repeat calls do
        ' nothing.
        If Not disposedValue Then
            If disposing Then
                Me.HourRestrictions?.Clear()
                Me.HourRestrictions = Nothing
            End If


        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

    Public Function CheckIsSetToDefaults() As Boolean
        ' Nothing counts as default, which covers a disposed object.
        If Me.HourRestrictions Is Nothing Then Return True
        If Me.HourRestrictions.Any(Function(v) v <> 0) Then Return False

        Return True
    End Function
End Class

''' <summary>
''' One typed row attached to a media item. InfoType says how Value and StringValue are to be read.
''' </summary>
Public Class MediaItemInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The state of an info row: 1 marks it selected.
    ''' </summary>
    Public Enum BitMapEnum
        Selected = 1
    End Enum

    ''' <summary>
    ''' The aliases share numbers with the first four members. Enum.TryParse accepts either name,
    ''' and both give the same stored value.
    ''' </summary>
    Public Enum InfoTypeEnum
        MediaListMember = 1 'Value contains MediaListId if UseMembers=True (or 1|MediaListId in infoX)
        MediaListAllMustBeValid = 2 'StringValue contains comma delimited set of MediaListIDs (or 1|MediaListIDs in infoX) - must be in all of these
        CommandText = &H1001
        NowPlayingUpdate = &H2001
        ' Other names the callers give these types: the database writes a group's members and
        ' its must-all-be-valid option, the command text and the now playing items under the
        ' second names and reads them back under the first.
        RelatedItem = MediaListMember
        MediaItemId = MediaListMember
        GroupContainerOptions = MediaListAllMustBeValid
        RequireAllMediaItemsValid = MediaListAllMustBeValid
        CommandExecute = CommandText
        NowPlaying = NowPlayingUpdate
        NowPlayingItems = NowPlayingUpdate
    End Enum

    Private _InfoType As InfoTypeEnum
    Public Property InfoType() As InfoTypeEnum
        Get
            Return Me._InfoType
        End Get
        Set(ByVal value As InfoTypeEnum)
            If _InfoType.Equals(value) Then Return

            _InfoType = value
            Me.NotifyPropertyChanged("InfoType")
        End Set
    End Property
    Private _InfoIndex As Integer
    Public Property InfoIndex() As Integer
        Get
            Return _InfoIndex
        End Get
        Set(ByVal value As Integer)
            If _InfoIndex.Equals(value) Then Return
            _InfoIndex = value
            Me.NotifyPropertyChanged("InfoIndex")
        End Set
    End Property

    Private _StationId As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Property StationId() As Integer?
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer?)
            ' When no station is stored, any assignment notifies, including assigning Nothing
            ' again.
            If _StationId.HasValue = True AndAlso _StationId.Equals(value) Then Return
            _StationId = value
            Me.NotifyPropertyChanged("StationId")
        End Set
    End Property


    Private _InfoState As Integer
    Public Property InfoState() As Integer
        Get
            Return Me._InfoState
        End Get
        Set(ByVal value As Integer)
            If _InfoState.Equals(value) Then Return
            _infoState = value
            Me.NotifyPropertyChanged("InfoState")
        End Set
    End Property

    Private _Value As Integer
    Public Property Value() As Integer
        Get
            Return Me._Value
        End Get
        Set(ByVal newValue As Integer)
            If _Value.Equals(newValue) Then Return
            _Value = newValue
            Me.NotifyPropertyChanged("Value")
        End Set
    End Property
    Private _StringValue As String
    Public Property StringValue() As String
        Get
            Return Me._StringValue
        End Get
        Set(ByVal value As String)
            ' When the current text is Nothing, every assignment notifies, even assigning Nothing.
            If _StringValue Is Nothing = False AndAlso _StringValue.Equals(value) Then Return

            _StringValue = value
            Me.NotifyPropertyChanged("StringValue")
        End Set
    End Property
    Public Sub New()

    End Sub

    ''' <summary>
    ''' These constructors fill the backing fields directly, so they raise no PropertyChanged.
    ''' </summary>
    Public Sub New(ByVal newType As InfoTypeEnum, ByVal newIndex As Integer)
        Me._InfoType = newType
        Me._InfoIndex = newIndex
    End Sub

    Public Sub New(ByVal newType As InfoTypeEnum, ByVal newIndex As Integer, ByVal newValue As Integer)
        Me._InfoType = newType
        Me._InfoIndex = newIndex
        Me._Value = newValue
    End Sub

    Public Sub New(ByVal newType As InfoTypeEnum, ByVal newIndex As Integer, ByVal newStringValue As String)
        Me._InfoType = newType
        Me._InfoIndex = newIndex
        Me._StringValue = newStringValue
    End Sub

    ''' <summary>
    ''' Adding Nothing to an XElement adds no child, so stationId, state, value and stringValue
    ''' appear only when set, nonzero or non-blank. For example, Value 0 with StringValue " "
    ''' produces only the type and index attributes.
    ''' </summary>
    Public ReadOnly Property Xml As System.Xml.Linq.XElement
        Get
            Dim infoX As New System.Xml.Linq.XElement(XName.Get("mediaInfo", ""))

            infoX.Add(New XAttribute(XName.Get("type", ""), _InfoType.EnumName))
            infoX.Add(New XAttribute(XName.Get("index", ""), InfoIndex.ToString))

            infoX.Add(If(_StationId.HasValue, XmlFn.ToXElement(_StationId.Value, XName.Get("stationId")), Nothing))
            infoX.Add(If(_InfoState.Equals(0), Nothing, XmlFn.ToXElement(_InfoState, XName.Get("state"))))
            infoX.Add(If(_Value.Equals(0), Nothing, XmlFn.ToXElement(_Value, XName.Get("value"))))
            infoX.Add(If(String.IsNullOrWhiteSpace(_StringValue), Nothing, XmlFn.ToXElementCData(_StringValue, XName.Get("stringValue"))))

            Return infoX
        End Get
    End Property

    ''' <summary>
    ''' Returns False only for a null element or an exception while parsing the type. An
    ''' unrecognised type name leaves InfoType unchanged.
    ''' </summary>
    Public Function SetXml(ByVal infoX As XElement) As Boolean
        If infoX Is Nothing Then Return False

        Try
            Dim newInfoType As InfoTypeEnum
            If [Enum].TryParse(Of InfoTypeEnum)(infoX.@type, newInfoType) Then InfoType = newInfoType
        Catch ex As Exception
            Return False
        End Try
        Try
            ' Val reads the leading number, so "12abc" gives 12. Any exception is ignored and
            ' leaves the current index.
            InfoIndex = CInt(Val(infoX.@index))
        Catch ex As Exception

        End Try
        ' The -1 fallback lets a missing stationId clear the property while station 0 is still
        ' kept. This matches Xml, which writes stationId only when it has a value.
        Dim i As Integer = XmlFn.ReadSettingFromXml(Of Integer)(infoX, "stationId", -1)
        If (i >= 0) Then
            Me.StationId = i
        Else
            Me.StationId = Nothing
        End If
        ' Missing state and value read as 0, which matches Xml leaving them out when they are 0.
        InfoState = XmlFn.ReadSettingFromXml(Of Integer)(infoX, "state", 0)
        Value = XmlFn.ReadSettingFromXml(Of Integer)(infoX, "value", 0)
        StringValue = XmlFn.ReadSettingFromXml(infoX, "stringValue", "")

        Return True
    End Function
End Class
