' Binds the editing window to the open media item's artist list, display toggles and timing
' points. FirstArtist always reads and writes entry 0 of _MediaItem.Artists. AdditionalArtists is
' a separate collection, and each structural change to it rewrites every entry from index 1
' onward, so PopulateAdditionalArtists has to run whenever a new item is loaded.
' AttachTimingEditors builds one editor per timing region, and each editor's change event is
' turned into an UpdateMarker call. CheckAndUpdateTimes takes the measured length from the audio
' editor or the player and pushes it into the item's timings, while UpdateAudioPosition sorts the
' playhead into a section and forwards it to every editor.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.MyriadLanguages
Imports GaldeLio.Common6.MyriadPreferencesDatabase
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.StoredPlaylists
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports LanviVia
Imports Prism.Commands

Partial Public Class SmoothEditWindow
  Inherits Window
  Implements INotifyPropertyChanged
  Implements IJogable

#Region "Private Variables"

#End Region

#Region "Constructors"


#End Region

#Region "Public Properties"

  ''' <summary>
  ''' Used only by CheckAndUpdateTimes, as the source of the total length when the window is not in
  ''' audio editor mode.
  ''' </summary>
  Private WithEvents _Player As MediaPlayerLocal

  ''' <summary>
  ''' The getter returns an empty string when there is no item or the item has no artists. The
  ''' setter does nothing, and raises no notifications, when _MediaItem is Nothing.
  ''' </summary>
  Public Property FirstArtist() As String
    Get
      If Me._MediaItem Is Nothing OrElse Me._MediaItem.Artists.Count = 0 Then
        Return ""
      Else
        Return Me._MediaItem.Artists.Item(0).ArtistName
      End If
    End Get
    Set(value As String)
      If Me._MediaItem IsNot Nothing Then
        If Me._MediaItem.Artists.Count = 0 Then
          ' Add a record as we have an artist name
          Me._MediaItem.Artists.Add(New ArtistInfo(0, value))
        Else
          ' Update the first artists name.
          With Me._MediaItem.Artists.Item(0)
            .ArtistName = value
            ' A renamed artist gets id 0, the same id a newly added record gets, so it no longer
            ' carries the id of the name it replaced.
            .ArtistId = 0
          End With

        End If
        ' Raised only after the artist list has been changed, so bindings read the new name.
        Me.NotifyPropertyChanged("FirstArtist")

        ' Changing the primary artist name may enable/disable the artist split suggestion.
        Me.NotifyPropertyChanged("HasArtistSplitSuggestions")

        ' Every write through this setter marks the item as edited, including the swap and split
        ' handlers below.
        Me.IsEdited = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' True only when the primary name is not blank, the first artist is not verified, and the name
  ''' splits into at least two parts. A null Verified counts as unverified.
  ''' </summary>
  Public ReadOnly Property HasArtistSplitSuggestions As Boolean
    Get
      ' Highlight an artist that is just names of two artists that may need spliting
      Dim primaryArtist = Me.FirstArtist
      If String.IsNullOrWhiteSpace(primaryArtist) Then Return False

      ' If we have verified the primary artist, then don't suggest splitting further.
      Dim primaryArtistInfo = Me.MediaItem.Artists.FirstOrDefault()

      ' This is reached only when FirstArtist found a first artist record, so primaryArtistInfo
      ' refers to that record.
      If primaryArtistInfo.Verified.HasValue Then
        If primaryArtistInfo.Verified > 0 Then Return False
      End If

      ' The same split is run again by the split button, so the highlight and the button's result
      ' always agree.
      Dim splitContent = MediaEngCoreShared.SmartProcessArtistNameString(primaryArtist)

      If splitContent Is Nothing OrElse splitContent.Count <= 1 Then Return False

      Return True
    End Get
  End Property

  ''' <summary>
  ''' Asks the user to confirm, then turns the combined name into separate artists. For example, if
  ''' the split returns ["A","B","C"], then B and C are appended to the additional artists, A
  ''' becomes the first artist, and the original combined text becomes DisplayBy.
  ''' </summary>
  Private Sub SplitArtistNamesSuggestionButton_Click(sender As Object, e As RoutedEventArgs) Handles SplitArtistNamesSuggestionButton.Click

    ' The combined text is captured here, before FirstArtist is overwritten, because it is needed
    ' afterwards for DisplayBy.
    Dim x As String = Me.FirstArtist
    Dim splitContent = MediaEngCoreShared.SmartProcessArtistNameString(x)

    If splitContent Is Nothing OrElse splitContent.Count <= 1 Then Return
    Dim userChoice As MessageBoxResult = MessageBox.Show($"Myriad has detected that the 'Artist' you have entered ('{Me.FirstArtist}') might actually be the names of 2 or more artists joined together.{vbCrLf}{vbCrLf}" & "The recommendation is that these are split into separate individual Artists as this helps get the best SmartInfo Results, as well as the best possible artist separation when scheduling the Log." & $"{vbCrLf}{vbCrLf}" & $"The text you have entered should then be entered in the 'Display By' field so that it is displayed correctly to your users." & $"{vbCrLf}{vbCrLf}" & "Would you like Myriad to try to automatically split this text up for you and set the 'Display By' correctly?", GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)

    If userChoice = MessageBoxResult.No Then Return
    ' Index 0 is skipped because it becomes the first artist. Each Add raises CollectionChanged,
    ' which rewrites the item's artists from index 1 onward. This requires _AdditionalArtists to
    ' have been populated.
    For i = 1 To splitContent.Count - 1
      Me._AdditionalArtists.Add(New ArtistInfo(0, splitContent.Item(i)))
    Next

    ' Overwrites record 0 in place, so the additional artists appended above stay behind it.
    Me.FirstArtist = splitContent(0)

    ' Set the display by here.
    Me._MediaItem.DisplayBy = x

    ' Now expand our panel so we can see the results
    Me.TitlePanelExtended = True
  End Sub

  ''' <summary>
  ''' Setting Verified to 1 on the first artist makes HasArtistSplitSuggestions return False from
  ''' then on.
  ''' </summary>
  Private Sub VerifyArtistNamesSuggestionButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles VerifyArtistNamesSuggestionButton.Click

    ' Leaves the handler when the item has no artists.
    If Me.MediaItem?.Artists?.Count <= 0 Then Return
    Me.MediaItem.Artists.FirstOrDefault().Verified = 1
    Me.SetTextEdited()

    ' Make sure we update the highlight boxes around the artist information.
    Me.NotifyPropertyChanged(NameOf(Me.HasArtistSplitSuggestions))
  End Sub
#End Region

#Region "Additional Artists"


  ''' <summary>
  ''' Copies artists from index 1 onward into a new collection. For example, Artists [A,B,C] gives
  ''' AdditionalArtists [B,C]. The assignment goes through the property, so the WithEvents handlers
  ''' attach to the new collection, and because replacing the collection raises no
  ''' CollectionChanged, loading does not rewrite the item.
  ''' </summary>
  Private Sub PopulateAdditionalArtists()
    If Me._MediaItem Is Nothing Then
      Me.AdditionalArtists = Nothing
      Return
    End If

    ' We have one item in our data, it is different to the main one, so we need to set this.
    Me.AdditionalArtists = New TrulyObservableCollection(Of ArtistInfo)(Me._MediaItem.Artists.Skip(1))
  End Sub

  ''' <summary>
  ''' Rebuilds the item's artist list as the first artist followed by the contents of
  ''' _AdditionalArtists. For example, Artists [A,B,C] with additional [B,D] becomes [A,B,D]. The
  ''' item is marked edited even when the result is unchanged.
  ''' </summary>
  Private Sub UpdateMediaItemAdditionalArtists()
    If Me._MediaItem?.Artists IsNot Nothing Then
      With Me._MediaItem.Artists

        While .Count > 1
          ' Remove any data from the 2nd onwards.
          .RemoveAt(1)
        End While

        If Me._AdditionalArtists IsNot Nothing AndAlso Me._AdditionalArtists.Count <> 0 Then
          ' Make sure there is a first artist record so the additional artists follow it.
          If .Count <= 0 Then
            ' With an empty list, the FirstArtist setter adds a blank record, so the appended
            ' artists start at index 1 and are not taken as the primary artist.
            Me.FirstArtist = ""
          End If

          For Each item In Me._AdditionalArtists
            .Add(item)
          Next
        End If

      End With

      Me.IsEdited = True
    End If
  End Sub


  ''' <summary>
  ''' Declared WithEvents, so the CollectionChanged and item-property handlers follow whichever
  ''' collection is assigned through AdditionalArtists.
  ''' </summary>
  Private WithEvents _AdditionalArtists As TrulyObservableCollection(Of ArtistInfo)
  Public Property AdditionalArtists As TrulyObservableCollection(Of ArtistInfo)
    Get
      Return Me._AdditionalArtists
    End Get
    Set(value As TrulyObservableCollection(Of ArtistInfo))
      ' A change also raises HasAdditionalArtists, because that value depends on the collection.
      If Me._AdditionalArtists Is Nothing OrElse Not Me._AdditionalArtists.Equals(value) Then
        Me._AdditionalArtists = value
        Me.NotifyPropertyChanged("AdditionalArtists")
        Me.NotifyPropertyChanged(NameOf(Me.HasAdditionalArtists))
      End If
    End Set
  End Property


  ''' <summary>
  ''' TrulyObservableCollection raises CollectionChanged for item property edits as well, using a
  ''' derived args type. Those events are filtered out here, so only adds, removes and other
  ''' structural changes rewrite the item's artist list.
  ''' </summary>
  Private Sub _AdditionalArtists_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _AdditionalArtists.CollectionChanged
    If TypeOf e Is TrulyObservableCollection(Of ArtistInfo).NotifyCollectionItemPropertyChangedEventArgs = False Then
      Me.UpdateMediaItemAdditionalArtists()
      Me.NotifyPropertyChanged(NameOf(Me.HasAdditionalArtists))
    End If

  End Sub

  ''' <summary>
  ''' An edit to a field of one artist only marks the item edited and does not rebuild the artist
  ''' list.
  ''' </summary>
  Private Sub _AdditionalArtists_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _AdditionalArtists.ItemPropertyChangedEvent
    Me.IsEdited = True
  End Sub

  ' Add Artist Command
  Public Property AddArtistCommand As DelegateCommand

  ''' <summary>
  ''' Appends a blank artist. Through CollectionChanged it is appended to the item's artist list as
  ''' well.
  ''' </summary>
  Private Sub AddArtist()
    Me._AdditionalArtists.Add(New ArtistInfo)
  End Sub

  ' Remove Artist Command
  Public Property RemoveArtistCommand As DelegateCommand(Of ArtistInfo)

  ''' <summary>
  ''' A null argument is ignored, so invoking the command without a parameter does nothing.
  ''' </summary>
  Private Sub RemoveArtist(artist As ArtistInfo)
    If artist IsNot Nothing Then Me._AdditionalArtists.Remove(artist)
  End Sub


  ''' <summary>
  ''' Both values are read before either is written, so the swap does not lose one of them. If the
  ''' item has no artists, the old title becomes a new first artist record.
  ''' </summary>
  Private Sub SwapTitleArtistButton_Click(sender As Object, e As RoutedEventArgs) Handles SwapTitleArtistButton.Click
    If Me._MediaItem IsNot Nothing Then
      With Me._MediaItem
        Dim oldArtist As String = .ItemTitle
        Dim oldTitle As String = Me.FirstArtist
        .ItemTitle = oldTitle
        Me.FirstArtist = oldArtist
      End With

    End If


  End Sub

  ''' <summary>
  ''' Same read-both-then-write order as the title swap, this time exchanging the first artist with
  ''' the description.
  ''' </summary>
  Private Sub SwapArtistDescriptionButton_Click(sender As Object, e As RoutedEventArgs) Handles SwapArtistDescriptionButton.Click
    If Me._MediaItem IsNot Nothing Then
      With Me._MediaItem
        Dim oldArtist As String = Me.FirstArtist
        Dim oldDescription As String = .ItemDescription
        Me.FirstArtist = oldDescription
        .Itemdescription = oldArtist
      End With

    End If
  End Sub

  ''' <summary>
  ''' The split button sets this to True so the user can see the artists it produced.
  ''' </summary>
  Public Property TitlePanelExtended As Boolean
    Get
      Return Me._TitlePanelExtended
    End Get
    Set(value As Boolean)
      If Not Me._TitlePanelExtended.Equals(value) Then
        Me._TitlePanelExtended = value
        Me.NotifyPropertyChanged("TitlePanelExtended")
      End If
    End Set
  End Property

#End Region

#Region "AudioEditor Track Information"
  ' these properties are used to define the queue of available albums in the album drop down.
  Public Property AvailableAlbumTitles As List(Of String)
    Get
      ' The list itself is returned, so changes made through this reference raise no notification.
      ' Only assigning a new value notifies.
      Return Me._AvailableAlbumTitles
    End Get
    Set(value As List(Of String))
      If Me._AvailableAlbumTitles Is Nothing OrElse Not Me._AvailableAlbumTitles.Equals(value) Then
        Me._AvailableAlbumTitles = value
        Me.NotifyPropertyChanged("AvailableAlbumTitles")
      End If
    End Set
  End Property

#End Region

#Region "Smooth Edit Data"

  ''' <summary>
  ''' Requires _MediaItem to be set. It brings TotalLength and the related timings into line with
  ''' the length the editor or player measured. Promos, beds and sweepers take their timing from
  ''' related data. Image-with-audio types and VideoWithTransparencyRetrieved are left unchanged.
  ''' Every other type is measured.
  ''' </summary>
  Private Sub CheckAndUpdateTimes(updateMarkers As Boolean)

    With Me._MediaItem
      Select Case .ContentType
        Case MediaContentTypesEnum.AudioPromo, _
             MediaContentTypesEnum.AudioBed, _
             MediaContentTypesEnum.AudioSweeper
          ' The length of these are fixed and should just be let them to be
          .UpdateTimingFromRelated()

        Case MediaContentTypesEnum.ImageWithAudioRetrieved, _
             MediaContentTypesEnum.ImageWithAudioStored
          ' The length of these are fixed and should just be let them to be
        Case MediaContentTypesEnum.VideoWithTransparencyRetrieved
        Case Else
          ' Held True while the timings are rewritten and cleared before the explicit
          ' UpdateMarkers call. Every exit path, including the early return, resets it.
          Me.InhibitUpdatingMarkers = True

          Dim totalLength As TimeSpan
          If Me._OpenEditorMode = EditMediaTypeEnum.AudioEditor Then
            totalLength = Me._AxEditor.GetTimeFromSamples(Me._AxEditor.Editor.Position.TotalSamples)
          Else
            ' When the player is not connected there is no length to read, so the timings are left
            ' untouched.
            If Me._Player.State.Status <> MediaPlayerState.StatusEnum.NotConnectedToServer Then
              totalLength = Me._Player.State.MediaItem.TotalLength
            Else
              Me.InhibitUpdatingMarkers = False
              Return
            End If
          End If

          ' Clamps a negative measured length to zero.
          totalLength = ModGeneral.Max(totalLength, TimeSpan.Zero)

          ' Does the editor say the length of media is different, default it to this.
          With Me._MediaItem
            Dim oldLength As TimeSpan = .TotalLength
            If Not totalLength = oldLength Then
              ' Update the length if it hasn't been set or for some reason it has been lost.
              If oldLength = TimeSpan.Zero Then
                .TotalLength = totalLength

                ' We have an ID for the media and it was created without any length, we need to set all timing points.
                .MediaLength.SetStartAndEnd(TimeSpan.Zero, totalLength)

                .Extro.SetStartAndEnd(totalLength, totalLength)

                ' Forces a marker refresh even if the caller passed False, because every timing
                ' point has just moved.
                updateMarkers = True
              Else
                .TotalLength = totalLength
                .MediaLength.End = .TotalLength

                ' If we have set the new length to be longer than the old length, then just update the editor.
                Me._MediaLengthTimingEditor.OverallMediaLength.End = .TotalLength
                ' AttachTimingEditors gave the MediaLength and Hook editors their own
                ' 0-to-TotalLength bounds, so their ends are moved here by hand.
                Me._HookTimingEditor.OverallMediaLength.End = .TotalLength
                ' The extro moves only if it started within 0.1 s of the old end. For example,
                ' with an old length of 180 s, an extro starting at 179.95 s is at or after 179.9
                ' s, so it moves to the new end. An extro starting at 170 s stays where it is.
                If .Extro.Start >= oldLength - TimeSpan.FromSeconds(0.1) Then
                  .Extro.SetStartAndEnd(totalLength, totalLength)
                End If

              End If
            End If

            ' Runs after every length change, and also when the length is unchanged.
            .CheckTimings()

          End With

          Me.InhibitUpdatingMarkers = False
          If updateMarkers Then
            Me.UpdateMarkers()

          End If
      End Select

    End With


  End Sub

  ''' <summary>
  ''' The checks run in order: extro, then middle, then intro, then pre-intro. For example, with
  ''' intro 2–10 s and extro at 170 s, a position of 5 s gives Intro, 12 s gives Middle, 171 s gives
  ''' Extro and 1 s gives PreIntro. An extro start of zero skips the extro check.
  ''' </summary>
  Private Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean) Implements IJogable.UpdateAudioPosition
    Me.CurrentPosition = newPosition
    With Me._MediaItem
      If .Extro.Start > TimeSpan.Zero And newPosition >= .Extro.Start Then
        Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Extro
      ElseIf newPosition >= .Intro.End Then
        Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Middle
      ElseIf newPosition >= .Intro.Start And newPosition <= .Intro.End Then
        Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Intro
      Else
        Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.PreIntro
      End If
    End With

    Try
      ' The editor updates are run through DispatchService. An exception is swallowed, so if one
      ' editor throws, the editors after it are not updated for that position.
      DispatchService.Invoke(Sub()
                               Me._MediaLengthTimingEditor.Update(newPosition)
                               Me._IntroTimingEditor.Update(newPosition)
                               Me._HookTimingEditor.Update(newPosition)
                               Me._LoopInfoTimingEditor.Update(newPosition)
                               Me._ExtroTimingEditor.Update(newPosition)

                             End Sub)
    Catch ex As Exception

    End Try

  End Sub

