' Serializable smooth-stream settings holding a buffer size and a debug mode, with
' INotifyPropertyChanged so bound controls can refresh. Only SSDebugMode raises PropertyChanged;
' assigning BufferSize changes the field silently.
Imports GaldeLio.SmoothStream6
Imports System.ComponentModel
<System.Runtime.Serialization.DataContract>
Public Class MyriadSmoothStreamSettings
    Implements INotifyPropertyChanged
    Private _BufferSize As SSBufferSizeEnum
    Private _SSDebugMode As SmoothStreamSettings.SmoothStreamDebugMode
    Public Sub New()

    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Notifies any binding controls linked to a property
    ''' </summary>
    ''' <param name="propName">the property name to notify subscribed to controls</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Me is the sender; when no handler is attached, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    <System.Runtime.Serialization.DataMember()>
    Public Property BufferSize() As SSBufferSizeEnum
        Get
            Return Me._BufferSize
        End Get
        Set(ByVal value As SSBufferSizeEnum)
            Me._BufferSize = value
        End Set
    End Property
    <System.Runtime.Serialization.DataMember()>
    Public Property SSDebugMode() As SmoothStreamSettings.SmoothStreamDebugMode
        Get
            Return Me._SSDebugMode
        End Get
        Set(ByVal value As SmoothStreamSettings.SmoothStreamDebugMode)
            ' Assigning the current value again raises no event, which keeps bound controls from
            ' refreshing needlessly.
            If Not Me._SSDebugMode.Equals(value) Then
                Me._SSDebugMode = value
                Me.NotifyPropertyChanged("SSDebugMode")
            End If
        End Set
    End Property

End Class
