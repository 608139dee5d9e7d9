Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' The station's media packets, of one item type (song or link packets) or of every type; the
''' packet picked opens in its own window.
''' </summary>
Partial Public Class MediaPacketsWindow

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _StationId As Integer
    Private ReadOnly _ItemType As MediaItemTypes?
    Private ReadOnly _CurrentUser As MyriadUser
    Private ReadOnly _MediaEngine As MyriadMediaEngineCore6.MediaEngine
    Private ReadOnly _AppCallback As IAppCallback

    Public Sub New(database As MyriadDatabase, stationId As Integer, itemType As MediaItemTypes?, currentUser As MyriadUser, mediaEngine As MyriadMediaEngineCore6.MediaEngine, appCallback As IAppCallback)
        _MyriadDatabase = database
        _StationId = stationId
        _ItemType = itemType
        _CurrentUser = currentUser
        _MediaEngine = mediaEngine
        _AppCallback = appCallback
        InitializeComponent()
        Title = My.Resources.PlayoutStringResources.MediaPacketsText & If(itemType.HasValue, ": " & EnumDescription(itemType.Value), "")
    End Sub

    ''' <summary>
    ''' Reads the packets; a failure message, or "" when they were read.
    ''' </summary>
    Public Async Function LoadPacketsAsync() As Task(Of String)
        Dim result = Await _MyriadDatabase.Media.ReadAllMediaPacketsAsync(_StationId, _ItemType, Nothing, False)
        If result?.Result Is Nothing Then Return If(result?.FailOrExceptionMessage, My.Resources.PlayoutStringResources.MediaPacketsText)
        PacketsListBox.ItemsSource = result.Result
        Return ""
    End Function

    Private Async Sub OpenButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenButton.Click, PacketsListBox.MouseDoubleClick
        Dim packet = TryCast(PacketsListBox.SelectedItem, MediaPacket)
        If packet Is Nothing Then Return
        Await PlayoutCoreUIShared.EditMediaPacketAsync(Me, _MyriadDatabase, _StationId, _CurrentUser, packet.PacketReference, _MediaEngine, _AppCallback)
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
        Close()
    End Sub

End Class
