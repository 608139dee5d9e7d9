' Presents a split manager's group ranges, 20-group pages and each station's advert breaks to a
' UI. LoadDisplayAsync reads the ranges, selects the first (which builds the group page), creates
' a station view model for each local player inside the station id bounds, then calls
' UpdateBreakDisplayAsync. That method loads every station's breaks in parallel and then refreshes
' every station display. Each station gets HandleCheckBreaksWithParent as its
' CheckBreaksWithParentDelegate, which uses GetAllStationsBreaks to line up break times and advert
' slots across stations. Manager events refresh the ranges or move the start time and re-render,
' and the commands forward play and dump requests to the manager.
Imports System.Collections.ObjectModel
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.AdvertBreaks
Imports GaldeLio.MyriadDatabaseCore6.UI.Splits
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports Prism.Commands

Namespace Splits
Public Class SplitManagerViewModel
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Setters below call this only when the stored value changes, and some also announce a
    ''' dependent property such as EndDateTimeUtc.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private ReadOnly _MyriadDatabase As MyriadDatabaseCore6.MyriadDatabase
    ''' <summary>
    ''' WithEvents attaches the Handles clauses below to whichever manager is assigned, so replacing
    ''' it through the property moves both event handlers to the new instance.
    ''' </summary>
    Private WithEvents _SplitManager As SplitManager
    Public Property SplitManager As SplitManager
        Get
            Return _SplitManager
        End Get
        Set(value As SplitManager)
            ' The null test comes first so Equals is never called on Nothing; while the field is
            ' unset, any assignment notifies, even Nothing.
            If _SplitManager Is Nothing OrElse Not _SplitManager.Equals(value) Then
                _SplitManager = value
                NotifyPropertyChanged(NameOf(SplitManager))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Inclusive station id bounds applied in LoadDisplayAsync; a negative value removes that side
    ''' of the filter, and both default to 0.
    ''' </summary>
    Public Property FirstSplitStationId As Integer
    Public Property LastSplitStationId As Integer

    ''' <summary>
    ''' Keeps the user on the same range number when the manager resends ranges: it remembers the
    ''' selected number (1 if none), replaces the collection, then reselects that number or falls
    ''' back to the first. Example: range 3 selected and the new list holds ranges 1 and 2 gives
    ''' range 1.
    ''' </summary>
    Private Sub _Model_SplitGroupsInformation(sender As ISplitManager, e As SplitGroupInfoEventArgs) Handles _SplitManager.SplitGroupsInformation
        Dim targetRange As Integer = If(_SelectedSplitGroupRange Is Nothing, 1, _SelectedSplitGroupRange.RangeNumber)

        SplitGroupRanges = New ObservableCollection(Of SplitGroupRange)(e.GroupRanges)

        Dim useSplitGroupRange = SplitGroupRanges?.FirstOrDefault(Function(r) r.RangeNumber = targetRange)
        If useSplitGroupRange IsNot Nothing Then
            ' Going through the property means a different range instance rebuilds the 20-group
            ' page via UpdateSplitGroupDisplay.
            SelectedSplitGroupRange = useSplitGroupRange
        Else
            SelectedSplitGroupRange = (SplitGroupRanges?.FirstOrDefault())
        End If

    End Sub

#Region "Utility classes"
    ''' <summary>
    ''' Per reference time, the largest advert count and the longest duration seen across all
    ''' stations, as filled in by GetAllStationsBreaks.
    ''' </summary>
    Public Class AdBreakSummary
        Public ItemCount As Integer
        Public MaxDuration As TimeSpan
    End Class
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves the database and manager as Nothing, so LoadDisplayAsync does nothing on this
    ''' instance.
    ''' </summary>
    Public Sub New()

        ' only used in designer'
    End Sub

    ''' <summary>
    ''' Assigning through the property raises PropertyChanged and, through WithEvents, subscribes to
    ''' the manager's events.
    ''' </summary>
    Public Sub New(database As MyriadDatabase, manager As SplitManager)
        MyBase.New
        _MyriadDatabase = database
        SplitManager = manager

    End Sub

#End Region

#Region "Split Render Settings"

    Private _StartDateTimeUtc As Date
    Public Property StartDateTimeUtc As Date
        Get
            Return _StartDateTimeUtc
        End Get
        Set(value As Date)
            If Not _StartDateTimeUtc.Equals(value) Then
                _StartDateTimeUtc = value
                NotifyPropertyChanged(NameOf(StartDateTimeUtc))
                ' EndDateTimeUtc is derived from the start, so bound end times are told to refresh
                ' as well.
                NotifyPropertyChanged(NameOf(EndDateTimeUtc))
            End If
        End Set
    End Property

    Private _NumberHours As Integer = 2
    Public Property NumberHours As Integer
        Get
            Return _NumberHours
        End Get
        Set(value As Integer)
            If Not _NumberHours.Equals(value) Then
                ' Values below 1 are stored as 1; the comparison uses the raw value, so setting 0
                ' twice notifies twice. Stations copy this only when LoadDisplayAsync creates
                ' them.
                _NumberHours = Max(value, 1)
                NotifyPropertyChanged(NameOf(NumberHours))
                NotifyPropertyChanged(NameOf(EndDateTimeUtc))
            End If
        End Set
    End Property

    Public ReadOnly Property EndDateTimeUtc As Date
        Get
            ' Covers NumberHours + 1 whole hours, ending one second early: start 10:00 with 2
            ' hours gives 12:59:59, so hours 10, 11 and 12 are included.
            Return _StartDateTimeUtc.AddHours(_NumberHours + 1).AddSeconds(-1)
        End Get
    End Property

#End Region


#Region "Rendering functions"

    ''' <summary>
    ''' Changes the passed list in place: adds a zero-length placeholder marked IsMissingFromLog for
    ''' every break time some station has but this one lacks, flags breaks whose duration is not
    ''' within 0.5 of the longest (per IsTimeNear), pads adverts with Nothing up to the highest
    ''' count, then returns a new list ordered by reference time.
    ''' </summary>
    Private Function HandleCheckBreaksWithParent(sender As SplitStationViewModel, breaks As List(Of AdvertBreakViewModel)) As List(Of AdvertBreakViewModel)
        '
        ' Harmonize station display breaks, adding missing breaks to station with adjustments from ALL split stations
        ' Record timing discrepancies.
        '
        Const THIS_METHOD As String = NameOf(HandleCheckBreaksWithParent)
        EnterMethod(Of SplitStationViewModel)(sender, sender?.StationInfo?.Model.StationId, THIS_METHOD, Me)

        ' Nothing in gives Nothing out; with no stations the list comes back unchanged and
        ' unsorted.
        If breaks Is Nothing Then
            ExitMethod(Of SplitStationViewModel)(sender, "No breaks supplied", THIS_METHOD)
            Return Nothing
        End If
        If SplitStations.Count = 0 Then
            ExitMethod(Of SplitStationViewModel)(sender, "No split stations", THIS_METHOD)
            Return breaks
        End If

        Dim allBreaks = GetAllStationsBreaks()
        For Each brk In allBreaks
            If Not breaks.Any(Function(b) b.AdvertBreak.ReferenceDateTimeUtc.Equals(brk.Key)) Then
                ' Placeholders use the calling station's colours, so sender must not be Nothing
                ' once any break needs adding.
                breaks.Add(New AdvertBreakViewModel(New GaldeLio.MyriadDatabaseCore6.AdvertBreaks.AdvertBreak(brk.Key, New TimeSpan), sender.SplitAdvertBackColor, sender.SplitAdvertTextColor) With {.IsMissingFromLog = True})
            End If
        Next

        '
        ' Adjust break durations, for those that are out of sync
        ' Pad out the station breaks (to ensure that all other stations show adequate number of places for everyone)
        For Each brk In breaks
            ' Every break in the list must have a key in allBreaks, otherwise Item throws
            ' KeyNotFoundException; the loop above only covers the opposite direction.
            Dim maxInfo = allBreaks.Item(brk.AdvertBreak.ReferenceDateTimeUtc)
            brk.HasDurationDiscrepancy = Not IsTimeNear(brk.BreakDuration, maxInfo.MaxDuration, 0.5)
            ' Example: 2 adverts here and 4 at most elsewhere runs j = 3 to 4, adding two empty
            ' entries so all stations show 4 slots; if this break already has the most, the loop
            ' does not run.
            For j = brk.AdvertBreak.Adverts.Count + 1 To maxInfo.ItemCount
                brk.AdvertBreak.AddAdvertToBreak(Nothing)
            Next
        Next

        ExitMethod(Of SplitStationViewModel)(sender, sender?.StationInfo?.Model.StationId, THIS_METHOD)
        Return (From b In breaks Order By b.AdvertBreak.ReferenceDateTimeUtc).ToList
    End Function

    ''' <summary>
    ''' Merges every station's current breaks by reference time, sorted ascending; stations or break
    ''' lists that are Nothing are skipped. Count and duration maxima are kept separately and can
    ''' come from different stations: A with 3 adverts at 90s and B with 5 at 60s give 5 and 90s.
    ''' </summary>
    Public Function GetAllStationsBreaks() As SortedDictionary(Of Date, AdBreakSummary)
        Dim allBreaks As New SortedDictionary(Of Date, AdBreakSummary)
        For Each station In SplitStations
            Dim sbrks = station?.GetCurrentBreaks()
            If sbrks IsNot Nothing Then
                For Each brk In sbrks
                    Dim refd = brk.AdvertBreak.ReferenceDateTimeUtc
                    Dim cnt = brk.AdvertBreak.Adverts.Count
                    Dim dur = brk.AdvertBreak.GetBreakDuration
                    If Not allBreaks.ContainsKey(refd) Then
                        allBreaks.Add(refd, New AdBreakSummary With {.ItemCount = cnt, .MaxDuration = dur})
                    Else
                        If cnt > allBreaks.Item(refd).ItemCount Then allBreaks.Item(refd).ItemCount = cnt
                        If dur > allBreaks.Item(refd).MaxDuration Then allBreaks.Item(refd).MaxDuration = dur
                    End If
                Next
            End If
        Next
        Return allBreaks
    End Function
