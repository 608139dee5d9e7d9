Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Packets

''' <summary>
''' Shows a media packet and its items, and takes items out of it.
''' </summary>
Partial Public Class MediaPacketWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)
    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public ReadOnly Property StationId As Integer
    Public ReadOnly Property CurrentUser As MyriadUser

    Private _ViewModel As MediaPacketViewModel
    Public ReadOnly Property ViewModel As MediaPacketViewModel
        Get
            Return _ViewModel
        End Get
    End Property

    Public Sub New(database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser)
        _MyriadDatabase = database
        Me.StationId = stationId
        Me.CurrentUser = currentUser
        InitializeComponent()
        Title = My.Resources.PlayoutStringResources.MediaPacketText
    End Sub

    ''' <summary>
    ''' Reads the packet; a failure message, or "" when it was read.
    ''' </summary>
    Public Async Function LoadPacketAsync(packetReference As Integer) As Task(Of String)
        Dim result = Await _MyriadDatabase.Media.ReadMediaPacketViewModelAsync(packetReference)
        If result?.Result Is Nothing Then Return If(result?.FailOrExceptionMessage, $"Media packet {packetReference} could not be read")
        _ViewModel = result.Result
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ViewModel)))
        Return ""
    End Function

    Private Async Sub RemoveItemButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveItemButton.Click
        Dim item = TryCast(ItemsGrid.SelectedItem, MediaPacketItemViewModel)
        If item Is Nothing OrElse _ViewModel Is Nothing Then Return
        Dim result = Await _MyriadDatabase.Media.RemoveItemFromMediaPacketAsync(_ViewModel.MediaPacket, item.MediaPacketItem.MediaId)
        If result?.Result Then
            _ViewModel.Items.Remove(item)
        ElseIf result?.FailOrExceptionMessage > "" Then
            MessageBox.Show(result.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
        Close()
    End Sub

End Class
