' Handles the scheduling buttons and links of an item edit window, and exposes whether the item
' type may be changed. Enabling advert scheduling is refused unless the station's advert scheduler
' is on. Otherwise it makes sure the selected station has at least one advert line. Disabling
' clears those lines. Both handlers then refresh CanChangeItemType through SetCanChangeItemType
' and mark the window as edited.
Imports System.Windows
Imports System.Windows.Input
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements MyriadPlayoutCore6.UI.IJogable

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _CanChangeItemType As Boolean = True
    Public Property CanChangeItemType As Boolean
        Get
            Return _CanChangeItemType
        End Get
        Set(value As Boolean)
            ' PropertyChanged is raised only on a real change, so setting the same value again
            ' does not refresh bindings.
            If Not _CanChangeItemType.Equals(value) Then
                _CanChangeItemType = value
                NotifyPropertyChanged("CanChangeItemType")
            End If
        End Set
    End Property

    Private Sub EnableAdvertScheduling_Click(sender As Object, e As RoutedEventArgs)
        ' Both scheduling handlers do nothing until a station with scheduling data is selected.
        If ViewModel?.SelectedStation?.MediaItemScheduling Is Nothing Then
            Exit Sub
        End If
        With ViewModel.SelectedStation
            If Not .StationSettings.Scheduling.ScheduleAdverts Then
                MessageBox.Show("Before you can enable adverts to be scheduled you need to enable the advert scheduler for this station." & vbNewLine & vbNewLine &
                                "This can be enabled on the Adverts tab in the Station Settings window.", ApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                Exit Sub
            End If
            ' A line is added only when none exist, so repeated clicks do not pile up empty advert
            ' lines; the new line carries the selected station's id.
            If .AdvertLines.Count = 0 Then
                .AdvertLines.Add(New MyriadDatabaseCore6.Adverts.AdvertLine() With
                                 {.StationId = ViewModel.SelectedStation.StationInfoViewModel.Model.StationId})
            End If
        End With
        SetCanChangeItemType()
        IsEdited = True
    End Sub

    Private Sub DisableScheduling_Click(sender As Object, e As RoutedEventArgs)
        If ViewModel?.SelectedStation?.MediaItemScheduling Is Nothing Then
            Exit Sub
        End If
        ViewModel.SelectedStation.AdvertLines.Clear()
        ' When attributes are not kept per station, disabling applies to every station: each one
        ' is marked scheduling-inhibited and has its advert lines cleared.
        If Not MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes Then
            For Each Station In ViewModel.MediaItemPerStationDetails
                Station.MediaItemScheduling.SchedulingInhibited = True
                Station.AdvertLines?.Clear()
            Next
        End If
        SetCanChangeItemType()
        IsEdited = True
    End Sub

    Private Sub CustomGainDisplayLink_Click(sender As Object, e As RoutedEventArgs) Handles CustomGainDisplayLink.Click
        OtherTabItem.IsSelected = True

    End Sub

    Private Sub SmoothEditWindow_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Re-announces IsMonacoEditorVisible so that bindings re-read it each time the window is
        ' shown or hidden.
        NotifyPropertyChanged("IsMonacoEditorVisible")
    End Sub

    Private Sub EditorTabControl_KeyDown(sender As Object, e As KeyEventArgs) Handles EditorTabControl.KeyDown
    End Sub

End Class
