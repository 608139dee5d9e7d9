' Shows a grid of NumberRows × NumberColumns quick-play slots, each bound to a media item ID, and
' plays a slot's item when it is clicked. Two ID lists drive it: the layout defaults, from SetXml
' or DefaultMediaItemIds, and the current IDs actually shown, which come from user preferences
' when alteration is allowed and from drag-and-drop edits. UpdateAssignmentsAsync resizes the slot
' collection, batch-reads every distinct positive ID from the database and fills each slot. It
' then registers a SQL change notification on those rows, so that database edits reload the grid
' after a debounce. SetXml should run before TilePreferences is assigned, because the preferences
' setter seeds empty preference lists from the defaults.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.HardCoreClient6.GeneralClientShared
Partial Public Class QuickPlayView
    Implements IViewTile
    Implements IViewTilePreferences
    Implements IViewTileStation
    Implements IViewTileDatabase
    Implements IViewTileEngine
    Implements INotifyPropertyChanged
    Implements IDropTarget

    Public Event PropertyChanged(ByVal obj As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the named property; the setters below call it only when the
    ''' stored value actually changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property TileTitle As String = My.Resources.PlayoutStringResources.QuickPlayText Implements IViewTile.TileTitle

    Public ReadOnly Property HasRibbon As Boolean = False Implements IViewTile.HasRibbon

    Public Property IsRibbonMinimised As Boolean = False Implements IViewTile.IsRibbonMinimised

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Set(value As MyriadUser)
            ' While no user is stored, any assignment is taken and notified, even one of Nothing.
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
        Get
            Return _CurrentUser
        End Get
    End Property

    ''' <summary>
    ''' Replaces the whole preference list with the current slot IDs, so the user's drag-and-drop
    ''' layout is kept with their preferences.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
        If _TilePreferences Is Nothing = False Then
            With _TilePreferences
                .Assignments.Clear()
                .Assignments.AddRange(_CurrentAssignmentIds)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Created with this view as its owner; PlayItemAsync and CueItemInternalAsync record their
    ''' events through it.
    ''' </summary>
    Private _MetricsWatcher As ViewWatcher = New ViewWatcher(Me)
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    ''' <summary>
    ''' Starting only loads and displays the assignments; RestartTile repeats the same load and
    ''' StopTile has nothing to release.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        UpdateAssignmentsAsync()
    End Sub
    Public Sub RestartTile() Implements IViewTile.RestartTile
        Call StartTile()
    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
    End Sub

    ''' <summary>
    ''' With no XML, falls back to a 5×1 grid with IDs 1 to 5. Otherwise it reads the layout
    ''' settings and builds a zero-filled default list of rows × columns, then lets each 1-based
    ''' &lt;assignment index&gt; with a positive ID overwrite its slot.
    ''' </summary>
    Public Function SetXml(x As XElement, ByVal layoutBasePath As String) As Boolean Implements IViewTile.SetXml

        If x Is Nothing Then
            NumberColumns = 5
            NumberRows = 1
            UserCanAlterAssignments = True
            _DefaultAssignmentIds.Clear()
            _DefaultAssignmentIds.AddRange({1, 2, 3, 4, 5})
        Else

            ' Rows and columns must be read before the loop below, because GetNumberAssignments
            ' sizes the default list from them.
            NumberColumns = ReadXmlValue(x, "numberColumns", 5)
            NumberRows = ReadXmlValue(x, "numberRows", 1)
            UserCanAlterAssignments = ReadXmlValue(x, "userCanAlterAssignments", True)
            ShowImages = ReadXmlValue(x, "showImages", True)
            ShowItemTypeColors = ReadXmlValue(x, "showItemTypeColors", True)

            ' assignments
            _DefaultAssignmentIds.Clear()
            ' Example: 2 rows × 3 columns gives [0,0,0,0,0,0]; <assignment
            ' index="4">17</assignment> makes it [0,0,0,17,0,0], while index 7 is out of range and
            ' ignored.
            For n = 1 To GetNumberAssignments()
                _DefaultAssignmentIds.Add(0)
            Next

            ' The descendant axis finds defaultAssignments at any depth below x, not only as a
            ' direct child.
            Dim assingmentsXml = x...<defaultAssignments>.<assignment>
            If assingmentsXml Is Nothing = False Then
                For Each a In assingmentsXml
                    Try
                        ' A missing or non-numeric index makes CInt throw; the catch skips just
                        ' that entry. Val turns a non-numeric value into 0, which leaves the slot
                        ' at 0.
                        Dim index = CInt(a.@index)
                        If ModGeneral.IsInRange(index, 1, _DefaultAssignmentIds.Count) Then
                            Dim mediaId As Integer = CInt(Val(a.Value))
                            If mediaId > 0 Then _DefaultAssignmentIds(index - 1) = mediaId
                        End If
                    Catch ex As Exception
                        ' do nothing - this is just a bad xml
                    End Try
                Next
                ' Replaces the current IDs with the defaults, discarding any drag-and-drop edits
                ' held in this list.
                _CurrentAssignmentIds.Clear()
                _CurrentAssignmentIds.AddRange(_DefaultAssignmentIds)
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Writes the same element names SetXml reads, using 1-based indexes and invariant-culture
    ''' numbers so the values round-trip. Only the defaults are saved; the current IDs belong to
    ''' preferences.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml

        Dim eAss As New XElement("defaultAssignments")
        For n = 1 To _DefaultAssignmentIds.Count
            eAss.Add(<assignment index=<%= ModGeneral.ToInvariantString(n) %>><%= ModGeneral.ToInvariantString(_DefaultAssignmentIds(n - 1)) %></assignment>)
        Next

        Dim x = <quickPlayViewSettings/>
        x.Add(ToXElement(_NumberColumns, "numberColumns"))
        x.Add(ToXElement(_NumberRows, "numberRows"))
        x.Add(ToXElement(_UserCanAlterAssignments, "userCanAlterAssignments"))
        x.Add(ToXElement(_ShowImages, "showImages"))
        x.Add(ToXElement(_ShowItemTypeColors, "showItemTypeColors"))
        x.Add(eAss)

        Return x
    End Function

#Region " Preferences "

    ''' <summary>
    ''' Starts as an empty instance, so the ID lists have somewhere to go before a host supplies
    ''' preferences.
    ''' </summary>
    Private _TilePreferences As New QuickPlayTilePreferences
    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Set(Value As PreferencesBase)
            If _TilePreferences Is Nothing OrElse _TilePreferences.Equals(Value) = False Then

                ' DirectCast throws InvalidCastException if a different PreferencesBase subtype is
                ' passed.
                _TilePreferences = DirectCast(Value, QuickPlayTilePreferences)

                If _TilePreferences Is Nothing = False Then
                    With _TilePreferences
                        ' Empty preferences are seeded from the layout defaults. Current IDs are
                        ' taken from preferences only when users may alter assignments; otherwise
                        ' the layout defaults stay in force.
                        If .Assignments.Count = 0 Then .Assignments.AddRange(_DefaultAssignmentIds)
                        If UserCanAlterAssignments Then
                            _CurrentAssignmentIds.Clear()
                            _CurrentAssignmentIds.AddRange(.Assignments)
                        End If
                    End With
                End If

                NotifyPropertyChanged("TilePreferences")
                ' QuickPlayTilePreferences exposes the same field with a typed getter, so bindings
                ' on it are notified as well.
                NotifyPropertyChanged("QuickPlayTilePreferences")

                UpdateAssignmentsAsync()

            End If
        End Set
        Get
            Return _TilePreferences
        End Get
    End Property


    Public ReadOnly Property QuickPlayTilePreferences As QuickPlayTilePreferences
        Get
            Return _TilePreferences
        End Get
    End Property

    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        ' Goes through the setter with an empty list, so the preferences are reseeded from the
        ' defaults and the grid is reloaded.
        TilePreferences = New QuickPlayTilePreferences
    End Sub

#End Region

#Region " Database "

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Set(value As MyriadDatabase)
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Equals(value) = False Then
                _MyriadDatabase = value
                If _MyriadDatabase Is Nothing = False Then
                    ' A new notification object replaces the old one; WithEvents moves the
                    ' NotificationTriggered handler to it. It does not watch anything until
                    ' SetupDatabaseNotification registers a query.
                    _DatabaseNotification = New SqlNotification("QuickPlay", _MyriadDatabase.GetDatabaseConnectionString(), 300, False)
                Else
                    _DatabaseNotification = Nothing
                End If
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
        Get
            Return _MyriadDatabase
        End Get
    End Property

#End Region

#Region " Callback "

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

#End Region

#Region "Station code"

    Private _LockToStationId As Integer = -1
    ''' <summary>
    ''' A value of 0 or more locks the tile to that station and pushes it into StationId; -1 means
    ''' unlocked.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Set(Value As Integer)
            If _LockToStationId.Equals(Value) = False Then
                _LockToStationId = Value
                If _LockToStationId >= 0 Then StationId = _LockToStationId
                NotifyPropertyChanged("LockToStationId")
            End If
        End Set
        Get
            Return _LockToStationId
        End Get
    End Property

    Private _StationId As Integer = -1
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Set(Value As Integer)
            ' The lock overrides a set only while a database is present, but the getter returns a
            ' lock of 0 or more regardless. For example, with the lock at 3 and _StationId at -1,
            ' StationId reads 3.
            If MyriadDatabase Is Nothing = False AndAlso _LockToStationId >= 0 Then Value = _LockToStationId
            If _StationId.Equals(Value) = False Then
                _StationId = Value
                NotifyPropertyChanged("StationId")
            End If
        End Set
        Get
            Return If(_LockToStationId < 0, _StationId, _LockToStationId)
        End Get
    End Property

    Private _AttributesStationId As Integer
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Set(Value As Integer)
            If _AttributesStationId.Equals(Value) = False Then
                _AttributesStationId = Value
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
        Get
            Return _AttributesStationId
        End Get
    End Property

    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList

#End Region

#Region "Properties for Layout Settings"

    Private _UserCanAlterAssignments As Boolean = True
    <ViewTileLayoutSetting>
    Public Property UserCanAlterAssignments As Boolean
        Set(value As Boolean)
            If _UserCanAlterAssignments.Equals(value) = False Then
                _UserCanAlterAssignments = value
                NotifyPropertyChanged("UserCanAlterAssignments")
            End If
        End Set
        Get
            Return _UserCanAlterAssignments
        End Get
    End Property

    Private _NumberRows As Integer = 1
    <ViewTileLayoutSetting>
    Public Property NumberRows As Integer
        Set(value As Integer)
            ' Negative counts are clamped to 0, which yields no slots at all.
            value = ModGeneral.Max(value, 0)
            If _NumberRows.Equals(value) = False Then
                _NumberRows = value
                NotifyPropertyChanged("NumberRows")
            End If
        End Set
        Get
            Return _NumberRows
        End Get
    End Property

    Private _NumberColumns As Integer = 5
    <ViewTileLayoutSetting>
    Public Property NumberColumns As Integer
        Set(value As Integer)
            value = ModGeneral.Max(value, 0)
            If _NumberColumns.Equals(value) = False Then
                _NumberColumns = value
                NotifyPropertyChanged("NumberColumns")
            End If
        End Set
        Get
            Return _NumberColumns
        End Get
    End Property

    Private Function GetNumberAssignments() As Integer
        ' Total slot count, for example 2 rows × 4 columns = 8; both ID lists and the slot
        ' collection are indexed against it.
        Return _NumberRows * _NumberColumns
    End Function

    Private _ShowItemTypeColors As Boolean = True
    <ViewTileLayoutSetting>
    Public Property ShowItemTypeColors As Boolean
        Set(value As Boolean)
            If _ShowItemTypeColors.Equals(value) = False Then
                _ShowItemTypeColors = value
                NotifyPropertyChanged("ShowItemTypeColors")
            End If
        End Set
        Get
            Return _ShowItemTypeColors
        End Get
    End Property

    Private _ShowImages As Boolean = True
    <ViewTileLayoutSetting>
    Public Property ShowImages As Boolean
        Set(value As Boolean)
            If _ShowImages <> value Then
                _ShowImages = value
                NotifyPropertyChanged("ShowImages")
            End If
        End Set
        Get
            Return _ShowImages
        End Get
    End Property

    ''' <summary>
    ''' Both lists start as [1..5]. Entry n-1 holds the media ID for slot n, and 0 means the slot is
    ''' empty. Defaults come from the layout; current IDs are what the grid shows.
    ''' </summary>
    Private ReadOnly _DefaultAssignmentIds As New List(Of Integer)({1, 2, 3, 4, 5})
    Private ReadOnly _CurrentAssignmentIds As New List(Of Integer)({1, 2, 3, 4, 5})

    <ViewTileLayoutSetting>
    <Display(Name:="Default Media Item IDs",
             Description:="A comma separated list of the Media items to show by default.")>
    Public Property DefaultMediaItemIds As String
        Set(value As String)
            ' Example: "12, 40,x" becomes [12,40,0] because Val reads leading digits and returns 0
            ' for text. The list is not resized to the grid, so extra IDs are never shown and
            ' missing ones leave slots empty. If value is Nothing, Split throws after Clear,
            ' leaving the defaults empty and the current IDs unchanged.
            Try
                _DefaultAssignmentIds.Clear()
                Dim a = value.Split(","c)
                For Each aa In a
                    _DefaultAssignmentIds.Add(CInt(Val(aa)))
                Next
                NotifyPropertyChanged("DefaultMediaItemIds")
                _CurrentAssignmentIds.Clear()
                _CurrentAssignmentIds.AddRange(_DefaultAssignmentIds)
                UpdateAssignmentsAsync()
            Catch ex As Exception
                ' do nothing
            End Try
        End Set
        Get
            ' Joined with bare commas, so "12, 40" reads back as "12,40".
            Return String.Join(",", _DefaultAssignmentIds)
        End Get
    End Property

#End Region

#Region "Assignments "

    Private ReadOnly _Assignments As New ObservableCollection(Of FavouriteItemViewModel)
    Public ReadOnly Property Assignments As ObservableCollection(Of FavouriteItemViewModel)
        Get
            Return _Assignments
        End Get
    End Property

    ''' <summary>
    ''' Grows or shrinks the collection to the slot count while keeping existing view models. New
    ''' ones are numbered from Count+1, so FavouriteIndex always equals position + 1. For example, 5
    ''' slots on a 2×4 grid gain slots 6, 7 and 8; shrinking removes from the end.
    ''' </summary>
    Private Sub CreateAssignments()
        Dim l = _Assignments
        If l Is Nothing Then l = New ObservableCollection(Of FavouriteItemViewModel)
        For n = l.Count + 1 To GetNumberAssignments()
            l.Add(New FavouriteItemViewModel(n, DbCoreShared.FavouritesTypeEnum.QuickPlay) With {.AttachToMediaItemEvents = False})
        Next
        Do While l.Count > GetNumberAssignments()
            l.RemoveAt(l.Count - 1)
        Loop
    End Sub

#End Region

#Region "IDropTarget"

    Public Sub DragOver(ByVal dropInfo As GongSolutions.Wpf.DragDrop.IDropInfo) Implements GongSolutions.Wpf.DragDrop.IDropTarget.DragOver
        ' Refuses drops when assignments are locked. Missing data or a target that is not a slot
        ' is left unhandled. Copy is offered only if the dragged data resolves to a media item.
        If UserCanAlterAssignments = False Then
            dropInfo.Effects = DragDropEffects.None
            Exit Sub
        ElseIf dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Exit Sub
        ElseIf TypeOf dropInfo.TargetItem Is FavouriteItemViewModel = False Then
            dropInfo.NotHandled = True
            Exit Sub
        End If

        Dim item = DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data)
        If item Is Nothing Then
            dropInfo.Effects = DragDropEffects.None
            Exit Sub
        End If

        dropInfo.Effects = DragDropEffects.Copy

    End Sub

    Public Sub Drop(ByVal dropInfo As GongSolutions.Wpf.DragDrop.IDropInfo) Implements GongSolutions.Wpf.DragDrop.IDropTarget.Drop
        If UserCanAlterAssignments = False Then
            dropInfo.Effects = DragDropEffects.None
            Exit Sub
        ElseIf dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Exit Sub
        End If

        ' The target slot's FavouriteIndex selects which entry in the ID lists is overwritten.
        Dim item = TryCast(dropInfo.TargetItem, FavouriteItemViewModel)
        If item Is Nothing Then
            dropInfo.NotHandled = True
            Exit Sub
        End If

        Dim media = DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data)
        If media Is Nothing Then
            dropInfo.Effects = DragDropEffects.None
            Exit Sub
        End If

        Dim mediaId = media.MediaId
        ' A media item with a negative total length is not assigned; the slot is emptied and its
        ' ID stored as 0.
        If media.TotalLength < TimeSpan.Zero Then
            media = Nothing
            mediaId = 0
        End If

        dropInfo.Effects = DragDropEffects.Copy

        ' A deep copy keeps the slot from sharing the dragged instance with its source list.
        item.MediaItem = media?.DeepCopy

        ' Both the current list and the preferences are updated at the same index, so the edit
        ' shows now and survives logout. Each write is skipped if the index is beyond that list's
        ' length.
        If ModGeneral.IsInRange(item.FavouriteIndex, 1, _CurrentAssignmentIds.Count) Then _CurrentAssignmentIds(item.FavouriteIndex - 1) = mediaId
        If _TilePreferences Is Nothing = False AndAlso ModGeneral.IsInRange(item.FavouriteIndex, 1, _TilePreferences.Assignments.Count) Then _TilePreferences.Assignments(item.FavouriteIndex - 1) = mediaId

        DbCoreShared.SetMediaItemViewModelFromDatabase(item, _MyriadDatabase, StationId, -1)

        ' Re-registers the change notification so that the newly dropped ID is watched too.
        SetupDatabaseNotification()

    End Sub