#End Region

#Region "Information controls"

  ''' <summary>
  ''' Unlike most toggles in this section, this one and ShowTimings also store the new value in the
  ''' current user's Smooth Edit preferences, if a user is set.
  ''' </summary>
  Public Property ShowDescriptions As Boolean
    Get
      Return Me._ShowDescriptions
    End Get
    Set(value As Boolean)
      If Not Me._ShowDescriptions.Equals(value) Then
        Me._ShowDescriptions = value
        Me.NotifyPropertyChanged("ShowDescriptions")
        ' Set the default to the new value.
        If Me._CurrentUser IsNot Nothing Then Me._CurrentUser.Preferences.SmoothEdit.ShowDescriptions = value

      End If
    End Set
  End Property

  Public Property ShowTimings As Boolean
    Get
      Return Me._ShowTimings
    End Get
    Set(value As Boolean)
      If Not Me._ShowTimings.Equals(value) Then
        Me._ShowTimings = value
        Me.NotifyPropertyChanged("ShowTimings")
        ' Set the default to the new value.
        If Me._CurrentUser IsNot Nothing Then Me._CurrentUser.Preferences.SmoothEdit.ShowTimings = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Not written to the user's preferences, so it does not persist the way ShowDescriptions and
  ''' ShowTimings do.
  ''' </summary>
  Public Property ShowTriggerItems As Boolean
    Get
      Return Me._ShowTriggerItems
    End Get
    Set(value As Boolean)
      If Not Me._ShowTriggerItems.Equals(value) Then
        Me._ShowTriggerItems = value
        Me.NotifyPropertyChanged("ShowTriggerItems")

      End If
    End Set
  End Property


