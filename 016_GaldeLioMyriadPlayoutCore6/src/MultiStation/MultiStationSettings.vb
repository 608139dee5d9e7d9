' Holds a station's settings, its id and the media engine mode, and reports engine mode changes
' through INotifyPropertyChanged so bound listeners see mode switches, while StationId is stored
' without notification.
Imports System.ComponentModel

Namespace MultiStation
Public Class MultiStationSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    ''' <summary>
    ''' Raises PropertyChanged with the given property name; Protected Friend lets subclasses and
    ''' same-assembly code announce their own changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
    End Sub

    Private _StationId As Integer
    ''' <summary>
    ''' Station Id; 1 through to 32.
    ''' </summary>
    Public Property StationId() As Integer
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer)
            ' Stored as given; subscribers get no PropertyChanged event for this property.
            _StationId = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to SharedEngine, so a new instance reports that mode without ever raising an event.
    ''' </summary>
    Private _MediaEngineMode As MediaEngineModeEnum = MediaEngineModeEnum.SharedEngine
    ''' <summary>
    ''' The Media Engine mode in which the automation will run.
    ''' </summary>
    Public Property MediaEngineMode As MediaEngineModeEnum
        Get
            Return _MediaEngineMode
        End Get
        Set(value As MediaEngineModeEnum)
            ' Notifies only on a real change, so assigning SharedEngine to a fresh instance raises
            ' nothing.
            If Not _MediaEngineMode.Equals(value) Then
                _MediaEngineMode = value
                NotifyPropertyChanged("MediaEngineMode")
            End If
        End Set
    End Property

End Class
End Namespace
