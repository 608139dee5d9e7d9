' Defines an abstract media device that tracks its scheduling references and raises a change
' notification when one actually changes, plus a registry that holds such devices under integer
' keys. Derived devices supply their own status and media id, and the registry reads both to pick
' a device by content type, status ceiling, media id or log reference. Every registry search
' compares status with "<=", so the numeric order of the status values decides which devices count
' as available. Devices are added and removed by key, and index searches walk keys from 1 up to
' the highest key in use.
#Region "Imports"

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Common6.Metrics


Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.UI
#End Region

#Region "Enumerations"

#End Region

#Region "Classes"


''' <summary>
''' Derived classes must supply GetStatus and MediaId. Every property setter here raises
''' PropertyChanged only when the new value differs from the stored one.
''' </summary>
Public MustInherit Class MediaDeviceBase
    Implements INotifyPropertyChanged

    Protected Sub New()

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The name is passed as a literal string by each setter, so renaming a property also means
    ''' updating its string or listeners will watch the wrong name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' MediaDevices compares these numerically, so the order is Closed 0, Closing 1, AutoClosing 2,
    ''' Open 16, Cued 32, Paused 48, Locked 255, WaitingForLevel 256, Running 4096. Stopped shares
    ''' Closed's value, so the two cannot be told apart.
    ''' </summary>
    Public Enum StatusBaseEnum
        Closed = 0
        Closing = 1 'Making unloaded eg stopping ports
        AutoClosing = 2 'End of element but with loop back to Running so restart URI
        Open = 16 'File URI assigned but not playing
        Cued = Open + 16 'File or other source URI loaded but not started
        Paused = Cued + 16 'Same as cued but resuming play
        WaitingForLevel = 256 'Cued and the microphone audio level is above the play curtain level with the vuMeter connected between the cued microphone and the master output
        Running = 4096 'Started either by PlayCommand or because Crossfaded or undefined PlayMode_TS and LiveAutoMode_TS automatically selected
        ''' <summary>
        ''' Locked sits between Paused and WaitingForLevel, so a search capped at Paused excludes
        ''' locked devices while a cap of WaitingForLevel or Running includes them.
        ''' </summary>
        Locked = 255
        ' A stopped device has closed its media.
        Stopped = Closed
    End Enum


    'Get Current status of the media device, This will need Overriding.
    Public MustOverride Function GetStatus() As MediaDeviceBase.StatusBaseEnum


    Public MustOverride ReadOnly Property MediaId As Integer


#Region "Properties"
    ''' <summary>
    ''' Each device gets its own watcher, built around the device instance itself.
    ''' </summary>
    Protected _MetricsWatcher As New ObjectWatcher(Me)
    Protected _Reference As Integer = 0

    ''' <summary>
    ''' The setter is Protected Friend, so only derived classes or this assembly can change the
    ''' reference.
    ''' </summary>
    <DataMember>
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Protected Friend Set(ByVal value As Integer)
            If Not _Reference.Equals(value) Then
                _Reference = value
                NotifyPropertyChanged("Reference")
            End If
        End Set
    End Property

    Private _DeviceContentType As MediaContentTypesEnum
    <DataMember>
    Public Property DeviceContentType As MediaContentTypesEnum
        Get
            Return _DeviceContentType
        End Get
        Protected Friend Set(ByVal value As MediaContentTypesEnum)
            If Not _DeviceContentType.Equals(value) Then
                _DeviceContentType = value
                NotifyPropertyChanged("DeviceContentType")
            End If
        End Set
    End Property

#End Region

#Region "Add features once references exist"
    ''' <summary>
    ''' A zero in either argument acts as a wildcard. For example, testMediaId 0 with
    ''' testLogReference 7 matches any device whose log reference is 7, whatever its media id.
    ''' MediaId is still read in that case because "Or" evaluates both sides.
    ''' </summary>
    Public Function IsSameMediaId(ByVal testMediaId As Integer, ByVal testLogReference As Integer) As Boolean
        Return (testMediaId = 0 Or MediaId = testMediaId) AndAlso (testLogReference.Equals(0) OrElse _LogReference.Equals(testLogReference))
    End Function
#End Region

