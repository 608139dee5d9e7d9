Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections

Namespace Replication

    ''' <summary>
    ''' Lets the user pick one remote database connection. The list is the one handed in, or else
    ''' the database's own connections filtered by the display mode.
    ''' </summary>
    Partial Public Class SelectRemoteDatabaseWindow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Class SelectRemoteDatabaseParams

            Public Enum RemoteDatabaseDisplayModeEnum
                AllRemotes = 0
                FullReplicationRemotes = 1
                RemoteMediaBrowsingRemotes = 2
                Replication = FullReplicationRemotes
                MediaReplication = RemoteMediaBrowsingRemotes
            End Enum

            Public Property DisplayMode As RemoteDatabaseDisplayModeEnum
            ''' <summary>
            ''' When set, these connections are listed instead of the database's own.
            ''' </summary>
            Public Property OverrideConnectionsList As List(Of RemoteDatabaseSettings)
        End Class

        ''' <summary>
        ''' One row of the list: the connection and the text it shows.
        ''' </summary>
        Public Class RemoteItem
            Public Property Item As RemoteDatabaseSettings
            Public Overrides Function ToString() As String
                Return Item?.ToString
            End Function
        End Class

        Private ReadOnly _MyriadDatabase As MyriadDatabase
        Private ReadOnly _Params As SelectRemoteDatabaseParams

        Private _Remotes As List(Of RemoteItem)
        Public Property Remotes As List(Of RemoteItem)
            Get
                Return _Remotes
            End Get
            Set(value As List(Of RemoteItem))
                _Remotes = value
                NotifyPropertyChanged(NameOf(Remotes))
            End Set
        End Property

        Private _SelectedRemote As RemoteItem
        Public Property SelectedRemote As RemoteItem
            Get
                Return _SelectedRemote
            End Get
            Set(value As RemoteItem)
                _SelectedRemote = value
                NotifyPropertyChanged(NameOf(SelectedRemote))
                OkButton.IsEnabled = value IsNot Nothing
            End Set
        End Property

        Public Sub New(database As MyriadDatabase, params As SelectRemoteDatabaseParams)
            InitializeComponent()
            _MyriadDatabase = database
            _Params = If(params, New SelectRemoteDatabaseParams)
        End Sub

        Public Async Function LoadInformationAsync() As Task
            Dim list = _Params.OverrideConnectionsList
            If list Is Nothing Then
                Dim connectionsResult = Await _MyriadDatabase.ReadDatabaseConnectionsAsync(Of RemoteDatabaseSettings)(MyriadCore6.Connections.ConnectionTypeEnum.DbConnection, True)
                list = If(connectionsResult?.Result, New List(Of RemoteDatabaseSettings))
                Select Case _Params.DisplayMode
                    Case SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.FullReplicationRemotes
                        list = (From remote In list Where remote.FullReplication).ToList
                    Case SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.RemoteMediaBrowsingRemotes
                        list = (From remote In list Where remote.RemoteMediaBrowsing).ToList
                End Select
            End If
            Remotes = (From remote In list Select New RemoteItem With {.Item = remote}).ToList
            SelectedRemote = Remotes.FirstOrDefault
        End Function

        Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            DialogResult = True
        End Sub

        Private Sub RemotesListBox_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles RemotesListBox.MouseDoubleClick
            If SelectedRemote IsNot Nothing Then DialogResult = True
        End Sub

    End Class

End Namespace
