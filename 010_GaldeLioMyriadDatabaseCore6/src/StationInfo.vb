' Holds one station's settings as a bindable object. Each setter stores a value only when it
' differs and raises PropertyChanged with the property's name. Setters that feed derived read-only
' properties also raise those names, so bound views refresh. Station identity rests on StationId,
' the optional ParentStationId and StationReference; the StationId setter rewrites
' StationReference while it still holds the reference GetStationReference built for the old id.
' FamilyStationId and FamilySettingsStationId fold the parent link into one id, and Summary and
' ToString turn name, type and id into display text.
Option Explicit On
Option Strict On
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Imports System.ComponentModel

''' <summary>
''' The outside playout systems a station can stand for.
''' </summary>
Public Enum ExternalStationTypeEnum
    None = 0
    PlayoutOneStation = 1
End Enum

''' <summary>
''' No setter validates its value, so any integer id and any string, including Nothing, is accepted
''' as given.
''' </summary>
Public Class StationInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend, so derived classes and code in this assembly can raise notifications too;
    ''' the name is passed on as given and is not checked against a real property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _StationId As Integer = 0
    Public Property StationId() As Integer
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer)
            ' The reference check must run before _StationId is assigned, because it compares
            ' StationReference with the reference built from the old id.
            If Not _StationId.Equals(value) Then
                ' Keeps an untouched reference in step with the id. For example, id 3 with
                ' reference "StationId3", or "stationid3" since the comparison ignores case, moves
                ' to "StationId7" when the id becomes 7. A blank reference is also filled, but a
                ' custom reference such as "News" is kept.
                If String.Equals(If(StationReference, ""), GetStationReference(_StationId), StringComparison.InvariantCultureIgnoreCase) OrElse String.IsNullOrWhiteSpace(StationReference) Then
                    StationReference = GetStationReference(value)
                End If
                _StationId = value
                NotifyPropertyChanged("StationId")
                ' FamilyStationId falls back to StationId when no parent is set, so it is raised
                ' here too.
                NotifyPropertyChanged("FamilyStationId")
            End If
        End Set
    End Property

    Private _ParentStationId As Integer?
    Public Property ParentStationId As Integer?
        Get
            Return _ParentStationId
        End Get
        Set(value As Integer?)
            ' Assigns and notifies whenever the stored value is empty; otherwise only when the new
            ' value differs.
            If Not _ParentStationId.HasValue OrElse Not _ParentStationId.Equals(value) Then
                _ParentStationId = value
                ' HasParentStation and FamilyStationId both read this field, so their
                ' notifications are raised with it.
                NotifyPropertyChanged("ParentStationId")
                NotifyPropertyChanged("HasParentStation")
                NotifyPropertyChanged("FamilyStationId")
            End If
        End Set
    End Property

    ReadOnly Property FamilyStationId As Integer
        Get
            ' A station and its children share one family id. Station 7 with parent 3 gives 3, and
            ' station 3 with no parent also gives 3.
            Return If(_ParentStationId, _StationId)
        End Get
    End Property

    ReadOnly Property HasParentStation As Boolean
        Get
            Return _ParentStationId.HasValue
        End Get
    End Property

    ReadOnly Property FamilySettingsStationId As Integer
        Get
            ' The parent id is used only when a parent exists and UseParentStationSettings is
            ' True. Station 5 with parent 2 gives 2 when the flag is True and 5 when it is False;
            ' with no parent it gives 5 either way.
            Return If(_ParentStationId IsNot Nothing AndAlso UseParentStationSettings, _ParentStationId, _StationId).Value
        End Get
    End Property

    Private _StationName As String = ""
    Public Property StationName() As String
        Get
            Return _StationName
        End Get
        Set(ByVal value As String)
            ' A Nothing field always takes the new value. Otherwise String.Equals is ordinal and
            ' case-sensitive, so a change of case counts as a change, and assigning Nothing
            ' replaces the text. The string setters below follow the same pattern.
            If _StationName Is Nothing OrElse Not _StationName.Equals(value) Then
                _StationName = value
                NotifyPropertyChanged("StationName")
            End If
        End Set
    End Property

    Private _CallSign As String
    Public Property CallSign() As String
        Get
            Return _CallSign
        End Get
        Set(ByVal value As String)
            If _CallSign Is Nothing OrElse Not _CallSign.Equals(value) Then
                _CallSign = value
                NotifyPropertyChanged("CallSign")
            End If
        End Set
    End Property

    Private _Tagline As String
    ''' <summary>
    ''' Short description to be shown in search results.
    ''' </summary>
    Public Property Tagline() As String
        Get
            Return _Tagline
        End Get
        Set(ByVal value As String)
            If _Tagline Is Nothing OrElse Not _Tagline.Equals(value) Then
                _Tagline = value
                NotifyPropertyChanged("Tagline")
            End If
        End Set
    End Property

    Private _BRApiKey As String
    ''' <summary>
    ''' Left out when the object is serialized with Newtonsoft.Json, so this value is neither
    ''' written to nor read from JSON.
    ''' </summary>
    <JsonIgnore>
    Public Property BRApiKey() As String
        Get
            Return _BRApiKey
        End Get
        Set(ByVal value As String)
            If _BRApiKey Is Nothing OrElse Not _BRApiKey.Equals(value) Then
                _BRApiKey = value
                NotifyPropertyChanged("BRApiKey")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Most names are aliases of Playout and share the value 0, so they cannot be told apart at run
    ''' time, and ToString on 0 may return any of them. Only the values 401, 501, 601, 701 and -1
    ''' are distinct.
    ''' </summary>
    Enum StationTypeEnum
        Playout = 0
        Standard = Playout
        MyriadNetworkSE = 401
        <Description("Split Player")>
        SplitPlayer = 501
        Station = Playout
        UserProfile = 601
        ''' <summary>
        ''' No type: every station.
        ''' </summary>
        All = -1
        RadioStation = Playout
        SpaceSimulator = 701
        System = Playout
        SilverStone = Playout
        BroadcastStation = Playout
        ' Names the Schedule program uses for a playout station.
        PlayoutStation = Playout
        MainStation = Playout
        MyriadPlayout = Playout
    End Enum

    ''' <summary>
    ''' Starts as Playout, the value Summary shows without a type part.
    ''' </summary>
    Private _StationType As StationTypeEnum = StationTypeEnum.Playout
    ''' <summary>
    ''' MUST NOT be used in software 6.3 and onwards more to most purposes.
    ''' Kept for stations made with software before 6.3 and for a few special cases.
    ''' </summary>
    Public Property StationType() As StationTypeEnum
        Get
            Return _StationType
        End Get
        Set(ByVal value As StationTypeEnum)
            If Not _StationType.Equals(value) Then
                _StationType = value
                NotifyPropertyChanged("StationType")
            End If
        End Set
    End Property

    Private _ExternalStationType As ExternalStationTypeEnum = ExternalStationTypeEnum.None
    ''' <summary>
    ''' The outside playout system the station stands for, None for a station of this database.
    ''' </summary>
    Public Property ExternalStationType As ExternalStationTypeEnum
        Get
            Return _ExternalStationType
        End Get
        Set(ByVal value As ExternalStationTypeEnum)
            If Not _ExternalStationType.Equals(value) Then
                _ExternalStationType = value
                NotifyPropertyChanged("ExternalStationType")
            End If
        End Set
    End Property

    Private _IsEnabled As Boolean = True
    ''' <summary>
    ''' The attribute only describes the default to serializers and designers. The True itself comes
    ''' from the field initializer, so the two must be changed together.
    ''' </summary>
    <DefaultValue(True)>
    Public Property IsEnabled() As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            If Not _IsEnabled.Equals(value) Then
                _IsEnabled = value
                NotifyPropertyChanged("IsEnabled")
            End If
        End Set
    End Property

    Private _IsVisible As Boolean = True
    <DefaultValue(True)>
    Public Property IsVisible() As Boolean
        Get
            Return _IsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _IsVisible.Equals(value) Then
                _IsVisible = value
                NotifyPropertyChanged("IsVisible")
            End If
        End Set
    End Property

    Private _IsTrainingStation As Boolean = False
    Public Property IsTrainingStation() As Boolean
        Get
            Return _IsTrainingStation
        End Get
        Set(ByVal value As Boolean)
            If Not _IsTrainingStation.Equals(value) Then
                _IsTrainingStation = value
                NotifyPropertyChanged("IsTrainingStation")
            End If
        End Set
    End Property

    Private _UseParentStationSettings As Boolean = True
    ''' <summary>
    ''' Indicates the visibility and behaviour of the "Settings/Licensing" tab inside radio station configuration form.
    ''' </summary>
    ''' <remarks>Always False in stations created before software release 6.3 until the Settings/Licensing tab is opened for the first time.</remarks>
    <DefaultValue(True)>
    Public Property UseParentStationSettings() As Boolean
        Get
            Return _UseParentStationSettings
        End Get
        Set(ByVal value As Boolean)
            If Not _UseParentStationSettings.Equals(value) Then
                _UseParentStationSettings = value
                NotifyPropertyChanged("UseParentStationSettings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts empty, so the first StationId assignment fills it. For example, setting 9 on a new
    ''' instance gives "StationId9".
    ''' </summary>
    Private _StationReference As String = ""
    Public Property StationReference() As String
        Get
            Return _StationReference
        End Get
        Set(ByVal value As String)
            If _StationReference Is Nothing OrElse Not _StationReference.Equals(value) Then
                _StationReference = value
                NotifyPropertyChanged("StationReference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the default reference for an id; 12 gives "StationId12". The StationId setter
    ''' compares against this text to decide whether a reference is still the default.
    ''' </summary>
    Public Shared Function GetStationReference(stationId As Integer) As String
        Return String.Format("StationId{0}", stationId)
    End Function

    ''' <summary>
    ''' User-friendly summary of the information needed to identify or select the radio station.
    ''' </summary>
    Public ReadOnly Property Summary() As String
        Get
            ' Every alias of Playout matches the first case. Name "Studio" with id 4 gives "Studio
            ' (ID: 4)". With SplitPlayer the enum name is used, not its Description, giving
            ' "Studio (SplitPlayer) (ID: 4)".
            Select Case StationType
                Case StationTypeEnum.Playout
                    Return String.Format("{0} (ID: {1})", StationName, StationId.ToString)
                Case Else
                    Return String.Format("{0} ({1}) (ID: {2})", StationName, StationType.ToString, StationId.ToString)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Anything that shows the object through ToString displays Summary.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Summary
    End Function

End Class
