' Defines the data objects passed around the media engine, compiled only when the GRPC symbol is
' defined. ItemCuedEventArgs records a player's state for an item it has cued. The other classes
' hold catalogue records: an artist's external links, artist groups, albums, item titles and
' artists. Most setters raise PropertyChanged only when the stored value actually changes, so
' bound views refresh without redundant events. ArtistGroupInfo owns a list of ArtistInfo, rejects
' duplicates as they are added, and can deep-copy itself through a JSON round trip.
Option Explicit On
Option Infer On

#If GRPC Then
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Runtime.Serialization
Imports System.Windows
Imports GrpcServices = GaldeLio.MyriadCoreGrpc6

''' <summary>
''' Holds the state of a player for an item it has cued, copied out so it can be sent on after the
''' player moves on.
''' </summary>
Public Class ItemCuedEventArgs
    <DataMember> Public Property MediaItem As MediaItem

    ''' <summary>
    ''' Single literal default. It survives when the args are built with no player.
    ''' </summary>
    <DataMember> Public Property PlayRate As Single = 1.0!

    <DataMember> Public Property PreservePitch As Boolean = True

    <DataMember> Public Property PreviewMode As Boolean

    <DataMember> Public Property ListMode As Boolean

    <DataMember> Public Property ListHookMode As Boolean

    <DataMember> Public Property MediaSegmentType As MediaPlayerState.SegmentTypeEnum

    <DataMember> Public Property MediaSegmentToPlay As MediaTiming

    <DataMember> Public Property PlayMode As MediaPlayerState.PlayModeEnum

    <DataMember> Public Property PositionIndex As Integer

    <DataMember> Public Property PlayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum

    <DataMember> Public Property LogReference As Double

    <DataMember> Public Property ExtSchedulerReference As String = ""

    <DataMember> Public Property CurrentVolume As Single

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Item, segment, play mode, rate and pitch come from the player's State object, and the rest
    ''' come from the player itself. A Nothing player leaves every property at its default, so
    ''' PlayRate stays 1 and ExtSchedulerReference stays "".
    ''' </summary>
    Sub New(player As MediaPlayerBase)
        If player IsNot Nothing Then
            With player
                With .State
                    Me.MediaItem = .MediaItem
                    Me.MediaSegmentToPlay = .MediaSegmentToPlay
                    Me.PlayMode = .PlayMode
                    Me.PlayRate = .PlayRate
                    Me.PreservePitch = .PreservePitch
                End With
                Me.ListMode = .ListMode
                Me.ListHookMode = .ListHookMode
                Me.PreviewMode = .PreviewMode
                Me.MediaSegmentType = .MediaSegmentType
                Me.ExtSchedulerReference = .ExtSchedulerReference
                Me.PlayMediaSource = .PlayMediaSource
                Me.LogReference = .LogReference
                Me.PositionIndex = .PositionIndex
                Me.CurrentVolume = .CurrentVolume
            End With
        End If
    End Sub

End Class

