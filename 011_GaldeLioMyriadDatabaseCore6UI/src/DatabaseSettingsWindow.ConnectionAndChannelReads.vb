' Loads remote database connection settings and notification channels into the settings window's
' bindable properties. Each reader is an Async Sub that the caller cannot await, so the properties
' change whenever its read finishes. Connections are sorted before binding. The channel reader
' also picks out one email channel, or supplies a blank one, for the EmailChannel property.
Imports System.Collections.ObjectModel
Imports System.Web
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Data.PropertyGrid
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.Stations.GeoLocation
Imports GaldeLio.MyriadDatabaseCore6.Stations.Media.LibraryExplorer
Imports GaldeLio.MyriadDatabaseCore6.Stations.Media.Playout
Imports GaldeLio.MyriadDatabaseCore6.Stations.News
Imports GaldeLio.MyriadDatabaseCore6.Stations.Securities
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Media
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.News
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Playout
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Publishing
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.SharedDatabase
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.SharedDatabase.PooledLibrary
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Storage
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Web
Imports GaldeLio.MyriadDatabaseCore6.Utilities

Imports ComponentModel = System.ComponentModel
Imports Threading = System.Threading

Partial Class DatabaseSettingsWindow
    Inherits System.Windows.Window
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Holds one editable string as an object with a settable Text property.
    ''' </summary>
    Class CustomCopyrightFieldWrapper
        Public Property Text As String
    End Class

    ''' <summary>
    ''' Does nothing when no database is open.
    ''' </summary>
    Private Async Sub ReadConnectionsAsync()
        If _MyriadDatabase IsNot Nothing Then
            Dim RemoteConnResult = Await _MyriadDatabase.ReadDatabaseConnectionsAsync(Of RemoteDatabaseSettings)(ConnectionTypeEnum.RemoteDatabase, Nothing)
            ' If either the result object or its list is Nothing, the existing
            ' RemoteConnectionSettings stays unchanged.
            If RemoteConnResult?.Result IsNot Nothing Then
                ' Sorts by type, then by number within a type: (type 2, no 1), (type 1, no 3),
                ' (type 1, no 1) becomes (1,1), (1,3), (2,1).
                Me.RemoteConnectionSettings = New ObjectModel.ObservableCollection(Of SettingsBase)(RemoteConnResult.Result.OrderBy(Function(c) c.ConnectionType).ThenBy(Function(c) c.ConnectionNumber))
            End If
        End If

    End Sub

    Private Async Sub ReadNotificationChannelsAsync()
        Dim Channels = Await _MyriadDatabase.NotificationManager.Storage.ReadChannelsAsync(Nothing, False)
        Me.NotificationChannels = Channels
        ' If several email channels exist, the first in list order is used.
        Dim FoundChannel As ChannelBase = Channels.Where(Function(c) c.ChannelType = ChannelTypeEnum.Email).FirstOrDefault
        ' The new blank channel is not added to Channels here, so it does not appear in
        ' NotificationChannels.
        If FoundChannel Is Nothing Then FoundChannel = New EmailChannel
        ' CType throws InvalidCastException if the matched Email-typed channel is not an
        ' EmailChannel instance.
        Me.EmailChannel = CType(FoundChannel, EmailChannel)
    End Sub

End Class
