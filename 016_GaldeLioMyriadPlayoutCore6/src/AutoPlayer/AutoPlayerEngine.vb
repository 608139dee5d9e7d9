Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace AutoPlayer

    ''' <summary>
    ''' Plays the auto-player's items through one media player: the current item, its state and volume,
    ''' pause, resume and eject, and a tick while an item plays. Each change is handed to the callbacks.
    ''' </summary>
    Public Class AutoPlayerEngine

        Public Enum PlayerStateEnum
            Stopped = 0
            Playing = 1
            Paused = 2
        End Enum

        Public Class LevelChangedEventArgs : Inherits EventArgs
            Public Sub New(levels As LevelsStructure)
                Me.Levels = levels
            End Sub
            Public ReadOnly Property Levels As LevelsStructure
        End Class

        ''' <summary>
        ''' A pad list's item starting: the list, the item within it and its index.
        ''' </summary>
        Public Class PlayListItemEventArgs : Inherits EventArgs
            Public Sub New(listItem As AutoPlayerItem, mediaItem As MediaItem, index As Integer)
                Me.ListItem = listItem
                Me.MediaItem = mediaItem
                Me.Index = index
            End Sub
            Public ReadOnly Property ListItem As AutoPlayerItem
            Public ReadOnly Property MediaItem As MediaItem
            Public ReadOnly Property Index As Integer
        End Class

        ''' <summary>
        ''' Raised once a second while an item plays.
        ''' </summary>
        Public Event OnEngineTick As EventHandler

        Private ReadOnly _Callbacks As Func(Of IEnumerable(Of IAutoPlayerEngineCallback))
        Private WithEvents _MediaPlayer As MediaPlayerBase
        Private WithEvents _Timer As New Timers.Timer(1000) With {.AutoReset = True}

        Public Sub New(mediaPlayer As MediaPlayerBase, callbacks As Func(Of IEnumerable(Of IAutoPlayerEngineCallback)))
            _MediaPlayer = mediaPlayer
            _Callbacks = callbacks
        End Sub

        Public ReadOnly Property MediaPlayer As MediaPlayerBase
            Get
                Return _MediaPlayer
            End Get
        End Property

        Public Property State As PlayerStateEnum = PlayerStateEnum.Stopped
        Public Property CurrentItem As AutoPlayerItem

        Private _Volume As Integer = 100
        ''' <summary>
        ''' Percent, 0 to 100.
        ''' </summary>
        Public Property Volume As Integer
            Get
                Return _Volume
            End Get
            Set(value As Integer)
                _Volume = Math.Max(0, Math.Min(100, value))
            End Set
        End Property

        Private Sub Notify(action As Action(Of IAutoPlayerEngineCallback))
            Dim list = _Callbacks?.Invoke()
            If list Is Nothing Then Exit Sub
            For Each cb In list.ToList
                Try
                    action(cb)
                Catch ex As Exception
                    ___BRDebug.AppendException(ex)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Plays a media item of the schedule (a single item, or one item of a pad list when index is 0 or more).
        ''' </summary>
        Public Async Function PlayItemAsync(item As AutoPlayerItem, mediaItem As MediaItem, Optional index As Integer = -1) As Task(Of Boolean)
            If item Is Nothing OrElse mediaItem Is Nothing OrElse _MediaPlayer Is Nothing Then Return False
            If Not Await _MediaPlayer.PlayItemAsync(mediaItem) Then Return False
            Dim previous = CurrentItem
            If previous IsNot Nothing AndAlso previous IsNot item Then
                previous.IsPlaying = False
                Notify(Sub(cb) cb.EngineItemEnded(previous))
            End If
            CurrentItem = item
            item.IsPlaying = True
            State = PlayerStateEnum.Playing
            _Timer.Start()
            If index < 0 Then
                Notify(Sub(cb) cb.EngineItemStarted(item))
            Else
                Dim e As New PlayListItemEventArgs(item, mediaItem, index)
                Notify(Sub(cb) cb.EngineListItemStarted(e))
            End If
            Return True
        End Function

        Public Async Function PauseAsync() As Task
            If State <> PlayerStateEnum.Playing OrElse _MediaPlayer Is Nothing Then Exit Function
            If Await _MediaPlayer.PauseAsync() Then
                State = PlayerStateEnum.Paused
                _Timer.Stop()
                Dim item = CurrentItem
                Notify(Sub(cb) cb.EngineItemPaused(item))
            End If
        End Function

        Public Async Function ResumeAsync() As Task
            If State <> PlayerStateEnum.Paused OrElse _MediaPlayer Is Nothing Then Exit Function
            If Await _MediaPlayer.PlayAsync() Then
                State = PlayerStateEnum.Playing
                _Timer.Start()
                Dim item = CurrentItem
                Notify(Sub(cb) cb.EngineItemStarted(item))
            End If
        End Function

        ''' <summary>
        ''' Closes the current item and ends it.
        ''' </summary>
        Public Async Function EjectAsync() As Task
            _Timer.Stop()
            If _MediaPlayer IsNot Nothing Then Await _MediaPlayer.CloseAsync()
            Dim item = CurrentItem
            CurrentItem = Nothing
            State = PlayerStateEnum.Stopped
            If item IsNot Nothing Then
                item.IsPlaying = False
                Notify(Sub(cb) cb.EngineItemEnded(item))
            End If
        End Function

        Private Sub _Timer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _Timer.Elapsed
            RaiseEvent OnEngineTick(Me, EventArgs.Empty)
        End Sub

        Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState) Handles _MediaPlayer.PositionChangedEvent
            Notify(Sub(cb) cb.EnginePositionChanged())
        End Sub

        Private Sub _MediaPlayer_CurrentLevelsChanged(sender As MediaPlayerBase, levels As LevelsStructure) Handles _MediaPlayer.CurrentLevelsChanged
            Dim e As New LevelChangedEventArgs(levels)
            Notify(Sub(cb) cb.EngineLevelsChanged(e))
        End Sub

    End Class

End Namespace
