' Wraps a StationInfo for data binding and raises PropertyChanged for its own properties. The
' derived HasOnAirInformation flag is refreshed in three cases: when the model is replaced, when
' the on-air information is replaced, and when the wrapped model reports an IsEnabled change.
' Setters notify only when the new value differs from the stored one. Setting the logo filename
' also recomputes HasStationLogo from a file existence check.
Imports System.ComponentModel

''' <summary>
''' Model for displaying StationInfo type objects
''' </summary>
Public Class StationInfoViewModel
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' WithEvents ties the handler below to whichever StationInfo is currently stored, so replacing
    ''' the model moves the subscription to the new instance.
    ''' </summary>
    Private WithEvents _Model As StationInfo
    Private Sub _Model_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Model.PropertyChanged
        ' Only IsEnabled is forwarded, because it is the one model property that
        ' HasOnAirInformation reads.
        Select Case e.PropertyName
            Case "IsEnabled"
                NotifyPropertyChanged("HasOnAirInformation")
        End Select
    End Sub
    Public Property Model As StationInfo
        Get
            Return _Model
        End Get
        Set(value As StationInfo)
            If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                _Model = value
                NotifyPropertyChanged("Model")
                NotifyPropertyChanged("HasOnAirInformation")    'i don't like this but it's the easiest way to refresh the button's visibility
            End If
        End Set
    End Property

    Private _EnablerCodeInfo As Stations.StationEnablerCodeInfo
    Public Property EnablerCodeInfo As Stations.StationEnablerCodeInfo
        Get
            Return _EnablerCodeInfo
        End Get
        Set(value As Stations.StationEnablerCodeInfo)
            If _EnablerCodeInfo Is Nothing OrElse Not _EnablerCodeInfo.Equals(value) Then
                _EnablerCodeInfo = value
                NotifyPropertyChanged("EnablerCodeInfo")
            End If
        End Set
    End Property

    Private _OnAirInformation As OnAirControl.OnAirControllerInformation
    Public Property OnAirInformation As OnAirControl.OnAirControllerInformation
        Get
            Return _OnAirInformation
        End Get
        Set(value As OnAirControl.OnAirControllerInformation)
            If _OnAirInformation Is Nothing OrElse Not _OnAirInformation.Equals(value) Then
                _OnAirInformation = value
                NotifyPropertyChanged("OnAirInformation")
                NotifyPropertyChanged("HasOnAirInformation")    'i don't like this but it's the easiest way to refresh the button's visibility
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed on each read and never stored, so it depends on the notifications raised elsewhere.
    ''' For example, with an enabled model and OnAirControllerLocationId 0 it is False, and with
    ''' location 5 and IsEnabled True it is True.
    ''' </summary>
    Public ReadOnly Property HasOnAirInformation As Boolean
        Get
            If _Model Is Nothing Then Return False
            If _OnAirInformation Is Nothing Then Return False
            If _OnAirInformation.OnAirControllerLocationId = 0 Then Return False
            Return _Model.IsEnabled
        End Get
    End Property

    Private _StationLogoFilename As String
    Public Property StationLogoFilename As String
        Get
            Return _StationLogoFilename
        End Get
        Set(value As String)
            If _StationLogoFilename Is Nothing OrElse Not _StationLogoFilename.Equals(value) Then
                _StationLogoFilename = value
                ' HasStationLogo is updated before the filename notification, so a listener
                ' reacting to StationLogoFilename already sees the matching flag. Assigning
                ' through the property raises HasStationLogo only when the existence result
                ' actually changes.
                HasStationLogo = ___BRGeneral.CheckFileExists(_StationLogoFilename)
                NotifyPropertyChanged("StationLogoFilename")
            End If
        End Set
    End Property

    Private _HasStationLogo As Boolean
    Public Property HasStationLogo As Boolean
        Get
            Return _HasStationLogo
        End Get
        Set(value As Boolean)
            If Not _HasStationLogo.Equals(value) Then
                _HasStationLogo = value
                NotifyPropertyChanged("HasStationLogo")
            End If
        End Set
    End Property

    Private _ParentStation As StationInfoViewModel
    Public Property ParentStation As StationInfoViewModel
        Get
            Return _ParentStation
        End Get
        Set(value As StationInfoViewModel)
            If _ParentStation Is Nothing OrElse Not _ParentStation.Equals(value) Then
                _ParentStation = value
                NotifyPropertyChanged("ParentStation")
            End If
        End Set
    End Property
    Public Sub New()
    End Sub

    Public Sub New(station As StationInfo)
        ' Assigning through the Model setter raises Model and HasOnAirInformation notifications
        ' and attaches the IsEnabled handler via WithEvents.
        Model = station
    End Sub
End Class
