Imports System.Threading.Tasks
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer

''' <summary>
''' Makes an auto player playlist, or edits one, in a pad: the pad's list is saved to the auto
''' player's folder under the playlist's name (a new playlist asks for its name).
''' </summary>
Partial Public Class APPlaylistWindow
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _ViewModel As AutoPlayerViewModel
    ''' <summary>
    ''' The auto player whose database, station and folders the pad works with.
    ''' </summary>
    Public Property ViewModel As AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(value As AutoPlayerViewModel)
            _ViewModel = value
            Dim context = value?.Context
            If context IsNot Nothing Then
                With PadControl
                    .SharedSettings = context.SharedSettings
                    .MyriadDatabaseBasic = context.MyriadDatabase
                    .CurrentUser = context.MyriadDatabase?.CurrentUser
                    .StationId = context.StationId
                    .AttributesStationId = If(context.MyriadDatabase?.GetStationAttributesId(context.StationId), context.StationId)
                End With
            End If
            NotifyPropertyChanged(NameOf(ViewModel))
        End Set
    End Property

    Private _PlaylistName As String = ""
    ''' <summary>
    ''' The playlist being edited; empty for a new one.
    ''' </summary>
    Public Property PlaylistName As String
        Get
            Return _PlaylistName
        End Get
        Set(value As String)
            _PlaylistName = If(value, "")
            NotifyPropertyChanged(NameOf(PlaylistName))
        End Set
    End Property

    ''' <summary>
    ''' Opens the playlist file given in the pad, in place of what it held; saving overwrites it.
    ''' </summary>
    Public Async Function EditPadAsync(path As String) As Task
        PlaylistName = IO.Path.GetFileNameWithoutExtension(path)
        Title = PlaylistName
        PadControl.MediaListViewModel.MediaList.ClearItems()
        Await PadControl.LoadListFileAsync(path)
    End Function

End Class