#Region "Source and Destination references"

    Protected _PlayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum
    Public Property PlayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum
        Get
            Return _PlayMediaSource
        End Get
        Set(value As MediaEngCoreShared.PlayMediaSourceEnum)
            If Not _PlayMediaSource.Equals(value) Then
                _PlayMediaSource = value
                NotifyPropertyChanged("PlayMediaSource")
            End If
        End Set
    End Property

    ' Track log references to Scheduler Item
    ' Log reference also in schedulerItem and used to pass feedback
    Protected _LogReference As Integer
    ''' <summary>
    ''' The registry treats a log reference above zero as "in use" when a search asks to skip such
    ''' devices.
    ''' </summary>
    <DataMember>
    Public Property LogReference As Integer
        Get
            Return _LogReference
        End Get
        Set(value As Integer)
            If Not _LogReference.Equals(value) Then
                _LogReference = value
                NotifyPropertyChanged("LogReference")
            End If
        End Set
    End Property

    Protected _ExtSchedulerReference As String
    <DataMember>
    Public Property ExtSchedulerReference As String
        Get

            Return _ExtSchedulerReference
        End Get
        Set(value As String)
            ' The Nothing test comes first because calling Equals on a Nothing field would throw.
            ' A Nothing field is therefore always overwritten and always notifies, even when the
            ' new value is also Nothing.
            If _ExtSchedulerReference Is Nothing OrElse Not _ExtSchedulerReference.Equals(value) Then
                _ExtSchedulerReference = value
                NotifyPropertyChanged("ExtSchedulerReference")
            End If
        End Set
    End Property

    Protected _PositionIndex As Integer
    <DataMember>
    Public Property PositionIndex As Integer
        Get
            Return _PositionIndex
        End Get
        Set(value As Integer)
            If Not _PositionIndex.Equals(value) Then
                _PositionIndex = value
                NotifyPropertyChanged("PositionIndex")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Each value goes through its property, so each one that changed raises its own notification,
    ''' in the order written.
    ''' </summary>
    Protected Sub SetReferences(ByVal newplayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum, ByVal newLogReference As Integer, ByVal newExtSchedulerReference As String, ByVal newPositionIndex As Integer)
        PlayMediaSource = newplayMediaSource
        LogReference = newLogReference
        ExtSchedulerReference = newExtSchedulerReference
        PositionIndex = newPositionIndex
    End Sub

#End Region


End Class