#End Region

#Region "Split Group Ranges"
    Private _SplitGroupRanges As ObservableCollection(Of SplitGroupRange)
    Public Property SplitGroupRanges As ObservableCollection(Of SplitGroupRange)
        Get
            Return _SplitGroupRanges
        End Get
        Set(value As ObservableCollection(Of SplitGroupRange))
            If _SplitGroupRanges Is Nothing OrElse Not _SplitGroupRanges.Equals(value) Then
                _SplitGroupRanges = value
                NotifyPropertyChanged(NameOf(SplitGroupRanges))
            End If
        End Set
    End Property

    Private _SelectedSplitGroupRange As SplitGroupRange
    Public Property SelectedSplitGroupRange As SplitGroupRange
        Get
            Return _SelectedSplitGroupRange
        End Get
        Set(value As SplitGroupRange)
            ' Setting Nothing clears the selection without rebuilding the page, so SplitGroups
            ' keeps the previous range's groups.
            If _SelectedSplitGroupRange Is Nothing OrElse Not _SelectedSplitGroupRange.Equals(value) Then
                _SelectedSplitGroupRange = value
                If _SelectedSplitGroupRange IsNot Nothing Then UpdateSplitGroupDisplay()
                NotifyPropertyChanged(NameOf(SelectedSplitGroupRange))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Range n covers group ids (n - 1) * 20 + 1 to n * 20, so range 2 gives 21 to 40. A missing
    ''' group, or one whose effective length is zero or less, becomes an empty SplitGroup with that
    ''' id, so the page always has 20 slots.
    ''' </summary>
    Private Sub UpdateSplitGroupDisplay()
        If _SelectedSplitGroupRange IsNot Nothing Then
            Dim groups = New List(Of SplitGroupViewModel)


            Dim offset As Integer = (_SelectedSplitGroupRange.RangeNumber - 1) * 20
            ' Needs _SplitManager to be set; the list is fetched once and searched for each of the
            ' 20 ids.
            Dim groupList = _SplitManager.GetSplitGroupsInformation()
            For j = 1 To 20
                Dim group As SplitGroupViewModel = Nothing
                Dim groupID = offset + j
                Dim lookupGroup = groupList.Where(Function(g) g.GroupId = groupID).FirstOrDefault
                If lookupGroup IsNot Nothing AndAlso lookupGroup.EffectiveLength > TimeSpan.Zero Then
                    group = New SplitGroupViewModel(lookupGroup)
                Else
                    group = New SplitGroupViewModel(New SplitGroup(offset + j))
                End If
                groups.Add(group)
            Next
            SplitGroups = groups
        End If
    End Sub

#End Region

#Region "Split Groups"
    Private _SplitGroups As List(Of SplitGroupViewModel)

    Public Property SplitGroups As List(Of SplitGroupViewModel)
        Get
            Return _SplitGroups
        End Get
        Set(value As List(Of SplitGroupViewModel))
            If _SplitGroups Is Nothing OrElse Not _SplitGroups.Equals(value) Then
                ' The old list is emptied in place before the swap, so any holder of the old
                ' reference sees it empty; assigning the same instance does nothing.
                If _SplitGroups IsNot Nothing Then
                    _SplitGroups.Clear()
                End If
                _SplitGroups = value
                NotifyPropertyChanged(NameOf(SplitGroups))
                PlaySplitGroupCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

#End Region


#Region "PlaySplitGroup"
    ''' <summary>
    ''' Created by a property initializer, so it exists before any constructor body runs and
    ''' SplitGroups can raise CanExecuteChanged on it.
    ''' </summary>
    Public ReadOnly Property PlaySplitGroupCommand As New DelegateCommand(Of SplitGroupViewModel)(AddressOf PlaySplitGroupAsync, AddressOf CanPlaySplitGroup)

    Private Function CanPlaySplitGroup(item As SplitGroupViewModel) As Boolean
        Return True
    End Function

    Private Async Sub PlaySplitGroupAsync(item As SplitGroupViewModel)
        ' Builds a play request for the chosen group's id, stamped with the current UTC time; item
        ' must not be Nothing because its Model is read.
        Dim splitGroupInformation = New SplitGroupActionEventArgs(-1, SplitActionEventArgsBase.ActionTypeEnum.PlayRequest, item.Model.GroupId, 0, Date.UtcNow)
        Await SplitManager.PlaySplitGroupAsync(splitGroupInformation)
    End Sub
#End Region


#Region "DumpSplitGroup"
    ''' <summary>
    ''' Always enabled; the view model only forwards the request to the manager.
    ''' </summary>
    Public ReadOnly Property DumpAllSplitGroupsCommand As New DelegateCommand(AddressOf DumpAllSplitGroups, AddressOf CanDumpAllSplitGroups)
    Private Function CanDumpAllSplitGroups() As Boolean
        Return True
    End Function
    Private Async Sub DumpAllSplitGroups()
        Await SplitManager.DumpAllSplitGroupsAsync()
    End Sub

