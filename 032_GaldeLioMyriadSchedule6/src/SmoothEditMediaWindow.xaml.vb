Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements System.ComponentModel.INotifyPropertyChanged, GaldeLio.MyriadPlayoutCore6.UI.IJogable 'for PropertyChanged to get the CanExecute of Commands refreshing

#Region "Fields and Properties"

    ''' <summary>
    ''' Can the audio editor playback function with the provided input and status?
    ''' A true response may not always mean a valid command was initiated
    ''' </summary>
    ''' <param name="action"></param>
    ''' <returns></returns>
    Private Function CanExecuteAudioEditorAction(action As SmoothEditAudioEditorActionEnum?) As Boolean
        If Not action.HasValue Then Return False
        If _EditorDoingAction Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Ret starts False and is only set in the DoubleClicked Case Else, so any action not
        ' matched below, and every non-editor mode, reports False.
        Dim Ret = False 'so unlisted enums are handled to protect against compilations from missing future enums
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Audio_Editor
                ' The full action set is offered only when the editor reports DoubleClicked; in
                ' any other status just the few actions in the Else branch can be True.
                If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.DoubleClicked Then
                    Select Case action
                        Case SmoothEditAudioEditorActionEnum.PlayPause
                            Return _MediaItem.HasLength 'rather just the play siren
                        Case SmoothEditAudioEditorActionEnum.AutoSelection
                            Return CType(_AxEditor.Editor.Position, LanviVia.IAudioEditor2Position).TotalSamples > 0
                        Case SmoothEditAudioEditorActionEnum.Undo
                            Return _AxEditor.Editor.UndoEnabled
                        Case SmoothEditAudioEditorActionEnum.Redo
                            Return _AxEditor.Editor.RedoEnabled
                        Case SmoothEditAudioEditorActionEnum.StopPlayback, SmoothEditAudioEditorActionEnum.SeekToStart
                            Return True 'can always stop playback, even when playing
                        Case SmoothEditAudioEditorActionEnum.FadeOut, SmoothEditAudioEditorActionEnum.LoudnessNormalisation
                            Return True 'safe to call when there's no selection, it will use the entire media
                        Case SmoothEditAudioEditorActionEnum.Amplify_3dB, SmoothEditAudioEditorActionEnum.Mute, SmoothEditAudioEditorActionEnum.Delete
                            Return True
                        Case SmoothEditAudioEditorActionEnum.SelPlayEnding, SmoothEditAudioEditorActionEnum.PlayEndingAutoSelect
                            ' Playing the ending needs the pad list player, its media list and a
                            ' positive total length; if any is missing or empty the action is
                            ' disabled.
                            If My.Application.PadMediaListPlayer Is Nothing OrElse My.Application.PadMediaListPlayer.MediaList Is Nothing Then Return False
                            If My.Application.PadMediaListPlayer.MediaList.TotalLength <= TimeSpan.Zero Then Return False
                            Return True
                        ' PlayIntro and PlayHook are always allowed here; the media item is
                        ' already known to be non-null.
                        Case SmoothEditAudioEditorActionEnum.StopPlayback, SmoothEditAudioEditorActionEnum.PlayIntro, SmoothEditAudioEditorActionEnum.PlayHook
                            Return True
                        Case Else 'case SmoothedAudioEditorActionEnum.Create, record/Find Extro, other dialogs with out of editor dependencies, (nothing->default action)
                            ' Any action not listed above is enabled only when the user has a
                            ' selection.
                            Ret = _HasMediaSelection
                    End Select
                    'end select
                Else
                    Select Case action
                        Case SmoothEditAudioEditorActionEnum.AutoSelection, SmoothEditAudioEditorActionEnum.PlayPause '(add support later in the UI editor, pro only option)
                            ' Outside DoubleClicked status the test is TotalLength above zero, not
                            ' HasLength.
                            Return _MediaItem.TotalLength > TimeSpan.Zero
                        Case SmoothEditAudioEditorActionEnum.ZoomSelection, SmoothEditAudioEditorActionEnum.PlaySelection
                            Return _HasMediaSelection 'was selection implied rather just the visible
                    End Select
                    'end select
                End If

            ' Theatre, list, playlist, sequence and search modes add no cases, so Ret stays False
            ' and no audio editor action is offered there.
            Case EditMediaTypeEnum.Media_Theatre
            Case EditMediaTypeEnum.MediaList_Theatre
            Case EditMediaTypeEnum.MediaList, EditMediaTypeEnum.Playlist, EditMediaTypeEnum.Sequence, EditMediaTypeEnum.Search
        End Select
        'end Select
        Return Ret
    End Function

    ''' <summary>
    ''' Has limiters to ensure the operation can be completed in a timely manour
    ''' </summary>
    ''' <returns></returns>
    Private Function CheckFullEditorLimits() As Boolean
        'to protect from potentional large spikes in memory alloaction 
        'and from crashing the GUI on super large operations while handling blocking WinForm avenue

        If SelectedLength > New TimeSpan(1, 15, 0) Then
            ' The user is told why before False is returned, so callers need not show their own
            ' message.
            MessageBox.Show("The maximum length of an audio selection that can be processed in one go is 1hour 15mins.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            Return False
        End If
        Return True
    End Function

#End Region

#Region " Player Actions "

#Region "Identify the Media Item"
    ''' <summary>
    ''' Is the current edited MediaItem intended to be played?
    ''' </summary>
    Public ReadOnly Property IsPlayableContentType As Boolean
        Get
            ' In a Boolean property Nothing converts to False, so a missing item reads as not
            ' playable.
            If _MediaItem Is Nothing Then Return Nothing
            Select Case _MediaItem.ContentType
                Case MediaContentTypesEnum.Song
                    Return True
                Case MediaContentTypesEnum.Block_Jingle_Audio
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

#End Region

#Region "Audio Transport Status"

    ''' <summary>
    ''' For Property of Audio User Selection, List Level Play Selection in a Playing List 
    ''' </summary>
    Public Property PlayMode As PSQAudioEditorAx.PlayModeEnum
        Get
            Return _PlayMode
        End Get
        Set(value As PSQAudioEditorAx.PlayModeEnum)
            ' Playback is stopped before the new mode is stored, so playback never keeps running
            ' under a mode it was not started with.
            If Not _PlayMode.Equals(value) Then
                'no action while selection changes while playing is to be taken
                'unless it resolves to both the same state and is playing
                If TransportStatus = SmoothEditTransportStatusEnum.Playing Then
                    StopPlaybackByUser()
                End If

                _PlayMode = value
                ' Raised after the store so listeners read the new value.
                NotifyPropertyChanged("PlayMode")
            End If
        End Set
    End Property


    Public Property TransportStatus As SmoothEditTransportStatusEnum
        Get
            Return _TransportStatus
        End Get
        Private Set(value As SmoothEditTransportStatusEnum)
            'ensures commands refresh
            If Not _TransportStatus.Equals(value) Then
                ' Stored before notifying so CanExecute handlers read the new status.
                _TransportStatus = value
                NotifyPropertyChanged(NameOf(TransportStatus))
            End If
        End Set
    End Property

#End Region

#Region "Media Player Command for on pad playback"

    Public Property PlayPauseCommand As Prism.Commands.DelegateCommand

    Private Function CanPlayPause() As Boolean
        If _MediaItem Is Nothing Then Return False
        If Not _MediaItem.HasLength Then Return False 'is player stopped and there is media
        If _OpenEditorMode = EditMediaTypeEnum.Audio_Editor Then
            ' Play/pause is refused while the editor records, so recording cannot be interrupted
            ' from the pad.
            If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Recording Then Return False
        End If
        Return True 'can pause playback
    End Function

    ''' <summary>
    ''' Intro
    ''' </summary>
    Public Property PlayHookCommand As Prism.Commands.DelegateCommand
    Private Function CanPlayHook() As Boolean
        ' IsSeekableAudio has already rejected a missing item, so Hook can be read without a null
        ' check.
        If Not IsSeekableAudio() Then Return False
        Return _MediaItem.Hook.HasLength
    End Function
    ''' <summary>
    ''' J or Segue
    ''' </summary>
    Public Property PlayIntroCommand As Prism.Commands.DelegateCommand
    Private Function CanPlayIntro() As Boolean
        ' The same guard makes reading Intro safe when no item is loaded.
        If Not IsSeekableAudio() Then Return False
        Return _MediaItem.Intro.HasLength
    End Function

    ''' <summary>
    ''' Plays from extro to ending 
    ''' </summary>
    Public Property PlayEndingCommand As Prism.Commands.DelegateCommand
    Public Property SeekStartCommand As Prism.Commands.DelegateCommand

    Public Property SeekEndCommand As Prism.Commands.DelegateCommand

    ''' <summary>
    ''' Used on all editor and player modes to change requested states to stopped immediately
    ''' </summary>
    Public Property StopPlaybackCommand As Prism.Commands.DelegateCommand

    Private Function CanStopPlayback() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _OpenEditorMode = EditMediaTypeEnum.Audio_Editor Then
            With _AxEditor.Editor
                Select Case _AxEditor.Status
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Playing, PSQAudioEditorAx.PSQAudioEditorStatus.PlayingAddSelection
                        If Not _MediaItem.HasLength Then Return False
                        Return True 'can pause playback
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Recording
                        ' Recording can always be stopped, even when the item has no length yet.
                        Return True 'force actions to save the stop status to the atomised users
                    Case Else
                        Return False 'nothing else can occur when editor isn't loaded
                End Select
            End With
        Else
            ' Outside the editor the local player state decides; only single item playback states
            ' allow stop.
            Select Case _Player.State.Status
                'not supporting: media list and list with playmode 
                Case MediaPlayerState.StatusEnum.Playing, MediaPlayerState.StatusEnum.Playing_MediaListSingleItem
                    If Not _MediaItem.HasLength Then Return False
                    Return True 'can pause playback
                Case Else
                    Return False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Performs Pad Player or Editor PlayStop Action
    ''' </summary>
    Public Property PlayStopCommand As Prism.Commands.DelegateCommand

    Public Property SeekForwardCommand As Prism.Commands.DelegateCommand

    ''' <summary>
    ''' Has media and Playback Position makes sense to be adjusted
    ''' </summary>
    Private Function IsSeekableAudio() As Boolean
        If _MediaItem Is Nothing Then Return False
        If Not _MediaItem.HasLength Then Return False
        Select Case _MediaItem.ContentType
            ' Jingle blocks are never seekable, even with a length.
            Case MediaContentTypesEnum.Block_Jingle_Audio
                Return False
        End Select

        If _OpenEditorMode = EditMediaTypeEnum.Audio_Editor Then
            'editor, sel or tracked audio cursor
            If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Recording Then Return False
            Return True 'can seek
        Else
            ''not supporting: media list and list with playmode 
            Return True 'can seek audio
        End If
    End Function

#End Region

    Public Property SeekBackwardCommand As Prism.Commands.DelegateCommand
    Public Property RecordActionCommand As Prism.Commands.DelegateCommand
    Private Function CanRecord() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _IsLoading Then Return False
        Select Case OpenEditorMode
            Case EditMediaTypeEnum.Audio_Editor
                Select Case _AxEditor.Status
                    ' Record is refused during playback; during recording it stays enabled so the
                    ' same command can end it.
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Playing, PSQAudioEditorAx.PSQAudioEditorStatus.PlayingAddSelection
                        Return False 'don't interupt playback
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Recording
                        Return True
                    Case Else
                        ' A new item that has never been saved has MediaId 0 and cannot be
                        ' recorded.
                        Return _MediaItem.MediaId > 0 'Record form can render this
                End Select
                'end Select

            Case EditMediaTypeEnum.Media_Theatre
            Case EditMediaTypeEnum.MediaList_Theatre
            Case EditMediaTypeEnum.MediaList, EditMediaTypeEnum.Playlist, EditMediaTypeEnum.Sequence, EditMediaTypeEnum.Search
        End Select
        'end select
        Return _MediaItem.MediaId > 0 'Record form can render this
    End Function

    Public Property FindExtroCommand As Prism.Commands.DelegateCommand
    Private Function CanFindExtro() As Boolean
        ' Extro search needs audio, so items with no length are refused first.
        If _MediaItem Is Nothing OrElse Not _MediaItem.HasLength Then Return False
        ' Only songs have an extro to find.
        If Not _MediaItem.ContentType = MediaContentTypesEnum.Song Then Return False
        Return True
    End Function

#End Region

#Region " Use External Editor "
    ''' <summary>
    ''' True when media is loaded to an audio editor in another process or WMP this player
    ''' </summary>
    Public Property ExternalEditorActive As Boolean
        Get
            Return _ExternalEditorActive
        End Get
        Set(value As Boolean)
            ' The change is raised only when the value really changes, so bound commands are not
            ' refreshed needlessly.
            If Not _ExternalEditorActive.Equals(value) Then
                _ExternalEditorActive = value
                NotifyPropertyChanged("ExternalEditorActive")
            End If
        End Set
    End Property

    Public Property ExternalEditorCommand As Prism.Commands.DelegateCommand

    Private WithEvents _ExternalEditorProcess As Process
#End Region


#Region "Add Buttons To Quick Find All Variants"
    Private Sub InternetSearchTitleButton_Click(sender As Object, e As RoutedEventArgs) Handles InternetSearchTitleButton.Click
        ' In Visual Basic a Nothing string compares equal to an empty one, so this skips both; a
        ' title of only spaces is still searched.
        If _MediaItem Is Nothing OrElse _MediaItem.ItemTitle <= "" Then Return
        GaldeLio.MyriadDatabaseCore6.WebUtilitiesShared.QuickTitleLookup(My.Application.MyriadDatabase, _MediaItem.ItemTitle)
    End Sub

    Private Sub InternetSearchArtistButton_Click(sender As Object, e As RoutedEventArgs) Handles InternetSearchArtistButton.Click
        GaldeLio.MyriadDatabaseCore6.WebUtilitiesShared.QuickTitleLookup(My.Application.MyriadDatabase, FirstArtist)
    End Sub

    Private Sub InternetSearchDescriptionButton_Click(sender As Object, e As RoutedEventArgs) Handles InternetSearchDescriptionButton.Click
        ' Unlike the title, a description of only white space is skipped.
        If _MediaItem Is Nothing OrElse String.IsNullOrWhiteSpace(_MediaItem.ItemDescription) Then Return
        GaldeLio.MyriadDatabaseCore6.WebUtilitiesShared.QuickTitleLookup(My.Application.MyriadDatabase, _MediaItem.ItemDescription)
    End Sub

#End Region

#Region "Copy Metadata from when activated"

    Public Property CopyTitleToDisplayAsCommand As Prism.Commands.DelegateCommand
    Private Sub CopyTitleToDisplayAs()
        If _MediaItem Is Nothing Then Return
        ' The display text is replaced even when the title is empty.
        _MediaItem.DisplayAs = _MediaItem.ItemTitle
    End Sub

    Public Property CopyArtistToDisplayByCommand As Prism.Commands.DelegateCommand

#End Region

End Class