''' <summary>
''' Holds devices under integer keys and finds them by content type, status, media id or log
''' reference.
''' </summary>
Public Class MediaDevices
    Implements INotifyPropertyChanged


    Public Sub New()

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Devices As New ObservableDictionary(Of Integer, MediaDeviceBase)


    ''' <summary>
    ''' The getter recreates the dictionary if it was set to Nothing, so reads through Devices never
    ''' see Nothing. Assigning a different dictionary raises "Devices"; changes inside the
    ''' dictionary are left to its own notifications.
    ''' </summary>
    Public Property Devices As ObservableDictionary(Of Integer, MediaDeviceBase)
        Get
            If _Devices Is Nothing Then
                _Devices = New ObservableDictionary(Of Integer, MediaDeviceBase)
            End If
            Return _Devices
        End Get
        Set(value As ObservableDictionary(Of Integer, MediaDeviceBase))
            If _Devices Is Nothing OrElse Not _Devices.Equals(value) Then
                _Devices = value
                NotifyPropertyChanged("Devices")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads the field directly, so it reports 0 for a Nothing dictionary instead of creating one.
    ''' </summary>
    Public ReadOnly Property NumberDevices As Integer
        Get
            If IsNothing(_Devices) Then

                Return 0

            Else

                Return _Devices.Count

            End If

        End Get

    End Property


    ''' <summary>
    ''' The ContainsKey call goes through the Devices getter, which makes sure the field is not
    ''' Nothing before it is used. A duplicate key returns False and leaves the existing device in
    ''' place.
    ''' </summary>
    Public Function AddDevice(ByVal deviceIndex As Integer, ByVal device As MediaDeviceBase) As Boolean
        If Devices.ContainsKey(deviceIndex) Then
            Return False
        Else
            _Devices.Add(deviceIndex, device)
            Return True
        End If
    End Function

    ''' <summary>
    ''' An unknown key returns False and changes nothing.
    ''' </summary>
    Public Function RemoveDevice(ByVal deviceIndex As Integer) As Boolean
        If Not Devices.ContainsKey(deviceIndex) Then
            Return False
        Else
            _Devices.Remove(deviceIndex)
            Return True
        End If
    End Function

    ''' <summary>
    ''' The status argument works as a ceiling: with the default of Closed, only devices reporting
    ''' Closed (or Stopped) are counted.
    ''' </summary>
    Public Function GetAvailableDeviceCount(Optional minimumStatus As MediaDeviceBase.StatusBaseEnum = MediaDeviceBase.StatusBaseEnum.Closed) As Integer
        Return (From s In Devices.Values Where s.GetStatus <= minimumStatus Select s).Count
    End Function


    Public Function GetAvailableDeviceIndex(ByVal mediaContentType As MediaContentTypesEnum) As Integer
        ' DefaultIfEmpty makes the upper bound 0 on an empty registry instead of letting Max
        ' throw. The full overload then returns -1 before the bound is used.
        Return GetAvailableDeviceIndex(mediaContentType, MediaDeviceBase.StatusBaseEnum.Closed, 1, Devices.Keys.DefaultIfEmpty.Max, False)
    End Function

    Public Function GetAvailableDeviceIndex(ByVal mediaContentType As MediaContentTypesEnum,
                                   ByVal minimumStatus As MediaDeviceBase.StatusBaseEnum) As Integer
        Return GetAvailableDeviceIndex(mediaContentType, minimumStatus, 1, Devices.Keys.DefaultIfEmpty.Max, False)
    End Function

    Public Function GetAvailableDeviceIndex(ByVal mediaContentType As MediaContentTypesEnum,
                                   ByVal minimumStatus As MediaDeviceBase.StatusBaseEnum,
                                   ByVal startIndex As Integer, ByVal lastIndex As Integer) As Integer
        Return GetAvailableDeviceIndex(mediaContentType, minimumStatus, startIndex, lastIndex, False)
    End Function

    Public Function GetAvailableDeviceIndex(ByVal mediaContentType As MediaContentTypesEnum,
                                   ByVal minimumStatus As MediaDeviceBase.StatusBaseEnum,
                                   ByVal startIndex As Integer, ByVal lastIndex As Integer, ByVal skipDevicesWithLogReference As Boolean) As Integer
        ' An empty registry returns early, because the Keys.Max calls in the loop bounds would
        ' throw on an empty sequence.
        If Devices.Count <= 0 Then
            Return -1
        End If


        ' Both ends are clamped to 1..the highest key and used as dictionary keys; a key left
        ' free by RemoveDevice is skipped. The direction comes from the unclamped values. For
        ' example, start 5 and last 2 with devices keyed 1 to 3 scans 3, 2.
        For indexDevice = ModGeneral.ToRange(startIndex, 1, _Devices.Keys.Max) To ModGeneral.ToRange(lastIndex, 1, _Devices.Keys.Max) Step IIf(startIndex > lastIndex, -1, 1)
            If Not _Devices.ContainsKey(indexDevice) Then Continue For
            With _Devices.Item(indexDevice)
                ' "And" and "AndAlso" share precedence and run left to right, so GetStatus is
                ' called for every device scanned, even one with the wrong content type. The skip
                ' test only applies when skipDevicesWithLogReference is True.
                If .DeviceContentType = mediaContentType And
                .GetStatus <= minimumStatus AndAlso Not (skipDevicesWithLogReference And .LogReference > 0) Then
                    ' The first match in scan order wins. With keys 1 to 3 all matching, start 1
                    ' and last 3 return 1, while start 3 and last 1 return 3.
                    Return indexDevice
                End If
            End With
        Next

        ' -1 means no device matched within the scanned range.
        Return -1
    End Function

    Public Function GetAvailableDevice(ByVal mediaContentType As MediaContentTypesEnum) As MediaDeviceBase
        Return GetAvailableDevice(mediaContentType, MediaDeviceBase.StatusBaseEnum.Closed, 1, Devices.Keys.DefaultIfEmpty.Max)
    End Function

    Public Function GetAvailableDevice(ByVal mediaContentType As MediaContentTypesEnum,
                 ByVal minimumStatus As MediaDeviceBase.StatusBaseEnum,
                 ByVal startIndex As Integer, ByVal lastIndex As Integer) As MediaDeviceBase
        Return GetAvailableDevice(mediaContentType, minimumStatus, startIndex, lastIndex, False)
    End Function

    Public Function GetAvailableDevice(ByVal mediaContentType As MediaContentTypesEnum,
         ByVal minimumStatus As MediaDeviceBase.StatusBaseEnum,
         ByVal startIndex As Integer, ByVal lastIndex As Integer, ByVal skipDevicesWithLogReference As Boolean) As MediaDeviceBase
        Dim deviceIndex As Integer = _
            GetAvailableDeviceIndex(mediaContentType, minimumStatus, startIndex, lastIndex, skipDevicesWithLogReference)
        ' A not-found result of -1 falls to Nothing here, so callers get Nothing rather than an
        ' index.
        If deviceIndex > 0 Then
            Return _Devices.Item(deviceIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Both arguments at zero return 0 at once. Otherwise the first matching key in dictionary
    ''' enumeration order is returned, and no match yields 0 from FirstOrDefault, so 0 covers both
    ''' cases. The default cap of Running admits every defined status.
    ''' </summary>
    Public Function GetDeviceIndexByMediaId(ByVal mediaId As Integer, Optional ByVal logReference As Integer = 0, Optional maximumStatus As MediaDeviceBase.StatusBaseEnum = MediaDeviceBase.StatusBaseEnum.Running) As Int16
        If mediaId = 0 And logReference.Equals(0) Then Return 0
        Return (From s In Devices Where (mediaId = 0 OrElse mediaId = s.Value.MediaId) AndAlso (logReference.Equals(0) Or s.Value.LogReference.Equals(logReference)) AndAlso (s.Value.GetStatus <= maximumStatus) Select s.Key).FirstOrDefault
    End Function

    ''' <summary>
    ''' Same matching as GetDeviceIndexByMediaId, but it returns the device. Both arguments at zero,
    ''' or no match, give Nothing.
    ''' </summary>
    Public Function GetDeviceByMediaId(ByVal mediaId As Integer, Optional ByVal logReference As Integer = 0, Optional maximumStatus As MediaDeviceBase.StatusBaseEnum = MediaDeviceBase.StatusBaseEnum.Running) As MediaDeviceBase
        If mediaId = 0 And logReference.Equals(0) Then Return Nothing
        Return (From s In Devices.Values Where (mediaId = 0 OrElse mediaId = s.MediaId) AndAlso (logReference.Equals(0) Or s.LogReference.Equals(logReference)) AndAlso (s.GetStatus <= maximumStatus) Select s).FirstOrDefault
    End Function

End Class


#End Region