#End Region

#Region "Split Players"

    ''' <summary>
    ''' A single read-only collection that LoadDisplayAsync clears and refills, so bindings keep the
    ''' same instance.
    ''' </summary>
    Public ReadOnly Property SplitStations As New ObservableCollection(Of SplitStationViewModel)

#End Region


#Region "Dump all breaks"
    Public ReadOnly Property DumpAllSplitBreaksCommand As New DelegateCommand(AddressOf DumpAllSplitBreaks, AddressOf CanDumpAllSplitBreaks)

    Private Function CanDumpAllSplitBreaks() As Boolean
        Return True
    End Function
    Private Async Sub DumpAllSplitBreaks()
        Await SplitManager.DumpAllSplitBreaksAsync()
    End Sub

#End Region

#Region "Break Notification from Server"

    ''' <summary>
    ''' For data-update, play and information notifications, it recomputes the merged breaks and
    ''' moves the start to the first break after the notified one before reloading. If there is
    ''' none, FirstOrDefault yields Date.MinValue and the display is left as it is. Start/stop jumps
    ''' straight to the notified time. Other notification types are ignored.
    ''' </summary>
    Private Async Sub _SplitManager_SplitBreakNotification(sender As ISplitManager, e As SplitBreakNotificationEventArgs) Handles _SplitManager.SplitBreakNotification
        '
        ' First: Gather as many breaks as we possibly can
        '        Quietly adapt the change.
        '
        Select Case e.NotificationType
            Case ISplitManager.NotificationTypeEnum.SplitBreakDataUpdate,
                 ISplitManager.NotificationTypeEnum.SplitBreakPlay,
                 ISplitManager.NotificationTypeEnum.SplitBreakInforamtion

                '
                ' Delay a split second to ensure that split updates are processed
                '
                Await Task.Yield()
                Dim lookups = GetAllStationsBreaks()
                If lookups IsNot Nothing Then
                    ' Example: breaks at 10:00, 10:30 and 11:00 with a notification for 10:30 move
                    ' the start to 11:00; the comparison is strict, so the notified break itself
                    ' is never chosen.
                    Dim newStart = (From s In lookups Where s.Key > e.BreakDateUtc Select s.Key).FirstOrDefault

                    If newStart > Date.MinValue Then
                        StartDateTimeUtc = newStart
                        Await UpdateBreakDisplayAsync()
                    End If

                End If

            Case ISplitManager.NotificationTypeEnum.SplitPlayerStartStop

                StartDateTimeUtc = e.BreakDateUtc
                '
                ' Delay a split second to ensure that split updates are processed
                '
                Await Task.Yield()
                Await UpdateBreakDisplayAsync()

        End Select

    End Sub

