' Shows the stations returned by the database as a list of wrappers, each pairing a station with a
' selection flag and its own settings object. Choosing a row sets that wrapper's flag, and the OK
' and Cancel buttons set the dialog result.
Imports Microsoft.Web.WebView2.Core
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.MyriadPlayoutCore6.MultiStation
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Class SelectStationsWindow
  '*************************************************************************************
  'Constructor

  Sub New()

    ' This call is required by the designer.
    InitializeComponent()


    ' Add any initialization after the InitializeComponent() call.
    RefreshStationsList()

  End Sub

  '*************************************************************************************
  'Methods

  Private Sub RefreshStationsList()
    Dim stationInfoList As New List(Of StationInfo)
    stationInfoList = My.Application.MyriadDatabase.GetStationList("Name", True)

    ' Clearing first keeps repeated calls from duplicating rows, and each new wrapper starts
    ' unselected with fresh settings.
    LBStations.Items.Clear()

    For Each stationInfo In stationInfoList
      Dim newStationInfo As New SelectedStationInfo
      newStationInfo.StationInfo = stationInfo
      LBStations.Items.Add(newStationInfo)
    Next
  End Sub

  '*************************************************************************************
  'Handlers

  Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

  End Sub

  Private Sub LBStations_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
    ' SelectedItem is Nothing when the selection is cleared, which the next check skips.
    Dim selectedStationInfo As SelectedStationInfo = Me.LBStations.SelectedItem

    If IsNothing(selectedStationInfo) Then Return

    ' The flag is only ever set to True here, so every row picked while the window is open stays
    ' marked.
    selectedStationInfo.IsSelected = True
  End Sub

  Private Sub BT_Ok_Click(sender As Object, e As RoutedEventArgs)
    ' Setting DialogResult on a window opened with ShowDialog closes it and returns this value.
    Me.DialogResult = True
  End Sub

  Private Sub BT_Cancel_Click(sender As Object, e As RoutedEventArgs)
    Me.DialogResult = False
  End Sub
End Class

Public Class SelectedStationInfo


  Public Property StationInfo As StationInfo
  Public Property IsSelected As Boolean
  Public Property Settings As New MultiStationSettings
  Public ReadOnly Property Caption As String
    Get
      ' The null-conditional call yields Nothing while no station is assigned.
      Return _StationInfo?.ToString()
    End Get
  End Property
End Class