#Region "Media Length"
  Public Property ShowMediaLength As Boolean
    Get
      Return Me._ShowMediaLength
    End Get
    Set(value As Boolean)
      If Not Me._ShowMediaLength.Equals(value) Then
        Me._ShowMediaLength = value
        Me.NotifyPropertyChanged("ShowMediaLength")
      End If
    End Set
  End Property

#End Region

#Region "Loops"
  Public Property ShowLoops As Boolean
    Get
      Return Me._ShowLoops
    End Get
    Set(value As Boolean)
      If Not Me._ShowLoops.Equals(value) Then
        Me._ShowLoops = value
        Me.NotifyPropertyChanged("ShowLoops")
      End If
    End Set
  End Property
#End Region

  Public Property ShowNowPlaying As Boolean
    Get
      Return Me._ShowNowPlaying
    End Get
    Set(value As Boolean)
      If Not Me._ShowNowPlaying.Equals(value) Then
        Me._ShowNowPlaying = value
        Me.NotifyPropertyChanged("ShowNowPlaying")
      End If
    End Set
  End Property

  ''' <summary>
  ''' CheckAndUpdateTimes reads this to choose the length source. AudioEditor reads from the sample
  ''' position, and every other mode reads from the player.
  ''' </summary>
  Public Property OpenEditorMode As EditMediaTypeEnum
    Get
      Return Me._OpenEditorMode
    End Get
    Set(value As EditMediaTypeEnum)
      If Not Me._OpenEditorMode.Equals(value) Then
        Me._OpenEditorMode = value
        Me.NotifyPropertyChanged("OpenEditorMode")
      End If
    End Set
  End Property

  Public Property AllowEditInformation As Boolean
    Get
      Return Me._AllowEditInformation
    End Get
    Set(value As Boolean)
      If Not Me._AllowEditInformation.Equals(value) Then
        Me._AllowEditInformation = value
        Me.NotifyPropertyChanged("AllowEditInformation")
      End If
    End Set
  End Property

