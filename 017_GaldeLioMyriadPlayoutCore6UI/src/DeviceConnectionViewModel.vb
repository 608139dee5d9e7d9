' Pairs a hardware device connection with an integer index so that bound UI can watch both. Each
' setter stores the new value and raises PropertyChanged through NotifyPropertyChanged.
Imports System.ComponentModel

Public Class DeviceConnectionViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New(index As Integer, deviceConnection As GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase.DeviceConnection)
        MyBase.New()
        ' Assigning through the properties runs their setters, but no handler can be attached yet,
        ' so these notifications reach nobody.
        Me.Index = index
        Me.DeviceConnection = deviceConnection
    End Sub

    Private _Index As Integer = -1
    Public Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            ' Setting the value already held, for example 3 over 3, raises no event.
            If Not _Index.Equals(value) Then
                _Index = value
                NotifyPropertyChanged("Index")
            End If
        End Set
    End Property

    Private _DeviceConnection As GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase.DeviceConnection
    Public Property DeviceConnection() As GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase.DeviceConnection
        Get
            Return _DeviceConnection
        End Get
        Set(ByVal value As GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase.DeviceConnection)
            ' While nothing is stored, every assignment notifies, even assigning Nothing again.
            ' After that, the stored object's Equals decides.
            If _DeviceConnection Is Nothing OrElse Not CObj(_DeviceConnection).Equals(value) Then
                _DeviceConnection = value
                NotifyPropertyChanged("DeviceConnection")
            End If
        End Set
    End Property
End Class
