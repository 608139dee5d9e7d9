' Partial class of the media editor window holding the loop and now-playing timing commands plus a
' few small command handlers. Each nudge command moves one edge of a loop or now-playing section
' by a fixed step (doubled while Shift is held), clamps it against the media length and, if the
' transport was playing the list, replays that section. Now-playing sections live in two lists
' kept in step: the media item's model list and a view-model collection bound to the UI. Markers
' are indexed from NowPlayingItemBase by position in the model list. Edits to the bound collection
' or its items set IsEdited.
Imports __MENGENERAL = GaldeLio.MyriadMediaEngineCore6.General
Imports __MEDIACOMMON = GaldeLio.MyriadMediaEngineCore6.Common
Imports __PLAYOUTUI = GaldeLio.MyriadPlayoutCore6.UI
Imports __MENVIEWMODELS = GaldeLio.MyriadMediaEngineCore6.ViewModels
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Text
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports Prism.Commands
Imports System.Collections.Specialized
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports Telerik.Windows.Controls.RibbonView
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Xaml
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.Net
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Windows
Imports System.Windows.Input

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region "Loop commands"

#Region "Nudge commands"
    Private Sub NudgeLoopStartRight(loopItem As MediaLoopTiming)
        If loopItem Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)
        ' Step is 0.02 seconds, so a start of 10.000 s becomes 10.020 s, or 10.040 s with Shift
        ' held.
        Dim nudgeAmount As Single = 0.02
        ' Either Shift key doubles the step. The key state is read when the command runs, so the
        ' same command gives both step sizes.
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newStartTime As TimeSpan = loopItem.Start.Add(TimeSpan.FromSeconds(nudgeAmount))


        ' Clamping only happens when the media has a known length. The upper bound is the loop's
        ' own End, so the start cannot pass the end: start 4.99 s with end 5.00 s plus 0.02 s is
        ' held at 5.00 s.
        If _MediaItem.MediaLength.HasLength Then
            newStartTime = ModGeneral.ToRange(newStartTime, _MediaItem.MediaLength.Start, loopItem.End)
        End If
        loopItem.Start = newStartTime

        ' Replays the loop from its new timing, using the transport state captured before the
        ' change, so the change is heard at once.
        If isTransportPlaying Then
            PlayLoop(loopItem)
        End If
        ' All four loop nudge commands are refreshed, because moving one edge changes whether the
        ' other edges can still move.
        CType(NudgeLoopStartLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopStartRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
    End Sub

    Public Property NudgeLoopEndLeftCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Disables nudging the end left once the end is at or before the media start. The loop's own
    ''' start is not checked here; the clamp in NudgeLoopEndLeft applies that bound.
    ''' </summary>
    Private Function CanNudgeLoopEndLeft(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        If loopItem.End <= _MediaItem.MediaLength.Start Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeLoopEndLeft(loopItem As MediaLoopTiming)
        If loopItem Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        ' The flag is set only while End is being assigned and is cleared before PlayLoop, so
        ' anything that reads it sees it set only during the timing change itself.
        _NudgeLoopTimingActive = True
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)

        ' A negative step moves the end earlier: 0.02 seconds, or 0.04 seconds with Shift.
        Dim nudgeAmount As Single = -0.02
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newEndTime As TimeSpan = loopItem.End.Add(TimeSpan.FromSeconds(nudgeAmount))


        If _MediaItem.MediaLength.HasLength Then
            ' Holds the end between the loop's start and the media end, so the loop never inverts.
            ' With start 3.00 s and end 3.01 s, a nudge gives 2.99 s, which is held at 3.00 s.
            newEndTime = ModGeneral.ToRange(newEndTime, loopItem.Start, _MediaItem.MediaLength.End)
        End If
        loopItem.End = newEndTime

        _NudgeLoopTimingActive = False
        If isTransportPlaying Then
            PlayLoop(loopItem)
        End If

        CType(NudgeLoopStartLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopStartRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
    End Sub

    Public Property NudgeLoopEndRightCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Disables nudging the end right once it is at or past the media end.
    ''' </summary>
    Private Function CanNudgeLoopEndRight(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        If loopItem.End >= _MediaItem.MediaLength.End Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeLoopEndRight(loopItem As MediaLoopTiming)
        If loopItem Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        _NudgeLoopTimingActive = True
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)

        ' Same step sizes as the other loop nudges, in the positive direction.
        Dim nudgeAmount As Single = 0.02
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newEndTime As TimeSpan = loopItem.End.Add(TimeSpan.FromSeconds(nudgeAmount))


        If _MediaItem.MediaLength.HasLength Then
            ' Same bounds as a left nudge. Here the media end is the bound that normally applies:
            ' an end of 59.99 s in 60 s of media is held at 60.00 s.
            newEndTime = ModGeneral.ToRange(newEndTime, loopItem.Start, _MediaItem.MediaLength.End)
        End If
        loopItem.End = newEndTime

        _NudgeLoopTimingActive = False
        If isTransportPlaying Then
            PlayLoop(loopItem)
        End If

        CType(NudgeLoopStartLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopStartRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeLoopEndRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()

    End Sub


#End Region

    Public ReadOnly Property SetLoopStartCommand As DelegateCommand(Of MediaLoopTiming)
    Public ReadOnly Property SetLoopEndCommand As DelegateCommand(Of MediaLoopTiming)


#End Region
    ''' <summary>
    ''' Declared WithEvents so the CollectionChanged and ItemPropertyChangedEvent handlers below are
    ''' attached. Assigning a new collection through the setter moves these handlers to the new
    ''' instance.
    ''' </summary>
    Private WithEvents _NowPlayingItems As TrulyObservableCollection(Of MediaNowPlayingItemViewModel)

    Public Property NowPlayingItems As TrulyObservableCollection(Of MediaNowPlayingItemViewModel)
        Get
            ' Created lazily, so bindings and callers such as AddNewNowPlayingItem never get
            ' Nothing.
            If _NowPlayingItems Is Nothing Then
                _NowPlayingItems = New TrulyObservableCollection(Of MediaNowPlayingItemViewModel)
            End If

            Return _NowPlayingItems
        End Get
        Set(ByVal value As TrulyObservableCollection(Of MediaNowPlayingItemViewModel))
            ' Only a different collection is stored and announced. HasNowPlayingItems is announced
            ' too, because its value depends on which collection is held.
            If _NowPlayingItems Is Nothing OrElse Not _NowPlayingItems.Equals(value) Then
                _NowPlayingItems = value
                NotifyPropertyChanged(NameOf(NowPlayingItems))
                NotifyPropertyChanged(NameOf(HasNowPlayingItems))
            End If
        End Set
    End Property

    Public ReadOnly Property HasNowPlayingItems As Boolean
        Get
            ' Reads the field rather than the property, so checking for items never creates an
            ' empty collection.
            Return _NowPlayingItems IsNot Nothing AndAlso _NowPlayingItems.Count > 0
        End Get
    End Property

    Private Sub _NowPlayingItems_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _NowPlayingItems.CollectionChanged
        ' For a Replace, each new view model's model is looked up in the media item's list, and
        ' the marker at NowPlayingItemBase plus that position is redrawn. A model at position 2
        ' updates marker NowPlayingItemBase + 2. Models not found (index -1) are skipped.
        If e.Action = NotifyCollectionChangedAction.Replace Then
            For Each n In e.NewItems
                Dim nowPlayingViewModel As MediaNowPlayingItemViewModel = n
                Dim idx = _MediaItem.NowPlayingItems.IndexOf(nowPlayingViewModel.Model)
                If idx >= 0 Then
                    UpdateMarker(idx + MediaItemTimingPointsEnum.NowPlayingItemBase)
                End If
            Next
        End If
        ' Every collection change, including Add and Remove from the methods below, refreshes
        ' HasNowPlayingItems and marks the item as edited.
        NotifyPropertyChanged(NameOf(HasNowPlayingItems))
        IsEdited = True
    End Sub

    Private Sub _NowPlayingItems_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _NowPlayingItems.ItemPropertyChangedEvent
        ' A property change on any item in the collection marks the media item as edited.
        IsEdited = True
    End Sub


    Public ReadOnly Property ImportNowPlayingFromCueFileCommand As DelegateCommand

    Public Property AddNowPlayingItemCommand As DelegateCommand

    ''' <summary>
    ''' Adding is blocked while the window is loading, when there is no media item, or when the
    ''' media has no length.
    ''' </summary>
    Private Function CanAddNowPlayingItem() As Boolean
        If _IsLoading Then Return False
        If _MediaItem Is Nothing Then Return False
        Return _MediaItem.HasLength

    End Function
    Private Sub AddNewNowPlayingItem()
        If _MediaItem Is Nothing Then Exit Sub

        Dim startPos As TimeSpan = SelectedStartTime
        Dim endPos As TimeSpan = SelectedEndTime
        ' Without a selection, the new section starts at the play position and runs 210 seconds.
        ' From 60 s that gives 60 s to 270 s before the end is clamped below.
        If Not HasMediaSelection Then
            startPos = CurrentPosition
            endPos = CurrentPosition + TimeSpan.FromSeconds(210)
        End If

        ' An existing section conflicts if its start or end falls within the new range, or if the
        ' new range straddles its start or its end. An existing 100–150 s section conflicts with a
        ' new 140–300 s range, because its end of 150 s falls inside.
        Dim conflictItems = _MediaItem.NowPlayingItems.Where(Function(x)
                                                                 Return x.Start.IsBetween(startPos, endPos, BetweenEnum.MinInclusive) OrElse
                                  x.End.IsBetween(startPos, endPos, BetweenEnum.MaxInclusive) OrElse
                                  (startPos < x.Start AndAlso endPos > x.Start) OrElse (startPos < x.End AndAlso endPos > x.End)
                                                             End Function)

        ' On a conflict, the user is warned and nothing is added.
        If conflictItems.Count > 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.AlreadyHaveANowPlayingSectionForThisPeriodText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' The end is clamped after the conflict test, so the test used the unclamped end. In 200 s
        ' of media, 60–270 s becomes 60–200 s.
        endPos = ModGeneral.ToRange(endPos, startPos, _MediaItem.MediaLength.End)
        Dim n = New MediaNowPlayingItem(startPos, endPos) With {
            .ItemTitle = My.Resources.GeneralResources.NowText
        }
        ' Makes the title unique by appending a number from 2 upwards. If the base title and the
        ' base title plus " 2" already exist, the new item gets the base title plus " 3". The
        ' suffix is always added to the original base title, not to the last attempt.
        Dim titleSuffixCount As Integer = 1
        Dim newItemTitle As String = n.ItemTitle
        Do While _MediaItem.NowPlayingItems.Where(Function(x)
                                                      Return x.ItemTitle = newItemTitle
                                                  End Function).ToList.Count > 0
            titleSuffixCount += 1
            newItemTitle = n.ItemTitle & " " & ModGeneral.ToInvariantString(titleSuffixCount)
        Loop
        n.ItemTitle = newItemTitle


        ' The model is added first, so its index is Count - 1 when the marker for the new item is
        ' updated two lines later. Adding the view model raises CollectionChanged, which sets
        ' IsEdited.
        _MediaItem.NowPlayingItems.Add(n)
        NowPlayingItems.Add(New MediaNowPlayingItemViewModel(n))
        _MediaItem.UpdateNowPlayingItemMarkers()
        Me.UpdateMarker(MediaItemTimingPointsEnum.NowPlayingItemBase + _MediaItem.NowPlayingItems.Count - 1)
        ' Only the now-playing nudge commands are refreshed, so they can enable for the new item.
        CType(NudgeNowPlayingItemStartLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeNowPlayingItemStartRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeNowPlayingItemEndLeftCommand, DelegateCommandBase).RaiseCanExecuteChanged()
        CType(NudgeNowPlayingItemEndRightCommand, DelegateCommandBase).RaiseCanExecuteChanged()

    End Sub

    Public Property RemoveNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Sub RemoveNowPlayingItem(item As MediaNowPlayingItemViewModel)
        If _MediaItem Is Nothing OrElse item Is Nothing Then Exit Sub

        ' Removes the section from both lists. All markers are then rebuilt, because every section
        ' after the removed one moves down one marker index.
        _MediaItem.NowPlayingItems.Remove(item.Model)
        NowPlayingItems.Remove(item)
        _MediaItem.UpdateNowPlayingItemMarkers()
        UpdateMarkers()

    End Sub

    Public Property PlayNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
    Public Property ZoomNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Sub ZoomNowPlayingItem(item As MediaNowPlayingItemViewModel)
        If _MediaItem Is Nothing OrElse item Is Nothing Then Exit Sub
        ' Selects exactly the section's span, zooms to that selection, then redraws the editor.
        SetSelection(item.Model.Start, item.Model.Length)
        ZoomExecute(SmoothEditZoomModeEnum.Zoom)
        _AxEditor.Editor.Refresh()
    End Sub

#Region "Nudge NowPlaying commands"

    Public Property NudgeNowPlayingItemStartLeftCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Function CanNudgeNowPlayingItemStartLeft(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disables moving the start left once it is at or before the media start.
        If item.Model.Start <= _MediaItem.MediaLength.Start Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeNowPlayingItemStartLeft(item As MediaNowPlayingItemViewModel)
        If item Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)
        ' The step comes from NUDGE_NOWPLAYING, negated to move earlier and doubled with Shift.
        Dim nudgeAmount As Single = -1.0F * NUDGE_NOWPLAYING
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newNPStart As TimeSpan = item.Model.Start.Add(TimeSpan.FromSeconds(nudgeAmount))
        ' The start is bounded only by the media span, not by the section's own end.
        If _MediaItem.MediaLength.HasLength Then
            newNPStart = ModGeneral.ToRange(newNPStart, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.Start = newNPStart
        ' Replays the section from its new timing if the list was playing before the nudge.
        If isTransportPlaying Then
            PlayNowPlayingItem(item)
        End If


    End Sub

    Public Property NudgeNowPlayingItemStartRightCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Function CanNudgeNowPlayingItemStartRight(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disables moving the start right once it is at or past the media end.
        If item.Model.Start >= _MediaItem.MediaLength.End Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeNowPlayingItemStartRight(item As MediaNowPlayingItemViewModel)
        If item Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)
        Dim nudgeAmount As Single = NUDGE_NOWPLAYING
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newNPStart As TimeSpan = item.Model.Start.Add(TimeSpan.FromSeconds(nudgeAmount))
        If _MediaItem.MediaLength.HasLength Then
            newNPStart = ModGeneral.ToRange(newNPStart, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.Start = newNPStart
        If isTransportPlaying Then
            PlayNowPlayingItem(item)
        End If


    End Sub

    Public Property NudgeNowPlayingItemEndLeftCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Function CanNudgeNowPlayingItemEndLeft(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Moving the end left depends on the section's length rather than the media start: a zero
        ' or negative length disables it.
        If item.Model.Length <= TimeSpan.Zero Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeNowPlayingItemEndLeft(item As MediaNowPlayingItemViewModel)
        If item Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)
        Dim nudgeAmount As Single = -1.0F * NUDGE_NOWPLAYING
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newNPEnd As TimeSpan = item.Model.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        If _MediaItem.MediaLength.HasLength Then
            ' The end is clamped to the whole media span, not to the section's start.
            newNPEnd = ModGeneral.ToRange(newNPEnd, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.End = newNPEnd

        If isTransportPlaying Then
            PlayNowPlayingItem(item)
        End If


    End Sub

    Public Property NudgeNowPlayingItemEndRightCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)

    Private Function CanNudgeNowPlayingItemEndRight(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disables moving the end right once it reaches the media end.
        If item.Model.End >= _MediaItem.MediaLength.End Then
            Return False
        End If
        Return True
    End Function

    Private Sub NudgeNowPlayingItemEndRight(item As MediaNowPlayingItemViewModel)
        If item Is Nothing OrElse _MediaItem Is Nothing Then Exit Sub
        'Must be boolean not enum, otherwise undetermined won't equal to false
        Dim isTransportPlaying As Boolean = (Me._TransportStatus = SmoothEditTransportStatusEnum.PlayingList)
        Dim nudgeAmount As Single = NUDGE_NOWPLAYING
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2
        End If
        Dim newNPEnd As TimeSpan = item.Model.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        If _MediaItem.MediaLength.HasLength Then
            newNPEnd = ModGeneral.ToRange(newNPEnd, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.End = newNPEnd

        If isTransportPlaying Then
            PlayNowPlayingItem(item)
        End If


    End Sub
#End Region
    Private Sub MediaEditorCategorisationControl_OnShowSchedulingRestrictionsClicked(sender As Object, e As EventArgs)
        ' Routes the categorisation control's request through the command.
        ShowSchedulingRestrictionsCommand.Execute()
    End Sub
    Public ReadOnly Property ShowSchedulingRestrictionsCommand As DelegateCommand
    ''' <summary>
    ''' Shows restrictions by selecting their tab. Any exception while selecting it is caught and
    ''' ignored.
    ''' </summary>
    Private Sub ShowSchedulingRestrictions()
        Try
            RestrictionsTabItem.IsSelected = True
        Catch ex As Exception

        End Try
    End Sub
    Public ReadOnly Property EditFutureMovesCommand As DelegateCommand
    ''' <summary>
    ''' Future moves need a view model with a media item that has a non-zero MediaId and a
    ''' schedulable item type.
    ''' </summary>
    Private Function CanEditFutureMoves() As Boolean
        If Me?.ViewModel?.MediaItem Is Nothing Then Return False
        If ViewModel.MediaItem.MediaId = 0 Then Return False
        Return MediaItem.IsItemTypeSchedulable
    End Function

    Public Sub ProcessButton(buttonKey As String) Implements IJogable.ProcessButton

    End Sub

    Private Sub ShowKeyboardShortcuts()
        Dim infoMsg As StringBuilder = New StringBuilder(My.Resources.PlayoutStringResources.FollowingKeyboardShortcutsAreAvailableColonText)
        MessageBox.Show(infoMsg.ToString, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
    Private Sub InsertEncodedCommandStringButton_Click(sender As Object, e As RoutedEventArgs) Handles InsertEncodedCommandStringButton.Click
        Dim tmpCommandString As String = ""
        Dim cmdWindow As New EditTextWindow With {
            .Owner = Me
        }
        Try
            ' Only the legacy format pre-fills the dialog with the current selection, decoded from
            ' URL encoding. A decoding failure is ignored and the dialog opens empty.
            If UseLegacyCommandFormat Then
                Dim tmpText As String = WebUtility.UrlDecode(CommandTextBox.SelectedText)
                ' A string comparison that is true only for non-empty text, so an empty selection
                ' leaves the dialog blank.
                If tmpText > "" Then
                    cmdWindow.TextString = tmpText
                End If
            End If
        Catch ex As Exception

        End Try

        If cmdWindow.ShowDialog() Then
            tmpCommandString = cmdWindow.TextString
            ' Text entered in the dialog is URL-encoded, and then each "+" is turned back into a
            ' space. UrlEncode writes spaces as "+" while a literal "+" becomes "%2B", so "a b&c"
            ' is stored as "a b%26c".
            If tmpCommandString > "" Then
                tmpCommandString = WebUtility.UrlEncode(tmpCommandString)
                tmpCommandString = tmpCommandString.Replace("+", " ")
                ' Legacy format replaces the selected command text in place. Otherwise the encoded
                ' text goes to AddStringToCommandText.
                If UseLegacyCommandFormat Then
                    CommandTextBox.SelectedText = tmpCommandString & ""
                Else
                    AddStringToCommandText(tmpCommandString & "")
                End If

            End If
        End If
        cmdWindow = Nothing
    End Sub
    Private Sub CommandStringHelpButton_Click(sender As Object, e As RoutedEventArgs) Handles CommandStringHelpButton.Click
        ' Shows the list of macro commands available under the shared settings.
        PlayoutCoreUIShared.DisplayAvailableMacroCommands(_SharedSettings)
    End Sub


End Class
