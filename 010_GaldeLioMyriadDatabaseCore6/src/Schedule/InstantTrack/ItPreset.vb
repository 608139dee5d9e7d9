' Holds a station-bound named preset whose StationId, PresetName and Settings raise
' PropertyChanged through NotifyPropertyChanged only when an assigned value differs from the
' stored one. Settings is recreated on read if it was cleared.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Imports GaldeLio.MyriadDatabaseCore6.Extensions
Imports GaldeLio.MyriadPublicData.Instrumentation.FlightPlanEntries

Namespace Schedule.InstantTrack
  Public Class ItPreset
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _StationId As Integer = 0
    Public Property StationId As Integer
      Get
        Return _StationId
      End Get
      Set(value As Integer)
        If Not _StationId.Equals(value) Then
          _StationId = value
          Call NotifyPropertyChanged("StationId")
        End If
      End Set
    End Property

    Private _PresetName As String
    Public Property PresetName As String
      Get
        Return _PresetName
      End Get
      Set(value As String)
        ' A stored Nothing always counts as changed, so assigning Nothing twice raises the event
        ' twice.
        If _PresetName Is Nothing OrElse Not _PresetName.Equals(value) Then
          _PresetName = value
          Call NotifyPropertyChanged("PresetName")
        End If
      End Set
    End Property

    Private _Settings As New ItPresetSettings
    Friend Property Settings As ItPresetSettings
      Get
        ' The getter never returns Nothing; assigning Nothing is replaced by a fresh
        ' ItPresetSettings on the next read, without raising the event.
        If _Settings Is Nothing Then _Settings = New ItPresetSettings
        Return _Settings
      End Get
      Set(value As ItPresetSettings)
        ' Change detection relies on ItPresetSettings.Equals.
        If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
          _Settings = value
          Call NotifyPropertyChanged("Settings")
        End If
      End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal stationId As Integer)
      MyBase.New()
      ' Going through the property means a stationId of 0 matches the default and raises nothing.
      Me.StationId = stationId
    End Sub
  End Class
End Namespace
