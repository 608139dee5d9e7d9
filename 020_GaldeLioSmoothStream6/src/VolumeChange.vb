' Models one volume ramp: a start time and duration, plus start and end volumes in percent, from
' which the end time and scale factors are derived. Time and volume setters skip unchanged values,
' and otherwise raise PropertyChanged for the changed property and for each property derived from
' it. The core values round-trip through a five-field comma-separated string via GetBasicSettings
' and SetBasicSettings. CompareTo orders instances by start time, and IsSame compares them field
' by field. The notification and activity flags hold no logic here; callers set them.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Text
<DataContract()> _
Public Class VolumeChange
    Implements IComparable(Of VolumeChange)
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Setters also call this with the names of derived properties, so listeners bound to EndTime
    ''' or the factors are told to refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    Private _Reference As Integer
    Private _StartTime As TimeSpan = TimeSpan.Zero
    Private _Duration As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' Volumes are percentages, so the default of 100 gives a factor of 1 and a duck factor of 0.
    ''' </summary>
    Private _StartVolume As Single = 100
    Private _EndVolume As Single = 100
    Private _NotifiedStart As Boolean
    Private _NotifiedEnd As Boolean
    ''' <summary>
    ''' Starts at -1 rather than at a volume; it is serialized and checked by IsSame like the other
    ''' values.
    ''' </summary>
    Private _NotifyVolume As Single = -1
    Private _Notified As Boolean
    Private _Active As Boolean

    Private _RemoveWhenComplete As Boolean
    Private _SetVolumePermanently As Boolean = True

    <DataMember(EmitDefaultValue:=True)> _
    Public Property Reference() As Integer
        Get
            Return _Reference
        End Get
        Set(value As Integer)
            _Reference = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property StartTime() As TimeSpan
        Get
            Return _StartTime
        End Get
        Set(value As TimeSpan)
            ' An equal value returns before any event fires. A real change also notifies EndTime,
            ' because EndTime is computed from StartTime.
            If _StartTime.Equals(value) Then Return
            _StartTime = value
            NotifyPropertyChanged("StartTime")
            NotifyPropertyChanged("EndTime")
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property Duration() As TimeSpan
        Get
            Return _Duration
        End Get
        Set(value As TimeSpan)
            If _Duration.Equals(value) Then Return
            _Duration = value
            NotifyPropertyChanged("Duration")
            NotifyPropertyChanged("EndTime")
        End Set
    End Property

    ''' <summary>
    ''' Not a DataMember; it is recomputed on each read. For example, a start of 10 s and a duration
    ''' of 5 s give 15 s.
    ''' </summary>
    Public ReadOnly Property EndTime() As TimeSpan
        Get
            Return StartTime + Duration
        End Get
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property StartVolume() As Single
        Get
            Return _StartVolume
        End Get
        Set(value As Single)
            If _StartVolume.Equals(value) Then Return
            _StartVolume = value
            NotifyPropertyChanged("StartVolume")
            ' Both factors are read from _StartVolume, so they are notified together with it.
            NotifyPropertyChanged("StartVolumeFactor")
            NotifyPropertyChanged("StartVolumeDuckFactor")
        End Set
    End Property
    Public ReadOnly Property StartVolumeFactor() As Single
        Get
            Return _StartVolume / 100
        End Get
    End Property
    ''' <summary>
    ''' The complement of the factor: a StartVolume of 30 gives a factor of 0.3 and a duck factor of
    ''' 0.7, and 150 gives -0.5.
    ''' </summary>
    Public ReadOnly Property StartVolumeDuckFactor() As Single
        Get
            Return 1 - (_StartVolume / 100)
        End Get
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property EndVolume() As Single
        Get
            Return _EndVolume
        End Get
        Set(value As Single)
            If _EndVolume.Equals(value) Then Return
            _EndVolume = value
            NotifyPropertyChanged("EndVolume")
            NotifyPropertyChanged("EndVolumeFactor")
            NotifyPropertyChanged("EndVolumeDuckFactor")
        End Set
    End Property
    Public ReadOnly Property EndVolumeFactor() As Single
        Get
            Return _EndVolume / 100
        End Get
    End Property
    Public ReadOnly Property EndVolumeDuckFactor() As Single
        Get
            Return 1 - (_EndVolume / 100)
        End Get
    End Property

    ''' <summary>
    ''' The notification flags are stored and serialized only; IsSame compares them when asked to
    ''' include notifications.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)> _
    Public Property NotifiedStart() As Boolean
        Get
            Return _NotifiedStart
        End Get
        Set(value As Boolean)
            _NotifiedStart = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property NotifiedEnd() As Boolean
        Get
            Return _NotifiedEnd
        End Get
        Set(value As Boolean)
            _NotifiedEnd = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property NotifyVolume() As Single
        Get
            Return _NotifyVolume
        End Get
        Set(value As Single)
            _NotifyVolume = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property Notified() As Boolean
        Get
            Return _Notified
        End Get
        Set(value As Boolean)
            _Notified = value
        End Set
    End Property

    ''' <summary>
    ''' Active is not part of the basic-settings string and is not compared by IsSame.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)> _
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(value As Boolean)
            _Active = value
        End Set
    End Property


    ''' <summary>
    ''' RemoveWhenComplete and SetVolumePermanently appear in ToString but are left out of the
    ''' basic-settings string and IsSame.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)> _
    Public Property RemoveWhenComplete() As Boolean
        Get
            Return _RemoveWhenComplete
        End Get
        Set(value As Boolean)
            _RemoveWhenComplete = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=True)> _
    Public Property SetVolumePermanently() As Boolean
        Get
            Return _SetVolumePermanently
        End Get
        Set(value As Boolean)
            _SetVolumePermanently = value
        End Set
    End Property

    ''' <summary>
    ''' String.Format uses the current culture, so this text is for display and is not the format
    ''' SetBasicSettings reads.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("Reference:{0}, StartTime:{1}, StartVolume:{2}%, Duration:{3}, EndVolume:{4}%, NotifyVolume:{5}, Remove:{6}, SetPermanently:{7}", _
                             Reference, StartTime.ToString, StartVolume, Duration.ToString, EndVolume, NotifyVolume, RemoveWhenComplete, SetVolumePermanently)
    End Function

    ''' <summary>
    ''' Fields go in the order start seconds, start volume, duration seconds, end volume, reference,
    ''' which matches the indexes SetBasicSettings reads. A 1.5 s start at 80%, a 2 s ramp to 20%
    ''' and reference 3 give those five values in that order.
    ''' </summary>
    Public Function GetBasicSettings() As String
        Dim sb As New StringBuilder(ToInvariantString(StartTime.TotalSeconds))
        sb.Append("," & ToInvariantString(StartVolume))
        sb.Append("," & ToInvariantString(Duration.TotalSeconds))
        sb.Append("," & ToInvariantString(EndVolume))
        sb.Append("," & ToInvariantString(Reference))
        Return sb.ToString
    End Function

    Public Function SetBasicSettings(value As String) As Boolean
        ' Blank text, text without a comma, or fewer than five fields returns False with nothing
        ' changed. Fields after the fifth are ignored.
        If String.IsNullOrWhiteSpace(value) Then Return False
        If value.Contains(",") = False Then Return False
        Dim rawArray() As String = Split(value, ",")
        If rawArray.Count < 5 Then Return False
        ' Val reads a period as the decimal point, stops at the first character it cannot parse
        ' and gives 0 for text with no leading number. The volumes go through an invariant
        ' Single.Parse and the reference through CInt, which throw on such text.
        StartTime = TimeSpan.FromSeconds(Val(rawArray(0)))
        ' Each assignment runs its setter and raises events. If a parse throws here or below, the
        ' fields already assigned keep their new values.
        StartVolume = Single.Parse(rawArray(1), System.Globalization.CultureInfo.InvariantCulture)
        Duration = TimeSpan.FromSeconds(Val(rawArray(2)))
        EndVolume = Single.Parse(rawArray(3), System.Globalization.CultureInfo.InvariantCulture)
        ' CInt converts the text under the current culture and rounds a fractional number to an
        ' integer.
        Reference = CInt(rawArray(4))
        Return True
    End Function

    ''' <summary>
    ''' Only StartTime is compared, so sorting puts earlier ramps first. Equal start times, and a
    ''' Nothing argument, both return 0.
    ''' </summary>
    Public Function CompareTo(other As VolumeChange) As Integer Implements IComparable(Of VolumeChange).CompareTo
        If other Is Nothing Then Return 0
        If StartTime < other.StartTime Then Return -1
        If StartTime > other.StartTime Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Keeps the field defaults: zero start and duration, both volumes at 100, and
    ''' SetVolumePermanently True.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(reference As Integer)
        Me.Reference = reference
    End Sub

    ''' <summary>
    ''' Values pass through the property setters, so equal-to-default arguments raise no events and
    ''' the others raise them before any listener can be attached.
    ''' </summary>
    Public Sub New(reference As Integer, startTime As TimeSpan, duration As TimeSpan, startVolume As Single, endVolume As Single)
        Me.Reference = reference
        Me.StartTime = startTime
        Me.Duration = duration
        Me.StartVolume = startVolume
        Me.EndVolume = endVolume
    End Sub

    ''' <summary>
    ''' The Boolean result is discarded, so rejected text leaves the defaults in place. A parse
    ''' exception propagates out of the constructor.
    ''' </summary>
    Public Sub New(value As String)
        SetBasicSettings(value)
    End Sub

    ''' <summary>
    ''' Returns False for Nothing. EndTime and the duck factors are derived from values compared
    ''' here, so they cannot differ on their own. The Notified flags are checked only when
    ''' includeNotifications is True.
    ''' </summary>
    Public Function IsSame(change As VolumeChange, includeNotifications As Boolean) As Boolean
        If change Is Nothing Then Return False
        With change
            If .Duration <> Duration Then Return False
            If .StartTime <> StartTime Then Return False
            If .EndTime <> EndTime Then Return False
            ' Single.Equals treats NaN as equal to NaN, unlike the = operator used for the
            ' TimeSpan and Integer fields.
            If Not .StartVolume.Equals(StartVolume) Then Return False
            If Not .StartVolumeDuckFactor.Equals(StartVolumeDuckFactor) Then Return False
            If Not .EndVolume.Equals(EndVolume) Then Return False
            If Not .EndVolumeDuckFactor.Equals(EndVolumeDuckFactor) Then Return False
            If .Reference <> Reference Then Return False
            If Not .NotifyVolume.Equals(NotifyVolume) Then Return False
            If includeNotifications Then
                If .Notified <> Notified Then Return False
                If .NotifiedEnd <> NotifiedEnd Then Return False
                If .NotifiedStart <> NotifiedStart Then Return False
            End If
        End With
        Return True
    End Function

End Class