''' <summary>
''' One external link or handle for an artist, tagged with the service it belongs to.
''' </summary>
Public Class ArtistExternalInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Reference As Integer
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set(value As Integer)
            If Not _Reference.Equals(value) Then
                _Reference = value
                NotifyPropertyChanged("Reference")
            End If
        End Set
    End Property

    Private _ArtistId As Integer
    Public Property ArtistId As Integer
        Get
            Return _ArtistId
        End Get
        Set(value As Integer)
            If Not _ArtistId.Equals(value) Then
                _ArtistId = value
                NotifyPropertyChanged("ArtistId")
            End If
        End Set
    End Property

    Private _ExternalInfoType As ExternalInfoTypesEnum
    Public Property ExternalInfoType As ExternalInfoTypesEnum
        Get
            Return _ExternalInfoType
        End Get
        Set(value As ExternalInfoTypesEnum)
            If Not _ExternalInfoType.Equals(value) Then
                _ExternalInfoType = value
                NotifyPropertyChanged("ExternalInfoType")
            End If
        End Set
    End Property

    Private _Information As String
    Public Property Information As String
        Get
            Return _Information
        End Get
        Set(value As String)
            ' When the field is Nothing the event fires even if Nothing is assigned again. Equals
            ' is ordinal and case-sensitive, so changing "abc" to "ABC" counts as a change.
            If _Information Is Nothing OrElse Not _Information.Equals(value) Then
                _Information = value
                NotifyPropertyChanged("Information")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Alias members share their base value: BlueskyHandle and BlueskySocialId are both 25, and
    ''' WikipediaPage and WikipediaUrl are both 101. Once stored, the alias used cannot be told
    ''' apart from the base member. The Description attributes give the aliases the base service's
    ''' name.
    ''' </summary>
    Enum ExternalInfoTypesEnum

        Facebook = 11

        Twitter = 22

        Bluesky = 25

        <ComponentModel.Description("Bluesky")> BlueskyHandle = Bluesky

        <ComponentModel.Description("Bluesky")> BlueskySocialId = Bluesky

        Instagram = 31

        Homepage = 91

        Wikipedia = 101

        <ComponentModel.Description("Wikipedia")> WikipediaPage = Wikipedia

        <ComponentModel.Description("Wikipedia")> WikipediaUrl = Wikipedia

    End Enum

    Public Overrides Function ToString() As String
        ' Joins the type's description from EnumFunctions.EnumDescription and the Information text
        ' with ": ".
        Return String.Format("{0}: {1}", EnumFunctions.EnumDescription(ExternalInfoType), Information)
    End Function

End Class

''' <summary>
''' A named group of artists with a Guid identity, a UTC modification time and status flags.
''' IsDeleted is derived from those flags.
''' </summary>
Public Class ArtistGroupInfo
    Implements INotifyPropertyChanged

    Private _ArtistGroupId As Integer
    Public Property ArtistGroupId As Integer
        Get
            Return _ArtistGroupId
        End Get
        Set(value As Integer)
            If Not _ArtistGroupId.Equals(value) Then
                _ArtistGroupId = value
                NotifyPropertyChanged("ArtistGroupId")
            End If
        End Set
    End Property

    Private _ArtistGroupName As String
    Public Property ArtistGroupName As String
        Get
            Return _ArtistGroupName
        End Get
        Set(value As String)
            If _ArtistGroupName Is Nothing OrElse Not _ArtistGroupName.Equals(value) Then
                _ArtistGroupName = value
                NotifyPropertyChanged("ArtistGroupName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each new instance gets a fresh random Guid. Deserialization through the public setter
    ''' overwrites it, so a GetCopy result keeps the source's Guid.
    ''' </summary>
    Private _Guid As Guid = Guid.NewGuid
    Public Property [Guid] As Guid
        Get
            Return _Guid
        End Get
        Set(value As Guid)
            If Not _Guid.Equals(value) Then
                _Guid = value
                NotifyPropertyChanged("Guid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The group's name, under the shorter name some callers use.
    ''' </summary>
    <JsonIgnore>
    Public Property Name As String
        Get
            Return ArtistGroupName
        End Get
        Set(value As String)
            ArtistGroupName = value
        End Set
    End Property

    ''' <summary>
    ''' The group's identity across stations and databases: its Guid.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property StationGuid As Guid
        Get
            Return Me.Guid
        End Get
    End Property

    ''' <summary>
    ''' Set once at construction. None of the shown setters update it.
    ''' </summary>
    Private _LastModifiedDateTimeUtc As Date = Date.UtcNow
    Public Property LastModifiedDateTimeUtc As Date
        Get
            Return _LastModifiedDateTimeUtc
        End Get
        Set(value As Date)
            If Not _LastModifiedDateTimeUtc.Equals(value) Then
                _LastModifiedDateTimeUtc = value
                NotifyPropertyChanged("LastModifiedDateTimeUtc")
            End If
        End Set
    End Property

    Private _ItemStatus As ItemStatusFlags
    Public Property ItemStatus As ItemStatusFlags
        Get
            Return _ItemStatus
        End Get
        Set(value As ItemStatusFlags)
            If Not _ItemStatus.Equals(value) Then
                _ItemStatus = value
                NotifyPropertyChanged("ItemStatus")
                ' IsDeleted is computed from ItemStatus, so its listeners must be told as well.
                NotifyPropertyChanged("IsDeleted")
            End If
        End Set
    End Property

    ReadOnly Property IsDeleted As Boolean
        Get
            ' The And keeps only the Deleted bit, and any nonzero result converts to True. For
            ' example, Deleted combined with other flags still reads as deleted.
            Return (Me.ItemStatus And ItemStatusFlags.Deleted)
        End Get

    End Property

    Private _Artists As List(Of ArtistInfo)
    Public Property Artists As List(Of ArtistInfo)
        Get
            Return _Artists
        End Get
        Set(value As List(Of ArtistInfo))
            ' List.Equals compares references. Reassigning the same list instance raises nothing,
            ' and AddArtist's in-place Add does not raise Artists either.
            If _Artists Is Nothing OrElse Not _Artists.Equals(value) Then
                _Artists = value
                NotifyPropertyChanged("Artists")
            End If
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(groupId As Integer, groupName As String)
        Me.ArtistGroupId = groupId
        Me.ArtistGroupName = groupName
    End Sub

    ''' <summary>
    ''' A group whose Artists list was never created contains no artist.
    ''' </summary>
    Public Function ContainsArtist(artistId As Integer) As Boolean
        If Me.Artists Is Nothing Then Return False
        Return Me.Artists.Any(Function(artist) artist.ArtistId.Equals(artistId))
    End Function

    Public Function GetCopy() As ArtistGroupInfo
        ' Serializes to JSON and back to build an independent object graph. The JsonIgnore'd Name
        ' and StationGuid are skipped, but both are derived from serialized properties. Event
        ' subscribers are not carried over to the copy.
        Return JsonConvert.DeserializeObject(Of ArtistGroupInfo)(JsonConvert.SerializeObject(Me))
    End Function

    ''' <summary> Add an artist to the list. If the artist already exists (based upon their name being the same) returns false </summary>
    Public Function AddArtist(artistName As String) As Boolean
        ' Null, empty or whitespace names are rejected. The list is created lazily on the first
        ' valid add.
        If String.IsNullOrWhiteSpace(artistName) Then Return False
        If Me.Artists Is Nothing Then
            Me.Artists = New List(Of ArtistInfo)
        End If
        ' The name check ignores case under the invariant culture, so "ABBA" blocks a later
        ' "abba". A new entry gets id 0, meaning it has no stored id yet.
        If Me.Artists.Any(Function(info) String.Equals(info.ArtistName, artistName, StringComparison.InvariantCultureIgnoreCase)) Then Return False

        Me.Artists.Add(New ArtistInfo(0, artistName))
        Return True
    End Function

    ''' <summary> Add an artist to the list. If the artist already exists (based upon their Id being the same) returns false </summary>
    Public Function AddArtist(artist As ArtistInfo) As Boolean

        ' Artists with a positive id are matched by id only, and the caller's instance is stored
        ' as-is rather than copied.
        If artist Is Nothing Then Return False
        If artist.ArtistId > 0 Then
            If Me.Artists Is Nothing Then
                Me.Artists = New List(Of ArtistInfo)
            End If
            If Me.Artists.Any(Function(info) info.ArtistId.Equals(artist.ArtistId)) Then Return False

            Me.Artists.Add(artist)
            Return True
        Else
            ' An id of 0 or less falls back to the name path, which stores a new ArtistInfo(0,
            ' name). The caller's Verified, ArtistCrmId and any negative id are therefore not
            ' kept; an artist with id -5 is stored with id 0.
            Return AddArtist(artist.ArtistName)
        End If
    End Function

    ''' <summary> Used to remove any deleted status </summary>
    Public Sub UnDelete()
        'Remove the deleted from the name if found
        If Me.ArtistGroupName IsNot Nothing AndAlso Me.ArtistGroupName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' Reached only when "(Deleted" appears in the name in any letter case. Names without
            ' the marker are left untouched.
            Me.ArtistGroupName = ParseLine(Me.ArtistGroupName, 0, "(Deleted", 0, True, True)
        End If

        ' Clears just the Deleted bit and keeps the other flags. The setter raises ItemStatus and
        ' IsDeleted only if the bit was actually set.
        Me.ItemStatus = Me.ItemStatus And (Not ItemStatusFlags.Deleted)
    End Sub

#Region "INotifyProperty Changed"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class

''' <summary>
''' EmitDefaultValue False leaves out an AlbumId of 0 and a Nothing title when serialized.
''' </summary>
<DataContract>
Public Class AlbumInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _AlbumId As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Property AlbumId As Integer
        Get
            Return _AlbumId
        End Get
        Set(value As Integer)
            If Not _AlbumId.Equals(value) Then
                _AlbumId = value
                NotifyPropertyChanged("AlbumId")
            End If
        End Set
    End Property

    Private _AlbumTitle As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property AlbumTitle As String
        Get
            Return _AlbumTitle
        End Get
        Set(value As String)
            If _AlbumTitle Is Nothing OrElse Not _AlbumTitle.Equals(value) Then
                _AlbumTitle = value
                NotifyPropertyChanged("AlbumTitle")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(id As Integer, name As String)
        Me.AlbumId = id
        Me.AlbumTitle = name
    End Sub

    ''' <summary>
    ''' Copies id and title. A Nothing source leaves the new album empty.
    ''' </summary>
    Public Sub New(copyFromAlbum As AlbumInfo)
        If copyFromAlbum IsNot Nothing Then
            With copyFromAlbum
                Me.AlbumId = .AlbumId
                Me.AlbumTitle = .AlbumTitle
            End With
        End If
    End Sub

    Public Function HasValue() As Boolean
        ' VB compares Nothing as "", so a missing title is not greater than "". Or evaluates both
        ' sides. For example, title Nothing with id 0 gives False, and title "" with id 7 gives
        ' True.
        Return Me.AlbumTitle > "" Or Me.AlbumId <> 0
    End Function

    Public Overrides Function ToString() As String
        ' Produces an apostrophe, the title and the id in brackets. Title "Blue" with id 12 gives
        ' 'Blue (12).
        Return String.Format("'{0} ({1})", AlbumTitle, AlbumId)
    End Function

End Class

''' <summary>
''' Id and title pair for an item, following the same change-notification and serialization rules as
''' AlbumInfo.
''' </summary>
<DataContract>
Public Class ItemTitleInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _ItemTitleId As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Property ItemTitleId As Integer
        Get
            Return _ItemTitleId
        End Get
        Set(value As Integer)
            If Not _ItemTitleId.Equals(value) Then
                _ItemTitleId = value
                NotifyPropertyChanged("ItemTitleId")
            End If
        End Set
    End Property

    Private _ItemTitle As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property ItemTitle As String
        Get
            Return _ItemTitle
        End Get
        Set(value As String)
            If _ItemTitle Is Nothing OrElse Not _ItemTitle.Equals(value) Then
                _ItemTitle = value
                NotifyPropertyChanged("ItemTitle")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(id As Integer, name As String)
        Me.ItemTitleId = id
        Me.ItemTitle = name
    End Sub

    ''' <summary>
    ''' A Nothing source leaves both values at their defaults.
    ''' </summary>
    Public Sub New(copyFromItemTitle As ItemTitleInfo)
        If copyFromItemTitle IsNot Nothing Then
            With copyFromItemTitle
                Me.ItemTitleId = .ItemTitleId
                Me.ItemTitle = .ItemTitle
            End With
        End If
    End Sub

    Public Function HasValue() As Boolean
        ' True when either a non-empty title or a nonzero id is present. Both being unset gives
        ' False.
        Return Me.ItemTitle > "" Or Me.ItemTitleId <> 0
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("'{0} ({1})", ItemTitle, ItemTitleId)
    End Function

