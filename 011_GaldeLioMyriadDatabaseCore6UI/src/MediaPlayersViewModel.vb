' Keeps an observable collection of player view models for binding and tears it down. Clear
' detaches each player's media player and database, nulls its slot, then empties the collection,
' all inside a delegate handed to DispatchService.Invoke. Dispose runs Clear once and then drops
' the collection, after which Clear returns straight away.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.CommonHelpers
Imports GaldeLio.Common6.WPF
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class MediaPlayersViewModel
    Implements INotifyPropertyChanged
    Implements IDisposable


#Region " Property Changed Notifier "

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    Private _Players As ObservableCollection(Of MediaPlayerViewModel)
    Public Property Players As ObservableCollection(Of MediaPlayerViewModel)
        Set(value As ObservableCollection(Of MediaPlayerViewModel))
            ' Replacing the collection raises Players so bound views rebind. Assigning Nothing
            ' over an existing collection also notifies.
            If _Players Is Nothing OrElse Not _Players.Equals(value) Then
                _Players = value
                NotifyPropertyChanged("Players")
            End If
        End Set
        Get
            Return _Players
        End Get
    End Property

    Public Sub New()
        Players = New ObservableCollection(Of MediaPlayerViewModel)
    End Sub

    Public Sub Clear()
        Try
            If Players Is Nothing Then Return
            DispatchService.Invoke(
                Sub()
                    ' The lock is on the collection object itself, so it only excludes other code
                    ' that locks that same instance.
                    SyncLock Players
                        With Players
                            For iLoop = 0 To .Count - 1
                                Dim player As MediaPlayerViewModel = .Item(iLoop)
                                If player IsNot Nothing Then
                                    player.MediaPlayer = Nothing
                                    player.MyriadDatabase = Nothing
                                End If
                                Try
                                    ' Nulling the slot raises a Replace notification before the
                                    ' final Clear. Any failure here is swallowed so the remaining
                                    ' players are still detached.
                                    .Item(iLoop) = Nothing
                                Catch ex As Exception
                                    'eat exception 
                                End Try
                            Next
                        End With
                    End SyncLock
                    Players.Clear()
                End Sub)
        Catch ex As Exception
        End Try

    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Clear()
                Players = Nothing
            End If
        End If
        ' This is set even when disposing is False, so a later Dispose(True) does no cleanup.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
