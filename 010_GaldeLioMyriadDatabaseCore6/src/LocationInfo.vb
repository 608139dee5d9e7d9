' Holds one location's details as bindable properties, where each setter compares the new value
' with the stored one and raises PropertyChanged only when they differ. Several Boolean properties
' are views over flag fields: their setters write through the flag property, so a change notifies
' both the flag name and every view derived from it. GetSuggestedNetworkConnectionAddress picks
' one address from the override, the IP list or the network name. HasLiveRoom is stored rather
' than computed, so UpdateHasLiveRoom has to run after LiveRoomId or LiveStudioKey change for it
' to follow them. Properties marked JsonIgnore and IgnoreDataMember are left out of both
' serializers.
Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.Serialization

Imports GaldeLio.MyriadCore6

Public Class LocationInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected Friend, so derived classes and code in this assembly can raise notifications,
    ''' including for properties whose value is derived rather than stored.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _LocationId As Integer
    Public Property LocationId As Integer
        Get
            Return _LocationId
        End Get
        Set(value As Integer)
            If Not Me._LocationId.Equals(value) Then
                Me._LocationId = value
                NotifyPropertyChanged("LocationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string, while the other string fields start as Nothing.
    ''' </summary>
    Private _LocationName As String = ""
    Public Property LocationName As String
        Get
            Return _LocationName
        End Get
        Set(value As String)
            ' String.Equals is ordinal and case-sensitive, so "Studio" to "studio" notifies. While
            ' the field is Nothing the test always passes, so assigning Nothing over Nothing still
            ' raises the event.
            If Me._LocationName Is Nothing OrElse Not Me._LocationName.Equals(value) Then
                Me._LocationName = value
                NotifyPropertyChanged("LocationName")
            End If
        End Set
    End Property

    Private _NetworkName As String
    Public Property NetworkName As String
        Get
            Return _NetworkName
        End Get
        Set(value As String)
            If Me._NetworkName Is Nothing OrElse Not Me._NetworkName.Equals(value) Then
                Me._NetworkName = value
                NotifyPropertyChanged("NetworkName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' An explicit IP address or DNS name to use when connecting to this location.
    ''' </summary>
    ''' <remarks>If this is specified then this will be used in preference to the <see cref="IPAddresses"/>
    ''' or <see cref="NetworkName"/> when connecting to this location.</remarks>
    Private _ConnectionAddressOverride As String
    Public Property ConnectionAddressOverride As String
        Get
            Return _ConnectionAddressOverride
        End Get
        Set(value As String)
            If Me._ConnectionAddressOverride Is Nothing OrElse Not Me._ConnectionAddressOverride.Equals(value) Then
                Me._ConnectionAddressOverride = value
                NotifyPropertyChanged("ConnectionAddressOverride")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks in a fixed order: a non-blank override wins and is trimmed, so "  host  " gives
    ''' "host". Otherwise a list with exactly one address gives that address as text. With zero or
    ''' several addresses it falls back to NetworkName, which may be Nothing.
    ''' </summary>
    Public Function GetSuggestedNetworkConnectionAddress() As String
        If Not String.IsNullOrWhiteSpace(Me.ConnectionAddressOverride) Then
            Return Me.ConnectionAddressOverride.Trim()
        ElseIf Me.IPAddresses.Count = 1 Then
            Return Me.IPAddresses(0).ToString()
        End If

        Return Me.NetworkName
    End Function

    ''' <summary>
    ''' The numbers have gaps and are the stored values, so existing members must keep their
    ''' numbers. The Description texts give display names.
    ''' </summary>
    Public Enum SoftwareTypeEnum

        <Description("Playout")>
        Playout = 0

        <Description("Playout Daemon")>
        PlayoutEngine = 1

        <Description("Media Engine")>
        MediaEngine = 11

        <Description("Stream Engine")>
        StreamEngine = 12

        <Description("Schedule")>
        Schedule = 21

        <Description("AutoPlayer")>
        AutoPlayer = 50

        <Description("Remote Edit Server")>
        RES = 111

        <Description("AutoImporter")>
        AutoImporter = 121

        <Description("OCP")>
        Ocp = 131

        <Description("Playout LocalSync")>
        LocalSync = 201

        <Description("Utility Daemon")>
        UtilityD = 301

        <Description("Playout Management Service")>
        ManagementService = 401

        <Description("News Capture")>
        NewsCapture = 501

        <Description("News Capture Daemon")>
        NewsCaptureDaemon = 502

        ' Rows written before SoftwareType existed hold NULL: they are Playout's.
        RadioSoftware = Playout

        ''' <summary>
        ''' An alias that shares Schedule's value of 21, so the two compare equal.
        ''' </summary>
        Scheduling = Schedule
        ''' <summary>
        ''' Undefined and Windows carry no Description attribute, unlike the members above.
        ''' </summary>
        Undefined = 503
        ' The Configuration program's playout settings: files and keys as Playout's.
        Windows = 504
    End Enum

    Private _SoftwareType As SoftwareTypeEnum
    ''' <summary>
    ''' Json.NET reads and writes this property through EnumNameJsonConverter instead of its default
    ''' converter.
    ''' </summary>
    <Newtonsoft.Json.JsonConverter(GetType(EnumNameJsonConverter))>
    Public Property SoftwareType As SoftwareTypeEnum
        Get
            Return _SoftwareType
        End Get
        Set(value As SoftwareTypeEnum)
            If Not Me._SoftwareType.Equals(value) Then
                Me._SoftwareType = value
                NotifyPropertyChanged("SoftwareType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bit flags that can be combined; Qae is bit 0, which has the value 1.
    ''' </summary>
    <Flags()>
    Public Enum SmartTransferModeFlags
        None = 0
        Qae = 1 << 0
    End Enum

    Private _SmartTransferMode As SmartTransferModeFlags

    ''' <summary>
    ''' StringEnumConverter writes enum names instead of numbers, and joins combined flags into a
    ''' comma-separated list of names.
    ''' </summary>
    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property SmartTransferMode As SmartTransferModeFlags
        Get
            Return _SmartTransferMode
        End Get
        Set(value As SmartTransferModeFlags)
            If Not Me._SmartTransferMode.Equals(value) Then
                Me._SmartTransferMode = value
                NotifyPropertyChanged("SmartTransferMode")
                ' HasQaeSmartTransferMode is computed from this field, so its listeners are told
                ' as well.
                NotifyPropertyChanged("HasQaeSmartTransferMode")
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property HasQaeSmartTransferMode As Boolean
        Get
            ' Example: a mode of 1 And Qae (1) gives 1, which is not 0, so the result is True.
            Return (Me._SmartTransferMode And SmartTransferModeFlags.Qae) <> 0
        End Get
        Set(value As Boolean)
            ' Writes through SmartTransferMode so both notifications fire. Other bits are kept,
            ' because only the Qae bit is set or cleared.
            If value Then
                Me.SmartTransferMode = Me.SmartTransferMode Or SmartTransferModeFlags.Qae
            Else
                Me.SmartTransferMode = Me.SmartTransferMode And Not SmartTransferModeFlags.Qae
            End If
        End Set
    End Property

    ''' <summary>
    ''' The database playout computer Id for the computer running this location/software.
    ''' Corresponds with the "tblComputerPlayoutMap&lt;id between 0 and 5>Id".
    ''' </summary>
    ''' <remarks>May not be set up accurately for all locations on all databases</remarks>
    Private _LegacyComputerId As Integer
    Public Property LegacyComputerId As Integer
        Get
            Return _LegacyComputerId
        End Get
        Set(value As Integer)
            If Not Me._LegacyComputerId.Equals(value) Then
                Me._LegacyComputerId = value
                NotifyPropertyChanged("LegacyComputerId")
            End If
        End Set
    End Property

    Private _LastUsedUtc As Date
    Public Property LastUsedUtc As Date
        Get
            Return Me._LastUsedUtc
        End Get
        Set(value As Date)
            ' Date.Equals compares ticks only, so changing only the Kind of the value raises no
            ' notification.
            If Not Me._LastUsedUtc.Equals(value) Then
                Me._LastUsedUtc = value
                NotifyPropertyChanged("LastUsedUtc")
            End If
        End Set
    End Property

    Private _IPAddresses As New List(Of IPAddress)
    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property IPAddresses As List(Of IPAddress)
        Get
            ' Rebuilt on read if it was set to Nothing, so callers such as
            ' GetSuggestedNetworkConnectionAddress never get Nothing from this getter.
            If Me._IPAddresses Is Nothing Then
                Me._IPAddresses = New List(Of IPAddress)
            End If

            Return Me._IPAddresses
        End Get
        Set(value As List(Of IPAddress))
            ' List.Equals compares references: assigning a different list with the same addresses
            ' still notifies. Adding to or removing from the current list in place raises nothing.
            If Me._IPAddresses Is Nothing OrElse Not Me._IPAddresses.Equals(value) Then
                Me._IPAddresses = value
                NotifyPropertyChanged("IPAddresses")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normal is 0 (no bits set), Hidden is 1 and ShowInRemote is 2; the two bits can be combined
    ''' to give 3.
    ''' </summary>
    <Flags()>
    Public Enum LocationVisibilityFlags
        Normal = 0
        Hidden = 1 << 0
        ShowInRemote = 1 << 1
    End Enum

    Private _VisibilityFlags As LocationVisibilityFlags
    Public Property VisibilityFlags As LocationVisibilityFlags
        Get
            Return _VisibilityFlags
        End Get
        Set(value As LocationVisibilityFlags)
            If Not Me._VisibilityFlags.Equals(value) Then
                Me._VisibilityFlags = value
                NotifyPropertyChanged("VisibilityFlags")
                ' Both Boolean views are derived from this field, so they are notified whenever
                ' the flags change.
                NotifyPropertyChanged("IsHidden")
                NotifyPropertyChanged("ShowInRemote")
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property IsHidden As Boolean
        Get
            ' Tests only the Hidden bit: flags of 3 give True and flags of 2 give False.
            Return (Me._VisibilityFlags And LocationVisibilityFlags.Hidden) <> LocationVisibilityFlags.Normal
        End Get
        Set(value As Boolean)
            If value Then
                ' Setting True replaces every flag with Hidden alone, so flags of 2 become 1 and
                ' ShowInRemote turns off. Setting False clears only the Hidden bit and keeps the
                ' rest.
                Me.VisibilityFlags = LocationVisibilityFlags.Hidden
            Else
                Me.VisibilityFlags = Me._VisibilityFlags And Not LocationVisibilityFlags.Hidden
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property ShowInRemote As Boolean
        Get
            Return (Me._VisibilityFlags And LocationVisibilityFlags.ShowInRemote) <> LocationVisibilityFlags.Normal
        End Get
        Set(value As Boolean)
            If value Then
                ' Unlike IsHidden, both branches here change only the ShowInRemote bit, so flags
                ' of 1 become 3 when set to True.
                Me.VisibilityFlags = Me.VisibilityFlags Or LocationVisibilityFlags.ShowInRemote
            Else
                Me.VisibilityFlags = Me._VisibilityFlags And Not LocationVisibilityFlags.ShowInRemote
            End If
        End Set
    End Property

    Private _LiveRoomId As String
    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property LiveRoomId As String
        Get
            Return _LiveRoomId
        End Get
        Set(value As String)
            ' Notifies HasLiveRoom without recomputing it; its stored value changes only through
            ' UpdateHasLiveRoom or its own setter.
            If Me._LiveRoomId Is Nothing OrElse Not Me._LiveRoomId.Equals(value) Then
                Me._LiveRoomId = value
                NotifyPropertyChanged("LiveRoomId")
                NotifyPropertyChanged("HasLiveRoom")
            End If
        End Set
    End Property

    Private _LiveStudioKey As String
    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember>
    Public Property LiveStudioKey As String
        Get
            Return _LiveStudioKey
        End Get
        Set(value As String)
            ' Same pattern as LiveRoomId: a HasLiveRoom notification goes out, but the flag is not
            ' refreshed here.
            If Me._LiveStudioKey Is Nothing OrElse Not Me._LiveStudioKey.Equals(value) Then
                Me._LiveStudioKey = value
                NotifyPropertyChanged("LiveStudioKey")
                NotifyPropertyChanged("HasLiveRoom")
            End If
        End Set
    End Property

    Private _HasLiveRoom As Boolean
    ''' <summary>
    ''' Has no serialization attributes, unlike the room id and studio key it summarizes, so
    ''' serializers still include it when those two are left out.
    ''' </summary>
    Public Property HasLiveRoom As Boolean
        Get
            Return _HasLiveRoom
        End Get
        Set(value As Boolean)
            If Not Me._HasLiveRoom.Equals(value) Then
                Me._HasLiveRoom = value
                NotifyPropertyChanged("HasLiveRoom")
            End If
        End Set
    End Property

    Private _ApplicationVersion As String
    Public Property ApplicationVersion As String
        Get
            Return _ApplicationVersion
        End Get
        Set(value As String)
            If Me._ApplicationVersion Is Nothing OrElse Not Me._ApplicationVersion.Equals(value) Then
                Me._ApplicationVersion = value
                NotifyPropertyChanged("ApplicationVersion")
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore>
    Private _ApiKeys As ApiKeyInformation

    Public Property APIKeys As ApiKeyInformation
        Get
            Return _ApiKeys
        End Get
        Set(value As ApiKeyInformation)
            ' Change detection relies on ApiKeyInformation's Equals. Whether an equal but separate
            ' object raises a notification therefore depends on that type.
            If Me._ApiKeys Is Nothing OrElse Not Me._ApiKeys.Equals(value) Then
                Me._ApiKeys = value
                NotifyPropertyChanged("APIKeys")
            End If
        End Set
    End Property

    Public Sub UpdateHasLiveRoom()
        ' Uses And rather than AndAlso, so both tests always run. Example: a room id of "A" with a
        ' key of " " gives False. The result goes through the HasLiveRoom setter, so listeners
        ' hear only a real change.
        Me.HasLiveRoom = Not String.IsNullOrWhiteSpace(Me._LiveRoomId) And Not String.IsNullOrWhiteSpace(Me._LiveStudioKey)
    End Sub

End Class