#Region "TimingEditors"

  ''' <summary>
  ''' With no item, the five editor properties are cleared. Otherwise the intro and extro editors
  ''' are bounded by the item's MediaLength, while the media length and hook editors are bounded by
  ''' 0 to TotalLength, with TotalLength clamped at zero.
  ''' </summary>
  Private Sub AttachTimingEditors()
    If Me._MediaItem Is Nothing Then
      Me.MediaLengthTimingEditor = Nothing
      Me.IntroTimingEditor = Nothing
      Me.HookTimingEditor = Nothing
      Me.LoopInfoTimingEditor = Nothing
      Me.ExtroTimingEditor = Nothing
      Return
    End If

    Me.MediaLengthTimingEditor = New MediaTimingEditor(Me._MediaItem.MediaLength, MediaItemTimingPointsEnum.MediaLength, New MediaTiming(TimeSpan.Zero, ModGeneral.Max(Me._MediaItem.TotalLength, TimeSpan.Zero)))
    Me.IntroTimingEditor = New MediaTimingEditor(Me._MediaItem.Intro, MediaItemTimingPointsEnum.Intro, Me._MediaItem.MediaLength)
    Me.HookTimingEditor = New MediaTimingEditor(Me._MediaItem.Hook, MediaItemTimingPointsEnum.Hook, New MediaTiming(TimeSpan.Zero, ModGeneral.Max(Me._MediaItem.TotalLength, TimeSpan.Zero)))
    Me.ExtroTimingEditor = New MediaTimingEditor(Me._MediaItem.Extro, MediaItemTimingPointsEnum.Extro, Me._MediaItem.MediaLength)

  End Sub

#Region "MediaLength"
  ''' <summary>
  ''' Assigning through the private setter rebinds the TimingChangedEvent handler to the new editor.
  ''' </summary>
  Private WithEvents _MediaLengthTimingEditor As MediaTimingEditor
  Public Property MediaLengthTimingEditor As MediaTimingEditor
    Get
      Return Me._MediaLengthTimingEditor
    End Get
    Private Set(value As MediaTimingEditor)
      If Me._MediaLengthTimingEditor Is Nothing OrElse Not Me._MediaLengthTimingEditor.Equals(value) Then
        Me._MediaLengthTimingEditor = value
        Me.NotifyPropertyChanged("MediaLengthTimingEditor")
      End If
    End Set
  End Property
  ''' <summary>
  ''' A change to the media length redraws only that marker, not all of them.
  ''' </summary>
  Private Sub _MediaLengthTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _MediaLengthTimingEditor.TimingChangedEvent
    Me.UpdateMarker(MediaItemTimingPointsEnum.MediaLength)
  End Sub

#End Region

#Region "Intro"
  Private WithEvents _IntroTimingEditor As MediaTimingEditor
  Public Property IntroTimingEditor As MediaTimingEditor
    Get
      Return Me._IntroTimingEditor
    End Get
    Private Set(value As MediaTimingEditor)
      If Me._IntroTimingEditor Is Nothing OrElse Not Me._IntroTimingEditor.Equals(value) Then
        Me._IntroTimingEditor = value
        Me.NotifyPropertyChanged("IntroTimingEditor")
      End If
    End Set
  End Property
  ''' <summary>
  ''' A change whose property name is "middle", compared without regard to case, refreshes the
  ''' IntroIn marker. Any other name refreshes the Intro marker.
  ''' </summary>
  Private Sub _IntroTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _IntroTimingEditor.TimingChangedEvent
    ' We need to check here which value has been updated
    Select Case e.PropertyName.ToLower

      Case "middle"
        Me.UpdateMarker(MediaItemTimingPointsEnum.IntroIn)
      Case Else
        Me.UpdateMarker(MediaItemTimingPointsEnum.Intro)
    End Select

  End Sub
#End Region

#Region "Hook"
  Private WithEvents _HookTimingEditor As MediaTimingEditor
  Public Property HookTimingEditor As MediaTimingEditor
    Get
      Return Me._HookTimingEditor
    End Get
    Private Set(value As MediaTimingEditor)
      If Me._HookTimingEditor Is Nothing OrElse Not Me._HookTimingEditor.Equals(value) Then
        Me._HookTimingEditor = value
        Me.NotifyPropertyChanged("HookTimingEditor")
      End If
    End Set
  End Property
  Private Sub _HookTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _HookTimingEditor.TimingChangedEvent
    Me.UpdateMarker(MediaItemTimingPointsEnum.Hook)
  End Sub
#End Region

#Region "LoopInfo"
  Private WithEvents _LoopInfoTimingEditor As MediaTimingEditor
  Public Property LoopInfoTimingEditor As MediaTimingEditor
    Get
      Return Me._LoopInfoTimingEditor
    End Get
    Private Set(value As MediaTimingEditor)
      If Me._LoopInfoTimingEditor Is Nothing OrElse Not Me._LoopInfoTimingEditor.Equals(value) Then
        Me._LoopInfoTimingEditor = value
        Me.NotifyPropertyChanged("LoopInfoTimingEditor")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Any loop timing change refreshes the markers for all loop sections together.
  ''' </summary>
  Private Sub _LoopInfoTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _LoopInfoTimingEditor.TimingChangedEvent
    Me.UpdateMarker(MediaItemTimingPointsEnum.LoopAllSections)
  End Sub