#End Region

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF formats bindings with en-US unless Language is set, so this applies the thread's
        ' culture to numbers and times in the tile.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub View_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Try
            ' ensures that keyboard shortcuts work
            Me.Focus()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ItemClick(sender As Object, e As RoutedEventArgs)
        ' A click is routed into the mouse-up path using the enclosing FavouriteItemView; passing
        ' Nothing for the event args is harmless because ItemMouseUp never reads them.
        ItemMouseUp(HelperWpf.FindParent(Of FavouriteItemView)(e.OriginalSource), Nothing)
    End Sub

    '' stuff to handle the play list 
    Private Sub ItemMouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Async Sub ItemMouseUp(sender As Object, e As MouseButtonEventArgs)
        Dim x = TryCast(sender, FavouriteItemView)
        If x Is Nothing Then Exit Sub

        ' The player returned by PlayItemAsync is discarded here; the slot's view model keeps it
        ' through MediaPlayer.
        Await PlayItemAsync(x.ViewModel, False)

    End Sub

    Private Sub SetupDatabaseNotification()
        If _DatabaseNotification Is Nothing = False Then
            With _DatabaseNotification
                ' Example: current IDs [7,0,9,7] give s = [7,9] and the query WHERE (
                ' MediaId=@MediaItem1 OR  MediaId=@MediaItem2), with 7 and 9 passed as parameters
                ' rather than text.
                Dim s = (From id In _CurrentAssignmentIds.Distinct Where id > 0).ToList
                ' With no positive IDs nothing is re-registered, so any earlier query stays in
                ' place.
                If s.Count > 0 Then
                    Dim p As New List(Of SqlNotification.NotificationParameter)
                    Dim q As String = "SELECT [Media].[LastModifiedDateUtc] FROM dbo.Media WHERE ("
                    For n = 1 To s.Count
                        If n > 1 Then q &= " OR "
                        Dim r = $"@MediaItem{ModGeneral.ToInvariantString(n)}"
                        q &= $" MediaId={r}"
                        p.Add(New SqlNotification.NotificationParameter(r, s(n - 1)))
                    Next
                    q &= ")"
                    .SetupNotification(New SqlNotification.NotificationParams(q, p), False)
                    .StartNotificationDelayed(1250)
                End If
            End With
        End If
    End Sub

    Private WithEvents _DatabaseNotification As SqlNotification
    Private Async Sub _DatabaseNotification_NotificationTriggered(sender As SqlNotification, e As System.Data.SqlClient.SqlNotificationEventArgs) Handles _DatabaseNotification.NotificationTriggered
        ' Debounces bursts: each trigger cancels the pending wait and starts a new 1250 ms delay.
        ' For triggers at 0 ms and 500 ms, only one reload runs, at about 1750 ms. The cancelled
        ' delay throws TaskCanceledException, which the catch absorbs.
        If _NotificationCts Is Nothing = False Then _NotificationCts.Cancel()
        _NotificationCts = New CancellationTokenSource
        Try
            Await Task.Delay(1250, _NotificationCts.Token)
            UpdateAssignmentsAsync()
        Catch ex As Exception

        End Try
    End Sub
    Private _NotificationCts As CancellationTokenSource

    Private Async Sub UpdateAssignmentsAsync()

        ' Resizing happens even without a database, so the grid shape follows rows × columns while
        ' its slots stay empty.
        If Assignments.Count <> GetNumberAssignments() Then CreateAssignments()

        If _MyriadDatabase Is Nothing = False Then

            ' One batch read covers every distinct positive ID; slots sharing an ID receive the
            ' same returned instance through FirstOrDefault.
            Dim ids As List(Of Integer) = (From id In _CurrentAssignmentIds.Distinct Where id > 0).ToList
            Dim info As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.ForPreview
            Dim result = Await _MyriadDatabase.Media.ReadItemsAsync(ids, StationId, True, info)

            ' When the read yields nothing, the slots keep their previous items, but the
            ' notification is still re-registered below.
            If result?.Result Is Nothing = False Then
                For n = 1 To Assignments.Count
                    Dim assignment = Assignments(n - 1)
                    With assignment
                        If n <= _CurrentAssignmentIds.Count Then
                            Dim q = _CurrentAssignmentIds(n - 1)
                            ' An ID of 0, or one the read did not return, leaves the slot with no
                            ' media item.
                            .MediaItem = (From m In result.Result Where m.MediaId = q).FirstOrDefault
                        Else
                            .MediaItem = Nothing
                        End If
                    End With
                    DbCoreShared.SetMediaItemViewModelFromDatabase(assignment, _MyriadDatabase, StationId, AttributesStationId)
                Next
            End If
            SetupDatabaseNotification()
        End If
    End Sub

    Public Overridable Async Function PlayItemAsync(item As FavouriteItemViewModel, silentMode As Boolean) As Task(Of MediaPlayerBase)

        Debug.EnterMethod()

        If item?.MediaItem Is Nothing Then
            Debug.ExitMethod("no item/mediaItem")
            Return Nothing
        End If

        ' Metrics are captured from the slot's copy before it is refreshed, so length is that of
        ' the earlier read.
        Dim newData As New Dictionary(Of String, String) From {{"contentType", item.MediaItem.ContentType.EnumName}}
        Dim newMetrics As New Dictionary(Of String, Double) From {
            {"index", item.FavouriteIndex},
            {"length", item.MediaItem.MediaLength.Length.TotalSeconds}
        }

        Dim info As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.ForPreview
        ' Rereads the item so that the newest database version is played. If the read returns
        ' Nothing, playback is abandoned and Nothing is returned.
        Dim latestItem = _MyriadDatabase.Media.ReadItem(item.MediaId, StationId, info, True, silentMode)
        If latestItem Is Nothing Then
            Return Nothing
        Else
            item.MediaItem = latestItem.DeepCopy()
            DbCoreShared.SetMediaItemViewModelFromDatabase(item, _MyriadDatabase, StationId, -1)
        End If

        Dim player As MediaPlayerBase
        ' CSV items are handed to the host's quick play with StopWhenEndReached. The method then
        ' returns Nothing even though playback was started.
        If item.ContentType = MediaContentTypesEnum.Csv Then
            ' for CSV items, just quick play this item
            Await AppCallback.QuickPlayMediaItemAsync(Nothing, New QuickPlayParams(item.MediaItem, QuickPlayMediaModeEnum.StopWhenEndReached), silentMode)
            player = Nothing
        Else
            player = Await CueItemInternalAsync(item, True, silentMode)

            If player Is Nothing Then
                Debug.ExitMethod("not cued")
                Return Nothing
            End If

            Await player.PlayAsync
        End If

        ' The PlayItem event is recorded only after a successful start on either path.
        MetricsWatcher.TrackEvent("PlayItem", newData, newMetrics)
        Debug.ExitMethod("Success")

        Return player
    End Function

    ''' <summary>
    ''' Cues the slot's media item on the shared engine and stores the player on the view model. The
    ''' CueItem metric is skipped when a play follows, because PlayItemAsync records its own event.
    ''' </summary>
    Private Async Function CueItemInternalAsync(item As FavouriteItemViewModel, aboutToPlay As Boolean, silentMode As Boolean) As Task(Of MediaPlayerBase)
        Debug.EnterMethod()

        If item Is Nothing OrElse item.MediaItem Is Nothing Then
            Debug.ExitMethod("No mediaItem assigned")
            Return Nothing
        End If

        ' The omitted arguments take QuickCueMediaItemAsync's own defaults; only the item, the
        ' engine, the database and the silent flag are supplied.
        Dim player = Await PlayoutCoreShared.QuickCueMediaItemAsync(item.MediaItem, , , , _MediaEngine, _MyriadDatabase, silentMode)

        If aboutToPlay = False Then MetricsWatcher.TrackEvent("CueItem")

        Debug.ExitMethod($"result: {player Is Nothing = False}")
        If player Is Nothing = False Then
            item.MediaPlayer = player
        End If

        Return player
    End Function

End Class
