' Extends the media item view model with a station reference and an enabled flag, both serialized
' data members that raise change notifications through the base class only when their value
' changes.
Imports System.Runtime.Serialization
Imports System.Runtime.Caching
Imports System.Xml.XPath
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Public Class PerStationMediaItemViewModel
    Inherits MediaItemViewModel

    Private _StationInfo As StationInfoViewModel


    <DataMember()>
    Public Property StationInfo As StationInfoViewModel
        Get
            Return _StationInfo
        End Get
        Set(value As StationInfoViewModel)
            ' While no station is held, any assignment, even Nothing, is stored and notified;
            ' otherwise Equals on the current value skips unchanged assignments.
            If _StationInfo Is Nothing OrElse _StationInfo.Equals(value) = False Then
                _StationInfo = value
                NotifyPropertyChanged("StationInfo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts True, matching the DefaultValue attribute below.
    ''' </summary>
    Private _IsEnabled As Boolean = True

    <DataMember, DefaultValue(True)>
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(value As Boolean)
            If _IsEnabled.Equals(value) = False Then
                _IsEnabled = value
                NotifyPropertyChanged("IsEnabled")
            End If
        End Set
    End Property

    Sub New()

    End Sub

    Sub New(ByVal mediaItem As MediaItem, ByVal attachEventHandlers As Boolean)
        MyBase.New(mediaItem, attachEventHandlers)

    End Sub

End Class