#End Region

#Region "Extro"
  Private WithEvents _ExtroTimingEditor As MediaTimingEditor
  Public Property ExtroTimingEditor As MediaTimingEditor
    Get
      Return Me._ExtroTimingEditor
    End Get
    Private Set(value As MediaTimingEditor)
      If Me._ExtroTimingEditor Is Nothing OrElse Not Me._ExtroTimingEditor.Equals(value) Then
        Me._ExtroTimingEditor = value
        Me.NotifyPropertyChanged("ExtroTimingEditor")
      End If
    End Set
  End Property
  Private Sub _ExtroTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _ExtroTimingEditor.TimingChangedEvent
    Me.UpdateMarker(MediaItemTimingPointsEnum.Extro)
  End Sub
#End Region

#Region "Selected TimingEditor"
  ''' <summary>
  ''' While the current value is Nothing, every assignment notifies, even one that assigns Nothing
  ''' again.
  ''' </summary>
  Public Property SelectedTimingEditor As MediaTimingEditor
    Get
      Return Me._SelectedTimingEditor
    End Get
    Set(value As MediaTimingEditor)
      If Me._SelectedTimingEditor Is Nothing OrElse Not Me._SelectedTimingEditor.Equals(value) Then
        Me._SelectedTimingEditor = value
        Me.NotifyPropertyChanged("SelectedTimingEditor")

      End If
    End Set
  End Property
#End Region

#End Region

#End Region


End Class