End Class

''' <summary>
''' Id, name and verification value for one artist. This is the entry type kept in
''' ArtistGroupInfo.Artists.
''' </summary>
<DataContract>
Public Class ArtistInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _ArtistId As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Property ArtistId As Integer
        Get
            Return _ArtistId
        End Get
        Set(value As Integer)
            If Not _ArtistId.Equals(value) Then
                _ArtistId = value
                NotifyPropertyChanged("ArtistId")
            End If
        End Set
    End Property

    Private _ArtistName As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property ArtistName As String
        Get
            Return _ArtistName
        End Get
        Set(value As String)
            If _ArtistName Is Nothing OrElse Not _ArtistName.Equals(value) Then
                _ArtistName = value
                NotifyPropertyChanged("ArtistName")
            End If
        End Set
    End Property

    Private _Verified As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Property Verified As Integer?
        Get
            Return _Verified
        End Get
        Set(value As Integer?)
            ' While the field has no value, any assignment raises, including Nothing again.
            ' Otherwise the nullable values are compared: 1 replaced by 1 raises nothing, while 1
            ' replaced by Nothing raises.
            If Not _Verified.HasValue OrElse Not _Verified.Equals(value) Then
                _Verified = value
                NotifyPropertyChanged("Verified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The artist's id in the artist catalogue shared between databases; Nothing where none is known,
    ''' so that only artists that both have one are matched by it.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ArtistCrmId As Guid?

    Public Sub New()
    End Sub

    Public Sub New(id As Integer, name As String)
        Me.ArtistId = id
        Me.ArtistName = name
    End Sub

    ''' <summary>
    ''' Verified may be Nothing when no verification value is known.
    ''' </summary>
    Public Sub New(id As Integer, name As String, verified As Integer?)
        Me.ArtistId = id
        Me.ArtistName = name
        Me.Verified = verified
    End Sub

    ''' <summary>
    ''' Copies id, name and Verified. ArtistCrmId is not among the copied values, so it stays
    ''' Nothing on the new instance.
    ''' </summary>
    Public Sub New(copyFromArtist As ArtistInfo)
        If copyFromArtist IsNot Nothing Then
            With copyFromArtist
                Me.ArtistId = .ArtistId
                Me.ArtistName = .ArtistName
                Me.Verified = .Verified
            End With
        End If
    End Sub

    Public Function HasValue() As Boolean
        ' Same test as AlbumInfo.HasValue: a name or a nonzero id counts as a value.
        Return Me.ArtistName > "" Or Me.ArtistId <> 0
    End Function

    Public Overrides Function ToString() As String
        ' For example, name "Nina" with id 3 gives 'Nina (3).
        Return String.Format("'{0} ({1})", ArtistName, ArtistId)
    End Function

End Class
#End If
