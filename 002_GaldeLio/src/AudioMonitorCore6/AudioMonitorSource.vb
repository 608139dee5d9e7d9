' Holds the settings for one audio source: a kind selector plus connection details for each kind,
' all kept side by side so switching kinds does not clear the others. Every setter compares the
' new value with the stored one and raises PropertyChanged only on a real change, so bound views
' or listeners are told exactly which setting moved.
Imports System.ComponentModel
Namespace AudioMonitorCore6
Public Class AudioMonitorSource
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Notify that property has changed
    ''' </summary>
    ''' <param name="propName">Property Name</param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' SourceType picks which of the settings below is meant to be used; the class itself never
    ''' reads or clears the unused ones.
    ''' </summary>
    Public Enum SourceTypeEnum
        LineIn
        RemoteTcp
        ExternalMixerSource
        LoopbackCapture
        Stream
    End Enum

    Private _SourceType As SourceTypeEnum = SourceTypeEnum.LoopbackCapture
    Public Property SourceType() As SourceTypeEnum
        Get
            Return _SourceType
        End Get
        Set(ByVal value As SourceTypeEnum)
            ' Assigning the same value again is ignored, so no event is raised.
            If Not _SourceType.Equals(value) Then
                _SourceType = value
                NotifyPropertyChanged("SourceType")
            End If
        End Set
    End Property
    Private _LineInDeviceId As Integer = 0
    Public Property LineInDeviceId() As Integer
        Get
            Return _LineInDeviceId
        End Get
        Set(ByVal value As Integer)
            If Not _LineInDeviceId.Equals(value) Then
                _LineInDeviceId = value
                NotifyPropertyChanged("LineInDeviceId")
            End If
        End Set
    End Property
    Private _LoopbackCaptureDeviceId As String = ""
    Public Property LoopbackCaptureDeviceId() As String
        Get
            Return _LoopbackCaptureDeviceId
        End Get
        Set(ByVal value As String)
            ' The Nothing test comes first because Equals cannot be called on a Nothing field;
            ' while the field is Nothing, any assignment, even Nothing, raises the event. String
            ' Equals is case-sensitive, so changing only letter case counts as a change.
            If _LoopbackCaptureDeviceId Is Nothing OrElse Not _LoopbackCaptureDeviceId.Equals(value) Then
                _LoopbackCaptureDeviceId = value
                NotifyPropertyChanged("LoopbackCaptureDeviceId")
            End If
        End Set
    End Property
    Private _RemoteTCPAddress As String = "MyOtherPc"
    Public Property RemoteTcpAddress() As String
        Get
            Return _RemoteTCPAddress
        End Get
        Set(ByVal value As String)
            If _RemoteTCPAddress Is Nothing OrElse Not _RemoteTCPAddress.Equals(value) Then
                _RemoteTCPAddress = value
                NotifyPropertyChanged("RemoteTcpAddress")
            End If
        End Set
    End Property
    Private _RemoteTCPPort As Integer = 6991
    Public Property RemoteTcpPort() As Integer
        Get
            Return _RemoteTCPPort
        End Get
        Set(ByVal value As Integer)
            If Not _RemoteTCPPort.Equals(value) Then
                _RemoteTCPPort = value
                NotifyPropertyChanged("RemoteTcpPort")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, unlike the fields above, so its first assignment always notifies.
    ''' </summary>
    Private _ExternalMixerSourceReference As String
    Public Property ExternalMixerSourceReference As String
        Get
            Return _ExternalMixerSourceReference
        End Get
        Set
            If _ExternalMixerSourceReference Is Nothing OrElse Not _ExternalMixerSourceReference.Equals(Value) Then
                _ExternalMixerSourceReference = Value
                ' NameOf keeps the event name tied to the property, whereas the literal names
                ' above must be edited by hand on a rename.
                NotifyPropertyChanged(NameOf(ExternalMixerSourceReference))
            End If
        End Set
    End Property

    Private _StreamUrl As String
    Public Property StreamUrl As String
        Get
            Return _StreamUrl
        End Get
        Set
            ' Same rule as the other string setters: a Nothing field or a differing value stores
            ' it and notifies.
            If _StreamUrl Is Nothing OrElse Not _StreamUrl.Equals(Value) Then
                _StreamUrl = Value
                NotifyPropertyChanged(NameOf(StreamUrl))
            End If
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return ""
    End Function
End Class
End Namespace
