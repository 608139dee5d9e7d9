' Abstract base for a channel's settings: derived settings raise PropertyChanged through the
' public NotifyPropertyChanged and must provide a Summary string.
Namespace Notifications
Public MustInherit Class ChannelSettingsBase
    Implements ComponentModel.INotifyPropertyChanged

#Region "Events"
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
#End Region

    Public MustOverride ReadOnly Property Summary As String

End Class
End Namespace