#End Region

#Region "Render "
    ''' <summary>
    ''' Populates and renders
    ''' 1. Split Group ranges
    ''' 2. Split Groups
    ''' 3. Split Breaks
    ''' </summary>
    Public Async Function LoadDisplayAsync() As Task

        ' Without a manager, nothing is loaded and the existing stations stay as they are.
        If _SplitManager IsNot Nothing Then
            With _SplitManager
                Dim groupRanges = .GetSplitGroupRanges
                ' A Nothing range list becomes empty, so the FirstOrDefault below selects Nothing
                ' and no group page is built.
                If groupRanges Is Nothing Then groupRanges = New List(Of SplitGroupRange)
                SplitGroupRanges = New ObservableCollection(Of SplitGroupRange)(groupRanges)

                SelectedSplitGroupRange = SplitGroupRanges.FirstOrDefault

                Dim stationList = New List(Of SplitStationViewModel)

                For Each player In _SplitManager.SplitPlayers
                    Dim local As LocalSplitPlayer = TryCast(player, LocalSplitPlayer)
                    If local IsNot Nothing Then
                        ' A negative bound disables that side of the filter: First = 3 and Last =
                        ' -1 keep station ids 3 and above. Players that are not LocalSplitPlayer
                        ' are never shown.
                        If (FirstSplitStationId < 0 Or local.StationId >= FirstSplitStationId) AndAlso
                           (LastSplitStationId < 0 Or local.StationId <= LastSplitStationId) Then
                            ' Each station gets the cross-station merge callback and the current
                            ' hour count at creation.
                            Dim station As New SplitStationViewModel(local.MyriadDatabase, local.StationId, player) With {.CheckBreaksWithParentDelegate = AddressOf HandleCheckBreaksWithParent, .NumberHours = NumberHours}
                            stationList.Add(station)
                        End If
                    End If
                Next
                SplitStations.Clear()
                If stationList.Count > 0 Then
                    SplitStations.AddRange(stationList)
                End If
                Await UpdateBreakDisplayAsync()

            End With
        End If
    End Function


    ''' <summary>
    ''' Runs in two phases. All stations first read their breaks in parallel, and every read is
    ''' awaited before any display update, so the merge callback sees each station's loaded breaks.
    ''' Then every display is refreshed in parallel.
    ''' </summary>
    Public Async Function UpdateBreakDisplayAsync() As Task


        Dim tasks As New List(Of Task)
        For Each item In SplitStations
            Dim targItem = item
            Dim loader = Task.Run(
                    Function()
                        ' The start time is read when the task runs, so a change made while
                        ' loading is in progress can reach some stations and not others.
                        targItem.StartDateTimeUtc = StartDateTimeUtc
                        Return targItem.ReadBreaksAsync(True, False)
                    End Function
                )
            tasks.Add(loader)
        Next
        Await Task.WhenAll(tasks)


        ' The same list is reused for the second phase once the load tasks have all finished.
        tasks.Clear()

        '
        ' After all loaded, synchronise the display 
        '
        For Each item In SplitStations
            Dim targItem = item
            Dim t = Task.Run(
                Sub()
                    '
                    ' Update display
                    '
                    targItem.UpdateDisplay()
                End Sub
                )
            tasks.Add(t)
        Next
        Await Task.WhenAll(tasks)
    End Function

#End Region

End Class

End Namespace
