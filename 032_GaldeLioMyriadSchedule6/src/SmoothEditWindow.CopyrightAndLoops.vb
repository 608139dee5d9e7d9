#Region "Imports"

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Xml.Serialization

Imports Microsoft.Win32

Imports Prism.Commands

Imports Xceed.Wpf.AvalonDock

Imports GaldeLio.Common6
Imports GaldeLio.Common6.LoggingShared
Imports GaldeLio.Common6.MyriadAudio
Imports GaldeLio.Common6.MyriadCommands
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.FileDragDrop
Imports GaldeLio.Common6.XceedShared
Imports GaldeLio.Licensing6
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI

Imports AxLanviVia

#End Region

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

    ''' <summary>
    ''' Builds DisplayBy from the artist list by count: none or one uses ArtistNames unchanged, two
    ''' are joined with " and ", three give "first featuring second and third", and four or more
    ''' give "first featuring middle ones comma-separated and last". The empty-name filter applies
    ''' only to the joined parts; First and Last are used as they are.
    ''' </summary>
    Private Sub CopyArtistToDisplayBy()
        If _MediaItem IsNot Nothing Then
            With _MediaItem
                Select Case .Artists.Count
                    Case Is <= 1
                        .DisplayBy = .ArtistNames
                    Case 2
                        ' With artists A and B this yields "A and B"; an artist whose name is
                        ' empty or Nothing is left out of the join.
                        .DisplayBy = String.Join(" and ", (From a In .Artists Where a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray)
                    Case 3
                        ' Skip(1) drops the first artist, so with A, B, C the result is "A
                        ' featuring B and C".
                        .DisplayBy = .Artists.First.ArtistName & " featuring " & String.Join(" and ", (From a In .Artists.Skip(1) Where a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray)
                    Case Else
                        ' Skip(1) then Take(Count - 2) keeps only the middle artists, so with A,
                        ' B, C, D, E the middle is B, C, D and the result is "A featuring B, C, D
                        ' and E".
                        .DisplayBy = .Artists.First.ArtistName & " featuring " & String.Join(", ", (From a In .Artists.Skip(1).Take(.Artists.Count - 2) Where a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray) & " and " & .Artists.Last.ArtistName
                End Select
            End With

        End If
    End Sub


    Public Property CopyTitleToCopyrightTitleCommand As DelegateCommand

    Private Sub CopyTitleToCopyrightTitle()
        If _MediaItem IsNot Nothing Then
            _MediaItem.Copyright.CopyrightTitle = _MediaItem.ItemTitle
        End If
    End Sub


    Public Property CopyArtistToPerformerCommand As DelegateCommand

    Private Sub CopyArtistToPerformer()
        If _MediaItem IsNot Nothing Then
            _MediaItem.Copyright.Performer = _MediaItem.ArtistNames
        End If
    End Sub


    Public Property SearchForISRCCommand As DelegateCommand

    ''' <summary>
    ''' The command stays enabled when no item is loaded, in which case SearchForISRC does nothing.
    ''' It is disabled only when both the title and the first artist are blank, so either one alone
    ''' is enough to search.
    ''' </summary>
    Private Function CanSearchForISRC() As Boolean
        If _MediaItem Is Nothing Then
            Return True
        ElseIf String.IsNullOrWhiteSpace(_MediaItem.ItemTitle) And String.IsNullOrWhiteSpace(FirstArtist) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub SearchForISRC()
        If _MediaItem IsNot Nothing Then
            ' Takes the ISRC entry from the database's configured search addresses; ProcessTags
            ' then puts this item's values into the tags in that template before it is opened in a
            ' web page.
            Dim u As String = _MyriadDatabase.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.ISRC).Url
            u = _MediaItem.ProcessTags(u)
            WebUtilitiesShared.OpenWebpage(u)
        End If
    End Sub

    Public Property AvailableCopyrightTitles As List(Of String)
        Get
            Return _AvailableCopyrightTitles
        End Get
        Set(value As List(Of String))
            ' List(Of T) does not override Equals, so this compares references: a new list with
            ' the same contents still notifies, and while the field is Nothing any assignment,
            ' even Nothing, notifies.
            If _AvailableCopyrightTitles Is Nothing OrElse Not _AvailableCopyrightTitles.Equals(value) Then
                _AvailableCopyrightTitles = value
                NotifyPropertyChanged("AvailableCopyrightTitles")
            End If
        End Set
    End Property

    Public Property AvailablePerformers As List(Of String)
        Get
            Return _AvailablePerformers
        End Get
        Set(value As List(Of String))
            If _AvailablePerformers Is Nothing OrElse Not _AvailablePerformers.Equals(value) Then
                _AvailablePerformers = value
                NotifyPropertyChanged("AvailablePerformers")
            End If
        End Set
    End Property

    Public Property AvailableRecordingNumbers As List(Of String)
        Get
            Return _AvailableRecordingNumbers
        End Get
        Set(value As List(Of String))
            If _AvailableRecordingNumbers Is Nothing OrElse Not _AvailableRecordingNumbers.Equals(value) Then
                _AvailableRecordingNumbers = value
                NotifyPropertyChanged("AvailableRecordingNumbers")
            End If
        End Set
    End Property

    Public Property AvailableISRCs As List(Of String)
        Get
            Return _AvailableISRCs
        End Get
        Set(value As List(Of String))
            If _AvailableISRCs Is Nothing OrElse Not _AvailableISRCs.Equals(value) Then
                _AvailableISRCs = value
                NotifyPropertyChanged("AvailableISRCs")
            End If
        End Set
    End Property

    Public Property AvailableRecordLabels As List(Of String)
        Get
            Return _AvailableRecordLabels
        End Get
        Set(value As List(Of String))
            If _AvailableRecordLabels Is Nothing OrElse Not _AvailableRecordLabels.Equals(value) Then
                _AvailableRecordLabels = value
                NotifyPropertyChanged("AvailableRecordLabels")
            End If
        End Set
    End Property

    Public Property AvailableLicenses As List(Of String)
        Get
            Return _AvailableLicenses
        End Get
        Set(value As List(Of String))
            If _AvailableLicenses Is Nothing OrElse Not _AvailableLicenses.Equals(value) Then
                _AvailableLicenses = value
                NotifyPropertyChanged("AvailableLicenses")
            End If
        End Set
    End Property

    Public Property AvailableComposers As List(Of String)
        Get
            Return _AvailableComposers
        End Get
        Set(value As List(Of String))
            If _AvailableComposers Is Nothing OrElse Not _AvailableComposers.Equals(value) Then
                _AvailableComposers = value
                NotifyPropertyChanged("AvailableComposers")
            End If
        End Set
    End Property

    Public Property AvailableLyricists As List(Of String)
        Get
            Return _AvailableLyricists
        End Get
        Set(value As List(Of String))
            If _AvailableLyricists Is Nothing OrElse Not _AvailableLyricists.Equals(value) Then
                _AvailableLyricists = value
                NotifyPropertyChanged("AvailableLyricists")
            End If
        End Set
    End Property

    Public Property AvailablePublishers As List(Of String)
        Get
            Return _AvailablePublishers
        End Get
        Set(value As List(Of String))
            If _AvailablePublishers Is Nothing OrElse Not _AvailablePublishers.Equals(value) Then
                _AvailablePublishers = value
                NotifyPropertyChanged("AvailablePublishers")
            End If
        End Set
    End Property

    Public Property AvailablePromoters As List(Of String)
        Get
            Return _AvailablePromoters
        End Get
        Set(value As List(Of String))
            If _AvailablePromoters Is Nothing OrElse Not _AvailablePromoters.Equals(value) Then
                _AvailablePromoters = value
                NotifyPropertyChanged("AvailablePromoters")
            End If
        End Set
    End Property

    Public Property AvailableAddresss As List(Of String)
        Get
            Return _AvailableAddresss
        End Get
        Set(value As List(Of String))
            If _AvailableAddresss Is Nothing OrElse Not _AvailableAddresss.Equals(value) Then
                _AvailableAddresss = value
                NotifyPropertyChanged("AvailableAddresss")
            End If
        End Set
    End Property

    Public Property AvailablePRSs As List(Of String)
        Get
            Return _AvailablePRSs
        End Get
        Set(value As List(Of String))
            If _AvailablePRSs Is Nothing OrElse Not _AvailablePRSs.Equals(value) Then
                _AvailablePRSs = value
                NotifyPropertyChanged("AvailablePRSs")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom1s As List(Of String)
        Get
            Return _AvailableCopyrightCustom1s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom1s Is Nothing OrElse Not _AvailableCopyrightCustom1s.Equals(value) Then
                _AvailableCopyrightCustom1s = value
                NotifyPropertyChanged("AvailableCopyrightCustom1s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom2s As List(Of String)
        Get
            Return _AvailableCopyrightCustom2s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom2s Is Nothing OrElse Not _AvailableCopyrightCustom2s.Equals(value) Then
                _AvailableCopyrightCustom2s = value
                NotifyPropertyChanged("AvailableCopyrightCustom2s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom3s As List(Of String)
        Get
            Return _AvailableCopyrightCustom3s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom3s Is Nothing OrElse Not _AvailableCopyrightCustom3s.Equals(value) Then
                _AvailableCopyrightCustom3s = value
                NotifyPropertyChanged("AvailableCopyrightCustom3s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom4s As List(Of String)
        Get
            Return _AvailableCopyrightCustom4s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom4s Is Nothing OrElse Not _AvailableCopyrightCustom4s.Equals(value) Then
                _AvailableCopyrightCustom4s = value
                NotifyPropertyChanged("AvailableCopyrightCustom4s")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so _Loops_CollectionChanged follows whichever collection is stored here;
    ''' assigning a new collection through the setter moves the handler to it.
    ''' </summary>
    Private WithEvents _Loops As TrulyObservableCollection(Of MediaLoopTiming)
    Public Property Loops As TrulyObservableCollection(Of MediaLoopTiming)
        Get
            ' Created on first read so AddNewLoop, RemoveLoop and bindings always get a collection
            ' through this property.
            If _Loops Is Nothing Then
                _Loops = New TrulyObservableCollection(Of MediaLoopTiming)
            End If
            Return _Loops
        End Get
        Set(value As TrulyObservableCollection(Of MediaLoopTiming))
            If _Loops Is Nothing OrElse Not _Loops.Equals(value) Then
                _Loops = value
                NotifyPropertyChanged("Loops")
            End If
        End Set
    End Property

    ''' <summary>
    ''' For replaced entries, the marker is found by the loop's position in _MediaItem.Loops rather
    ''' than in this collection, and entries not found there (index -1) are skipped. Every kind of
    ''' change, including the adds and removes done by AddNewLoop and RemoveLoop, marks the edit as
    ''' changed.
    ''' </summary>
    Private Sub _Loops_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Loops.CollectionChanged
        If e.Action = Specialized.NotifyCollectionChangedAction.Replace Then
            For Each l As MediaLoopTiming In e.NewItems
                Dim loopIndex As Integer = _MediaItem.Loops.IndexOf(l)
                If loopIndex >= 0 Then
                    UpdateMarker(1000 + loopIndex)
                End If
            Next
        End If
        IsEdited = True
    End Sub

    Public Property AddLoopCommand As DelegateCommand

    ''' <summary>
    ''' Loops need a known media length, and are blocked while the item is still loading.
    ''' </summary>
    Private Function CanAddLoop() As Boolean
        If _IsLoading Then Return False
        If _MediaItem Is Nothing Then Return False
        Return _MediaItem.HasLength
    End Function

    ''' <summary>
    ''' Uses the current selection, or with no selection a two-second span starting at the playhead.
    ''' Overlap with an existing loop exits without a message; only after that is the single-loop
    ''' limit checked and warned about, so an overlapping request never shows the warning.
    ''' </summary>
    Private Sub AddNewLoop()

        If _MediaItem IsNot Nothing Then
            Dim startTime, endTime As TimeSpan
            startTime = SelectedStartTime
            endTime = SelectedEndTime

            If Not HasMediaSelection Then
                startTime = CurrentPosition
                endTime = CurrentPosition + TimeSpan.FromSeconds(2)
            End If

            ' The query is deferred and runs when Count is read below.
            Dim queryNewLoops = From l In _MediaItem.Loops
                Where l.IsOverlap(startTime, endTime)
                Select l
            If queryNewLoops.Count > 0 Then
                Exit Sub
            End If

            'Limit to only 1 loop
            If _MediaItem.Loops IsNot Nothing AndAlso _MediaItem.Loops.Count >= 1 Then
                MessageBox.Show("You can only have a single Looping section", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If

            Dim newTiming = New MediaLoopTiming(startTime, endTime)
            ' A zero-length selection is stretched to two seconds but not past the media end:
            ' start 10 s with media ending at 11 s gives end 11 s.
            If newTiming.Length = TimeSpan.Zero Then
                newTiming.End = Min(newTiming.Start + TimeSpan.FromSeconds(2), _MediaItem.MediaLength.End)
            End If
            ' Finds a caption not already used by a loop: if caption C is free it is kept,
            ' otherwise "C 2", then "C 3" and so on; iCount is raised before the first suffix, so
            ' numbering starts at 2.
            Dim iCount As Integer = 1
            Dim loopCaption As String = newTiming.Caption
            Do
                Dim lCount = (From l In _MediaItem.Loops Where l.Caption = loopCaption).ToList.Count
                If lCount = 0 Then
                    newTiming.Caption = loopCaption
                    Exit Do
                End If
                iCount += 1
                loopCaption = newTiming.Caption & " " & ToInvariantString(iCount)
            Loop

            ' Added to the item first and then to the window collection; the new loop is last in
            ' _MediaItem.Loops, so its marker id is 1000 plus Count - 1, e.g. 1000 for the first
            ' loop.
            _MediaItem.Loops.Add(newTiming)
            Loops.Add(newTiming)
            _MediaItem.UpdateLoopMarkers()
            UpdateMarker(1000 + _MediaItem.Loops.Count - 1)

            ' The nudge commands' CanExecute depends on the loops present, so bound buttons are
            ' told to re-query.
            NudgeLoopStartLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopStartRightCommand.RaiseCanExecuteChanged()
            NudgeLoopEndLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopEndRightCommand.RaiseCanExecuteChanged()
        End If
    End Sub

    Public Property RemoveLoopCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Removes from both collections and rebuilds all markers, since marker ids come from loop
    ''' indexes and later loops shift down by one.
    ''' </summary>
    Private Sub RemoveLoop(loopItem As MediaLoopTiming)

        If _MediaItem IsNot Nothing AndAlso loopItem IsNot Nothing Then
            _MediaItem.Loops.Remove(loopItem)
            Loops.Remove(loopItem)
            _MediaItem.UpdateLoopMarkers()
            UpdateMarkers()
        End If
    End Sub


    Public Property PlayLoopCommand As DelegateCommand(Of MediaLoopTiming)

    Public Property ZoomLoopCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Selects exactly the loop's range, zooms the view to that selection, then forces the editor
    ''' control to redraw.
    ''' </summary>
    Private Sub ZoomLoop(loopItem As MediaLoopTiming)

        If _MediaItem IsNot Nothing AndAlso loopItem IsNot Nothing Then
            SetSelection(loopItem.Start, loopItem.Length)
            ZoomExecute(SmoothEditZoomModeEnum.Selection)
            _AxEditor.Editor.Refresh()
        End If
    End Sub

    Public Property NudgeLoopStartLeftCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Disabled once the loop start is at or before the media start, as there is nowhere further
    ''' left to go.
    ''' </summary>
    Private Function CanNudgeLoopStartLeft(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        If loopItem.Start <= _MediaItem.MediaLength.Start Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Moves the start 20 ms earlier, or 40 ms with either Shift key held. The result is clamped to
    ''' the media range only when the media has a length, so a start of 0.01 s with media starting
    ''' at 0 ends at 0, not at -0.01 s.
    ''' </summary>
    Private Sub NudgeLoopStartLeft(loopItem As MediaLoopTiming)

        If loopItem IsNot Nothing AndAlso _MediaItem IsNot Nothing Then
            ' The transport state is read before the start moves, so that playback can be
            ' restarted from the new start through PlayLoop.
            Dim wasPlaying As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.Playing
            Dim nudgeValue As Single = -0.02
            If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
                nudgeValue *= 2
            End If
            Dim t As TimeSpan = loopItem.Start.Add(TimeSpan.FromSeconds(CDbl(nudgeValue)))
            If _MediaItem.MediaLength.HasLength Then
                t = ToRange(t, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
            End If

            loopItem.Start = t

            If wasPlaying Then
                PlayLoop(loopItem)
            End If
        End If
    End Sub

    Public Property NudgeLoopStartRightCommand As DelegateCommand(Of MediaLoopTiming)

    ''' <summary>
    ''' Disabled once the loop start is at or after the media end.
    ''' </summary>
    Private Function CanNudgeLoopStartRight(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        If loopItem.Start >= _MediaItem.MediaLength.End Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Mirror of NudgeLoopStartLeft in the other direction: a start of 60.000 s becomes 60.020 s,
    ''' or 60.040 s with Shift, clamped to the media end when the media has a length.
    ''' </summary>
    Private Sub NudgeLoopStartRight(loopItem As MediaLoopTiming)

        If loopItem IsNot Nothing AndAlso _MediaItem IsNot Nothing Then
            Dim wasPlaying As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.Playing
            Dim nudgeValue As Single = 0.02
            If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
                nudgeValue *= 2
            End If
            Dim t As TimeSpan = loopItem.Start.Add(TimeSpan.FromSeconds(CDbl(nudgeValue)))
            If _MediaItem.MediaLength.HasLength Then
                t = ToRange(t, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
            End If

            loopItem.Start = t

            ' Restarts the loop so playback picks up the new start point.
            If wasPlaying Then
                PlayLoop(loopItem)
            End If
        End If
    End Sub

End Class
