' Draws a week-long schedule grid (seven day columns, each 24 hours tall) and places one or two
' rectangles for each scheduled auto-player item. It handles zooming, drag-and-drop insert and
' move, and editing and deleting items. Setting ViewModel subscribes to the engine tick, which
' moves the "now" markers, and registers this view as an engine callback, whose group events
' rebuild that group's rectangles. Rectangles, now markers, drag arrows and grid lines all share
' three values: _dayWidth, _dayColumnLefts and HourRowHeight. OnResize (delayed by a timer after
' size changes) sets the column values and Zoom sets the row height. Until OnResize has run,
' _dayWidth is zero, so earlier rectangles get zero width.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer
Imports GongSolutions.Wpf.DragDrop
Imports GongSolutions.Wpf.DragDrop.Utilities
Imports Prism.Commands

''' <summary>
''' The view becomes its own DataContext on Loaded, so XAML bindings resolve against the properties
''' below. It is also the drag source for existing items and the drop target for media, playlists
''' and items.
''' </summary>
Public Class APTimeView
    Implements IAutoPlayerEngineCallback, IDragSource, IDropTarget, INotifyPropertyChanged

#Region "Class types"
    ''' <summary>
    ''' ZoomPreset does not override Equals, so the ZoomLevel setter compares presets by reference,
    ''' not by Value.
    ''' </summary>
    Public Class ZoomPreset
        Property Value As Double
    End Class
#End Region

#Region "Class members"
#Region "Property change notifications"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

    ''' <summary>
    ''' Fills _dayColumnLefts with seven zeros so OnResize can assign each column by index. Builds
    ''' presets from 25% to 200% in steps of 25; index 3 (100%) is the fallback used by the
    ''' ViewModel setter.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim presets As List(Of ZoomPreset)
        For day As Integer = 0 To 6
            _dayColumnLefts.Add(0)
        Next
        presets = New List(Of ZoomPreset)
        presets.Add(New ZoomPreset With {.Value = 25})
        presets.Add(New ZoomPreset With {.Value = 50})
        presets.Add(New ZoomPreset With {.Value = 75})
        presets.Add(New ZoomPreset With {.Value = 100})
        presets.Add(New ZoomPreset With {.Value = 125})
        presets.Add(New ZoomPreset With {.Value = 150})
        presets.Add(New ZoomPreset With {.Value = 175})
        presets.Add(New ZoomPreset With {.Value = 200})
        ZoomPresets = presets
    End Sub

#Region "Grid scaling parameters"
    ''' <summary>
    ''' Width of one day column, computed in OnResize as (canvas width − 60) / 7. It stays 0 until
    ''' the first resize.
    ''' </summary>
    Private _dayWidth As Double
    ''' <summary>
    ''' Column index of today, refreshed on each engine tick from Context.GetIndexOfDay and
    ''' multiplied by _dayWidth to place the now markers.
    ''' </summary>
    Private _nowDayIndex As Double

    ''' <summary>
    ''' True while OnResize runs, so engine ticks skip MoveNowImages while column geometry is being
    ''' rewritten.
    ''' </summary>
    Private _canvasResizing As Boolean
    ''' <summary>
    ''' Left X of each day column, including the 60 px time-label gutter. For example, a 200 px day
    ''' width gives 60, 260, 460 and so on.
    ''' </summary>
    Private _dayColumnLefts As List(Of Double) = New List(Of Double)

    ''' <summary>
    ''' Built on the first DragOver of a drag, updated with the snapped target on each DragOver,
    ''' read by Drop, and cleared after Drop or DragCancelled.
    ''' </summary>
    Private _dragInfo As AutoPlayerInsertItemInfo
    Private _lock As Object = New Object
    ''' <summary>
    ''' Stays true until ScrollListToNow succeeds once, so only the early size changes scroll to the
    ''' current time.
    ''' </summary>
    Private _doScrollToNow As Boolean = True

    Public Property ViewModel As AutoPlayer.AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(value As AutoPlayer.AutoPlayerViewModel)
            ' Detaches from the old context's tick event and callback list before swapping, so the
            ' old engine stops driving this view. The new value must have a Context with an
            ' AutoPlayerEngine, because the AddHandler line dereferences both without null checks.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                If _ViewModel IsNot Nothing Then
                    If _ViewModel.Context?.AutoPlayerEngine IsNot Nothing Then
                        RemoveHandler _ViewModel.Context.AutoPlayerEngine.OnEngineTick, AddressOf OnEngineTick
                    End If
                    _ViewModel.Context?.UnregisterCallback(Me)
                End If
                _ViewModel = value
                NotifyPropertyChanged("ViewModel")
                CreateItemRectangles()
                If _ViewModel IsNot Nothing Then
                    AddHandler _ViewModel.Context.AutoPlayerEngine.OnEngineTick, AddressOf OnEngineTick
                    _ViewModel.Context.RegisterCallback(Me)
                    If Not DesignerProperties.GetIsInDesignMode(Me) Then
                        ' Picks the preset whose Value equals the view model's stored zoom level,
                        ' else 100%. For example, a stored 130 matches no preset and gives 100.
                        ' Assigning ZoomLevel runs Zoom, which rebuilds rectangles again at the
                        ' new scale.
                        ZoomLevel = If(ZoomPresets.Where(Function(z) z.Value = ViewModel.ZoomLevel).FirstOrDefault(),
                            ZoomPresets(3))
                    End If
                End If
            End If
        End Set
    End Property
    Private _ViewModel As AutoPlayer.AutoPlayerViewModel
#End Region

#Region "Time column parameters"
    ''' <summary>
    ''' One label per hour of day, rebuilt by SetLineOffsets whenever the row height changes.
    ''' </summary>
    Public Property TimeColumnLabels As List(Of TimeColumnLabelInfo)
        Get
            Return _TimeColumnLabels
        End Get
        Set(value As List(Of TimeColumnLabelInfo))
            ' List.Equals is reference equality, so assigning a freshly built list always raises
            ' the notification. The other list setters follow the same pattern.
            If _TimeColumnLabels Is Nothing OrElse Not _TimeColumnLabels.Equals(value) Then
                _TimeColumnLabels = value
                NotifyPropertyChanged("TimeColumnLabels")
            End If
        End Set
    End Property
    Private _TimeColumnLabels As List(Of TimeColumnLabelInfo)
#End Region

#Region "Horizontal line parameters"
    ''' <summary>
    ''' Y offsets of the full-hour separators; SetLineOffsets fills 23 of them (01:00 to 23:00).
    ''' </summary>
    Public Property HorzLinesHourYOffsets As List(Of Double)
        Get
            Return _HorzLinesHourYOffsets
        End Get
        Set(value As List(Of Double))
            If _HorzLinesHourYOffsets Is Nothing OrElse Not _HorzLinesHourYOffsets.Equals(value) Then
                _HorzLinesHourYOffsets = value
                NotifyPropertyChanged("HorzLinesHourYOffsets")
            End If
        End Set
    End Property
    Private _HorzLinesHourYOffsets As List(Of Double)
    ''' <summary>
    ''' Y offsets of the half-hour lines, one per hour.
    ''' </summary>
    Public Property HorzLines30MinsYOffsets As List(Of Double)
        Get
            Return _HorzLines30MinsYOffsets
        End Get
        Set(value As List(Of Double))
            If _HorzLines30MinsYOffsets Is Nothing OrElse Not _HorzLines30MinsYOffsets.Equals(value) Then
                _HorzLines30MinsYOffsets = value
                NotifyPropertyChanged("HorzLines30MinsYOffsets")
            End If
        End Set
    End Property
    Private _HorzLines30MinsYOffsets As List(Of Double)
    ''' <summary>
    ''' Y offsets of the quarter and three-quarter lines, two per hour; the half-hour position sits
    ''' in the 30-minute list instead.
    ''' </summary>
    Public Property HorzLines15MinsYOffsets As List(Of Double)
        Get
            Return _HorzLines15MinsYOffsets
        End Get
        Set(value As List(Of Double))
            If _HorzLines15MinsYOffsets Is Nothing OrElse Not _HorzLines15MinsYOffsets.Equals(value) Then
                _HorzLines15MinsYOffsets = value
                NotifyPropertyChanged("HorzLines15MinsYOffsets")
            End If
        End Set
    End Property
    Private _HorzLines15MinsYOffsets As List(Of Double)
#End Region

#Region "Rectangle parameters"
#Region "Midday block"
    ''' <summary>
    ''' With the values set in SetLineOffsets, the midday block spans 07:00 to 19:00 (7 × and 12 ×
    ''' HourRowHeight).
    ''' </summary>
    Public Property MiddaySectionTop As Double
        Get
            Return _MiddaySectionTop
        End Get
        Set(value As Double)
            If Not _MiddaySectionTop.Equals(value) Then
                _MiddaySectionTop = value
                NotifyPropertyChanged("MiddaySectionTop")
            End If
        End Set
    End Property
    Private _MiddaySectionTop As Double
    Public Property MiddaySectionHeight As Double
        Get
            Return _MiddaySectionHeight
        End Get
        Set(value As Double)
            If Not _MiddaySectionHeight.Equals(value) Then
                _MiddaySectionHeight = value
                NotifyPropertyChanged("MiddaySectionHeight")
            End If
        End Set
    End Property
    Private _MiddaySectionHeight As Double
#End Region
#Region "Evening block"
    ''' <summary>
    ''' The top block covers 00:00 to 07:00, and the bottom block starts at 18:00 and runs 6 hours
    ''' to the end of the day.
    ''' </summary>
    Public Property TopSectionHeight As Double
        Get
            Return _TopSectionHeight
        End Get
        Set(value As Double)
            If Not _TopSectionHeight.Equals(value) Then
                _TopSectionHeight = value
                NotifyPropertyChanged("TopSectionHeight")
            End If
        End Set
    End Property
    Private _TopSectionHeight As Double
    Public Property BottomSectionTop As Double
        Get
            Return _BottomSectionTop
        End Get
        Set(value As Double)
            If Not _BottomSectionTop.Equals(value) Then
                _BottomSectionTop = value
                NotifyPropertyChanged("BottomSectionTop")
            End If
        End Set
    End Property
    Private _BottomSectionTop As Double
    Public Property BottomSectionHeight As Double
        Get
            Return _BottomSectionHeight
        End Get
        Set(value As Double)
            If Not _BottomSectionHeight.Equals(value) Then
                _BottomSectionHeight = value
                NotifyPropertyChanged("BottomSectionHeight")
            End If
        End Set
    End Property
    Private _BottomSectionHeight As Double
#End Region
#End Region

#Region "Zooming"
    Public Property ZoomPresets As List(Of ZoomPreset)
        Get
            Return _ZoomPresets
        End Get
        Set(value As List(Of ZoomPreset))
            If _ZoomPresets Is Nothing OrElse Not _ZoomPresets.Equals(value) Then
                _ZoomPresets = value
                NotifyPropertyChanged("ZoomPresets")
            End If
        End Set
    End Property
    Private _ZoomPresets As List(Of ZoomPreset)

    ''' <summary>
    ''' A non-null preset runs Zoom before the change is announced, so bound controls see the
    ''' already rescaled canvas. Assigning Nothing stores it without zooming.
    ''' </summary>
    Public Property ZoomLevel As ZoomPreset
        Get
            Return _ZoomLevel
        End Get
        Set(value As ZoomPreset)
            If _ZoomLevel Is Nothing OrElse Not _ZoomLevel.Equals(value) Then
                _ZoomLevel = value
                If _ZoomLevel IsNot Nothing Then
                    Zoom(_ZoomLevel.Value)
                End If
                NotifyPropertyChanged("ZoomLevel")
            End If
        End Set
    End Property
    Private _ZoomLevel As ZoomPreset

    Public ReadOnly Property ZoomInCommand As DelegateCommand = _
        New DelegateCommand(AddressOf ZoomIn, AddressOf CanZoomIn)
    Private Sub ZoomIn()
        ' Takes the first preset at least 25 above the current one; presets are ascending, so 100
        ' becomes 125. At 200 nothing qualifies, which CanZoomIn prevents.
        ZoomLevel = ZoomPresets.Where(Function(z) z.Value >= ZoomLevel.Value + 25).FirstOrDefault()
    End Sub
    Private Function CanZoomIn() As Boolean
        Return ZoomLevel IsNot Nothing AndAlso ZoomLevel.Value < 200
    End Function

    Public ReadOnly Property ZoomOutCommand As DelegateCommand = _
        New DelegateCommand(AddressOf ZoomOut, AddressOf CanZoomOut)
    Private Sub ZoomOut()
        ' Takes the first preset at or above current − 25; because the list is ascending, 100
        ' gives 75. CanZoomOut stops this at 25, where the search would return 25 itself.
        ZoomLevel = ZoomPresets.Where(Function(z) z.Value >= ZoomLevel.Value - 25).FirstOrDefault()
    End Sub
    Private Function CanZoomOut() As Boolean
        Return ZoomLevel IsNot Nothing AndAlso ZoomLevel.Value > 25
    End Function

    ''' <summary>
    ''' Rescales the canvas and keeps the time of day at the centre of the viewport in the same
    ''' place on screen. Grid, rectangles and now markers are all rebuilt for the new scale.
    ''' </summary>
    Public Sub Zoom(percentage As Double)
        EnterMethod2(DebugMode.Trace, $"Zoom to {percentage}", "Zoom", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\AutoPlayer\View\APTimeView.xaml.vb", 270)
        ' Seconds of day at the viewport centre, read with the old canvas height. For example,
        ' offset 1000, viewport 600 and canvas 9600 give 1300/9600 × 86400 = 11700 s (03:15).
        Dim secMid = (MainScrollViewer.VerticalOffset + MainScrollViewer.ActualHeight / 2) / CanvasHeight * 86400
        ' 400 px per hour at 100%; 9600 is 24 × 400, so CanvasHeight always equals 24 ×
        ' HourRowHeight.
        HourRowHeight = percentage / 100 * 400
        CanvasHeight = percentage / 100 * 9600

        Dim rects = New List(Of APItemRectangle)
        ' Every rectangle is rebuilt because Y and Height depend on HourRowHeight;
        ' ResizeItemRectangles only updates X and Width.
        For Each group In ViewModel.Context.ScheduleItems.Groups
            rects.AddRange(CreateUIRectsForGroup(group))
        Next
        Rectangles = New ObservableCollection(Of APItemRectangle)(rects)

        MoveNowImages()
        SetLineOffsets()

        ' Puts the saved centre time back at the centre. Continuing the example at 200%:
        ' 11700/86400 × 19200 = 2600, minus 300, scrolls to 2300.
        MainScrollViewer.ScrollToVerticalOffset((secMid / 86400 * CanvasHeight) - (MainScrollViewer.ActualHeight / 2))

        ' Re-evaluates the button states so zoom-in disables at 200 and zoom-out at 25.
        ZoomInCommand.RaiseCanExecuteChanged()
        ZoomOutCommand.RaiseCanExecuteChanged()
        ExitMethod2(DebugMode.Trace, "", "Zoom", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\AutoPlayer\View\APTimeView.xaml.vb", 295)
    End Sub

    Private Property HourRowHeight As Double
        Get
            Return _HourRowHeight
        End Get
        Set(value As Double)
            If Not _HourRowHeight.Equals(value) Then
                _HourRowHeight = value
                NotifyPropertyChanged("HourRowHeight")
            End If
        End Set
    End Property
    Private _HourRowHeight As Double = 400
    ''' <summary>
    ''' The setter also pushes the value into MainCanvas.Height, which ScrollListToNow, ScrollToItem
    ''' and MoveNowImages read back. The initial −1 guarantees the first assignment differs and is
    ''' applied.
    ''' </summary>
    Private Property CanvasHeight As Double
        Get
            Return _CanvasHeight
        End Get
        Set(value As Double)
            If Not _CanvasHeight.Equals(value) Then
                _CanvasHeight = value
                MainCanvas.Height = _CanvasHeight
                NotifyPropertyChanged("CanvasHeight")
            End If
        End Set
    End Property
    Private _CanvasHeight As Double = -1

    ''' <summary>
    ''' Centres the now marker in the viewport, limited by ToRange to between 0 and canvas height
    ''' minus viewport height. Before layout the viewport height is 0, so nothing happens and
    ''' _doScrollToNow stays set for the next SizeChanged.
    ''' </summary>
    Public Sub ScrollListToNow()
        DispatchService.Invoke(Sub()
                                   If MainScrollViewer.ActualHeight > 0 Then
                                       Dim offset = NowVerticalOffset - (MainScrollViewer.ActualHeight / 2)
                                       offset = ToRange(offset, 0, MainCanvas.ActualHeight - MainScrollViewer.ActualHeight)
                                       MainScrollViewer.ScrollToVerticalOffset(offset)
                                       _doScrollToNow = False
                                   End If
                               End Sub)
    End Sub
#End Region

#Region "Day canvas lines"
    ''' <summary>
    ''' X positions of the day separators, copied from _dayColumnLefts in OnResize for binding.
    ''' </summary>
    Public Property Day0LineX As Double
        Get
            Return _Day0LineX
        End Get
        Private Set(value As Double)
            If Not _Day0LineX.Equals(value) Then
                _Day0LineX = value
                NotifyPropertyChanged("Day0LineX")
            End If
        End Set
    End Property
    Private _Day0LineX As Double
    Public Property Day1LineX As Double
        Get
            Return _Day1LineX
        End Get
        Private Set(value As Double)
            If Not _Day1LineX.Equals(value) Then
                _Day1LineX = value
                NotifyPropertyChanged("Day1LineX")
            End If
        End Set
    End Property
    Private _Day1LineX As Double
    Public Property Day2LineX As Double
        Get
            Return _Day2LineX
        End Get
        Private Set(value As Double)
            If Not _Day2LineX.Equals(value) Then
                _Day2LineX = value
                NotifyPropertyChanged("Day2LineX")
            End If
        End Set
    End Property
    Private _Day2LineX As Double
    Public Property Day3LineX As Double
        Get
            Return _Day3LineX
        End Get
        Private Set(value As Double)
            If Not _Day3LineX.Equals(value) Then
                _Day3LineX = value
                NotifyPropertyChanged("Day3LineX")
            End If
        End Set
    End Property
    Private _Day3LineX As Double
    Public Property Day4LineX As Double
        Get
            Return _Day4LineX
        End Get
        Private Set(value As Double)
            If Not _Day4LineX.Equals(value) Then
                _Day4LineX = value
                NotifyPropertyChanged("Day4LineX")
            End If
        End Set
    End Property
    Private _Day4LineX As Double
    Public Property Day5LineX As Double
        Get
            Return _Day5LineX
        End Get
        Private Set(value As Double)
            If Not _Day5LineX.Equals(value) Then
                _Day5LineX = value
                NotifyPropertyChanged("Day5LineX")
            End If
        End Set
    End Property
    Private _Day5LineX As Double
    Public Property Day6LineX As Double
        Get
            Return _Day6LineX
        End Get
        Private Set(value As Double)
            If Not _Day6LineX.Equals(value) Then
                _Day6LineX = value
                NotifyPropertyChanged("Day6LineX")
            End If
        End Set
    End Property
    Private _Day6LineX As Double
#End Region

#Region "Now image parameters"
    ''' <summary>
    ''' The left now arrow sits 50 px left of today's column; the right arrow sits at that column's
    ''' right edge (column left + _dayWidth).
    ''' </summary>
    Public Property NowImageLeftLeft As Double
        Get
            Return _NowImageLeftLeft
        End Get
        Private Set(value As Double)
            If Not _NowImageLeftLeft.Equals(value) Then
                _NowImageLeftLeft = value
                NotifyPropertyChanged("NowImageLeftLeft")
            End If
        End Set
    End Property
    Private _NowImageLeftLeft As Double
    Public Property NowImageRightLeft As Double
        Get
            Return _NowImageRightLeft
        End Get
        Private Set(value As Double)
            If Not _NowImageRightLeft.Equals(value) Then
                _NowImageRightLeft = value
                NotifyPropertyChanged("NowImageRightLeft")
            End If
        End Set
    End Property
    Private _NowImageRightLeft As Double
    Public Property NowVerticalOffset As Double
        Get
            Return _NowVerticalOffset
        End Get
        Private Set(value As Double)
            If Not _NowVerticalOffset.Equals(value) Then
                _NowVerticalOffset = value
                NotifyPropertyChanged("NowVerticalOffset")
                ' NowImageTop is computed from NowVerticalOffset, so its change is announced here
                ' as well.
                NotifyPropertyChanged("NowImageTop")
            End If
        End Set
    End Property
    Private _NowVerticalOffset As Double
    Public ReadOnly Property NowImageTop As Double
        Get
            Return NowVerticalOffset - 19
        End Get
    End Property
#End Region

#Region "Drag arrow parameters"
    ''' <summary>
    ''' Drag arrows use the same horizontal layout as the now arrows, and their top follows the
    ''' snapped insert time rather than the cursor.
    ''' </summary>
    Public Property DragImageTop As Double
        Get
            Return _DragImageTop
        End Get
        Private Set(value As Double)
            If Not _DragImageTop.Equals(value) Then
                _DragImageTop = value
                NotifyPropertyChanged("DragImageTop")
            End If
        End Set
    End Property
    Private _DragImageTop As Double
    Public Property DragImageLeftLeft As Double
        Get
            Return _DragImageLeftLeft
        End Get
        Private Set(value As Double)
            If Not _DragImageLeftLeft.Equals(value) Then
                _DragImageLeftLeft = value
                NotifyPropertyChanged("DragImageLeftLeft")
            End If
        End Set
    End Property
    Private _DragImageLeftLeft As Double
    Public Property DragImageRightLeft As Double
        Get
            Return _DragImageRightLeft
        End Get
        Private Set(value As Double)
            If Not _DragImageRightLeft.Equals(value) Then
                _DragImageRightLeft = value
                NotifyPropertyChanged("DragImageRightLeft")
            End If
        End Set
    End Property
    Private _DragImageRightLeft As Double
    ''' <summary>
    ''' Set once DragOver finds a snap target and cleared on Drop or PreviewDragLeave. ScrollView
    ''' only auto-scrolls while it or IsMoving is true.
    ''' </summary>
    Public Property IsDragging As Boolean
        Get
            Return _IsDragging
        End Get
        Private Set(value As Boolean)
            If Not _IsDragging.Equals(value) Then
                _IsDragging = value
                NotifyPropertyChanged("IsDragging")
            End If
        End Set
    End Property
    Private _IsDragging As Boolean
    Public Property IsMoving As Boolean
        Get
            Return _IsMoving
        End Get
        Private Set(value As Boolean)
            If Not _IsMoving.Equals(value) Then
                _IsMoving = value
                NotifyPropertyChanged("IsMoving")
            End If
        End Set
    End Property
    Private _IsMoving As Boolean
#End Region

#Region "Item relation parameters"
    Public Property Rectangles As ObservableCollection(Of APItemRectangle)
        Get
            Return _Rectangles
        End Get
        Set(value As ObservableCollection(Of APItemRectangle))
            ' The outgoing collection is cleared before replacement, so anything still holding it
            ' sees it emptied.
            If _Rectangles Is Nothing OrElse Not _Rectangles.Equals(value) Then
                _Rectangles?.Clear()
                _Rectangles = value
                NotifyPropertyChanged("Rectangles")
            End If
        End Set
    End Property
    Private _Rectangles As ObservableCollection(Of APItemRectangle) = New ObservableCollection(Of APItemRectangle)
    ''' <summary>
    ''' One-shot 200 ms timer used to delay OnResize until size changes stop. System.Timers raises
    ''' Elapsed off the UI thread, hence the dispatch in the handler.
    ''' </summary>
    Private WithEvents _resizeTimer As New System.Timers.Timer With {.AutoReset = False, .Interval = 200}
    ''' <summary>
    ''' Candidate insert positions for the current drag, fetched once per drag in DragOver and reset
    ''' on drop, cancel or exception.
    ''' </summary>
    Private _insertPoints As List(Of AutoPlayerInsertItemInfo)
#End Region

#End Region

#Region "Window events"
    Private Sub _resizeTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _resizeTimer.Elapsed
        DispatchService.Invoke(Sub() OnResize())
    End Sub

    ''' <summary>
    ''' Rebuilds rectangles for every group of the current view model; with no view model the
    ''' collection becomes empty.
    ''' </summary>
    Private Sub CreateItemRectangles()
        Dim rects As New List(Of APItemRectangle)
        If ViewModel IsNot Nothing Then
            For Each group In ViewModel.Context.ScheduleItems.Groups.AsParallel()
                rects.AddRange(CreateUIRectsForGroup(group))
            Next
        End If
        Rectangles = New ObservableCollection(Of APItemRectangle)(rects)
    End Sub
    ''' <summary>
    ''' Stacks a group's items downward from the group's time of day, one rectangle per item, or two
    ''' when the item runs past midnight. Heights are at least 25 px, except the tail of a mid-week
    ''' split, and Y carries a 2 px offset. Width is the day width minus 4.
    ''' </summary>
    Private Function CreateUIRectsForGroup(group As AutoPlayerItemGroup) As List(Of APItemRectangle)
        Dim rects As New List(Of APItemRectangle)
        Dim width As Double
        Dim offset As Double
        Dim height As Double

        ' 604800 seconds in a week, used to detect items that run past the week's end.
        Dim weekSeconds As Integer = 7 * 24 * 60 * 60
        width = Math.Max((_dayWidth) - 4, 0)

        ' The group's day part is removed, leaving its time of day in hours times row height. For
        ' example, 2 days 06:30 at 100% gives 6.5 × 400 = 2600 px.
        Dim group_top = ((group.StartTime - TimeSpan.FromDays(group.StartTime.Days)).TotalSeconds / 3600) * HourRowHeight
        For Each item In group.Items.Select(Function(it) it)
            ' Linear search for the matching item view model; it can be Nothing, leaving the
            ' rectangle without a view model.
            Dim vm As AutoPlayer.AutoPlayerItemViewModel = ViewModel.ItemViewModels _
                .Where(Function(ivm) ivm.Item Is item) _
                .FirstOrDefault()
            Dim st As AutoPlayerItemTime = item.StartTime
            ' The item runs past the end of the week. For example, day 6 at 23:30 (SecondInWeek
            ' 603000) lasting 3600 s ends at 606600 > 604800, so the tail wraps to the top of
            ' column 0.
            If st.SecondInWeek + ((item.Duration).TotalSeconds) > weekSeconds Then
                ' Too long for the last day. Will spill into the first day.
                ' Get the portion that spills into the first day
                offset = 60
                ' Tail height from the seconds past midnight: (84600 + 3600 − 86400)/3600 × 400 =
                ' 200 px at 100%, with a floor of 25 px.
                height = ((st.SecondsFromMidnight + (item.Duration).TotalSeconds) - 86400) / 3600 * HourRowHeight
                height = ToRange(height, 25, Integer.MaxValue)
                rects.Add(New APItemRectangle With {
                        .ItemViewModel = vm,
                        .X = offset,
                        .Y = 0,
                        .Width = width,
                        .Height = height,
                        .DayOfWeek = 0})
                ' Get the portion that fits into the last day
                offset = 60 + _dayWidth * st.DayOfWeek
                ' Head height is the rest of the start day: (86400 − 84600)/3600 × 400 = 200 px,
                ' placed at the group's position in the start column.
                height = ToRange((86400 - st.SecondsFromMidnight) / 3600 * HourRowHeight, 25, Integer.MaxValue)
                rects.Add(New APItemRectangle With {
                        .ItemViewModel = vm,
                        .X = offset,
                        .Y = group_top + 2,
                        .Width = width,
                        .Height = height,
                        .DayOfWeek = 6,
                        .IsSpillover = True})
            ElseIf st.DayOfWeek < 6 AndAlso st.SecondsFromMidnight + item.Duration.TotalSeconds > 86400 Then
                ' Crosses midnight on days 0–5. For example, day 2 at 23:00 for 2 h gives a 400 px
                ' head in column 2 and a tail in column 3 from Y 0.
                offset = 60 + _dayWidth * st.DayOfWeek
                height = ToRange((86400 - st.SecondsFromMidnight) / 3600 * HourRowHeight, 25, Integer.MaxValue)
                rects.Add(New APItemRectangle With {
                        .ItemViewModel = vm,
                        .X = offset,
                        .Y = group_top + 2,
                        .Width = width,
                        .Height = height,
                        .DayOfWeek = st.DayOfWeek})

                offset = 60 + _dayWidth * (st.DayOfWeek + 1)
                ' The tail height here is not passed through ToRange, so it may be under 25 px; at
                ' 100% that means a tail shorter than 225 s.
                height = ((st.SecondsFromMidnight + item.Duration.TotalSeconds) - 86400) / 3600 * HourRowHeight
                rects.Add(New APItemRectangle With {
                        .ItemViewModel = vm,
                        .X = offset,
                        .Y = 0,
                        .Width = width,
                        .Height = height,
                        .DayOfWeek = st.DayOfWeek + 1,
                        .IsSpillover = True})
            Else
                ' Fits in one day. A 180 s item gives 180/3600 × 400 = 20 px, raised to 25.
                offset = 60 + _dayWidth * st.DayOfWeek
                height = ToRange(item.Duration.TotalSeconds / 3600 * HourRowHeight, 25, Integer.MaxValue)
                rects.Add(New APItemRectangle With {
                        .ItemViewModel = vm,
                        .X = offset,
                        .Y = group_top + 2,
                        .Width = width,
                        .Height = height,
                        .DayOfWeek = st.DayOfWeek})
            End If
            ' The next item stacks under the last rectangle added. For split items that is the
            ' second one: the head for week-wrap, the tail for midnight-crossing. Because of the
            ' 25 px floor, a 180 s item advances 25 px (225 s at 100%), so following items drift
            ' below their true start times.
            group_top += rects.Last.Height
        Next
        Return rects
    End Function
    ''' <summary>
    ''' Replaces a group's rectangles in place instead of rebuilding all of them. Rectangles whose
    ''' view model is Nothing never match and are kept.
    ''' </summary>
    Private Sub UpdateItemRectangles(group As AutoPlayerItemGroup)
        Dim rects = Rectangles.Where(Function(it) it.ItemViewModel?.Item.ItemGroup Is group).ToList
        ' Remove the existing inserted rects
        If rects IsNot Nothing Then
            For Each r In rects
                ' The matches were copied with ToList, so removing from Rectangles inside the loop
                ' is allowed.
                Rectangles.RemoveAt(Rectangles.IndexOf(r))
            Next
        End If

        ' Get the vm of this group
        Dim vm = ViewModel.ItemViewModels.Where(Function(v) v.Item.ItemGroup Is group).FirstOrDefault
        ' No rectangles are added back unless at least one item view model belongs to the group.
        If vm IsNot Nothing Then
            ' Add the rects of this group
            Rectangles.AddRange(CreateUIRectsForGroup(vm.Item.ItemGroup))
        End If
    End Sub
    ''' <summary>
    ''' Only horizontal geometry changes on resize; Y and Height stay as CreateUIRectsForGroup set
    ''' them.
    ''' </summary>
    Private Sub ResizeItemRectangles()
        Dim width = (_dayWidth - 4)

        For Each rect In Rectangles.AsParallel()
            rect.X = _dayColumnLefts(rect.DayOfWeek)
            rect.Width = width
        Next
    End Sub

    ''' <summary>
    ''' Derives all grid geometry from HourRowHeight and CanvasHeight, so it must run after Zoom
    ''' sets them. At 100%, fifteenMinuteOffset is 9600/96 = 100 px.
    ''' </summary>
    Private Sub SetLineOffsets()
        Dim fifteenMinuteOffset = CanvasHeight / 96
        Dim thirtyMinuteOffset = CanvasHeight / 48

        Dim labels As New List(Of TimeColumnLabelInfo)
        Dim lineOffsets As List(Of Double)
        Dim hour As Integer

        hour = 0
        ' 24 labels, 00:00 to 23:00, each at hour × HourRowHeight.
        For sec = 0 To 86399 Step 3600
            labels.Add(New TimeColumnLabelInfo With {
                                .TimeOffset = TimeSpan.FromSeconds(sec),
                                .YOffset = HourRowHeight * hour
                            })
            hour += 1
        Next
        TimeColumnLabels = labels

        lineOffsets = New List(Of Double)
        ' 23 separators at 1 h to 23 h; the canvas edges at 0 and 24 h get none.
        For hour = 0 To 22
            lineOffsets.Add(HourRowHeight * (hour + 1))
        Next
        HorzLinesHourYOffsets = lineOffsets

        lineOffsets = New List(Of Double)
        ' Two offsets per hour, at +15 and +45 minutes. At 100%, hour 0 gives 100 and 300.
        For hour = 0 To 23
            lineOffsets.Add(HourRowHeight * hour + fifteenMinuteOffset)
            lineOffsets.Add(HourRowHeight * hour + fifteenMinuteOffset * 3)
        Next
        HorzLines15MinsYOffsets = lineOffsets

        lineOffsets = New List(Of Double)
        For hour = 0 To 23
            lineOffsets.Add(HourRowHeight * hour + thirtyMinuteOffset)
        Next
        HorzLines30MinsYOffsets = lineOffsets

        TopSectionHeight = HourRowHeight * 7
        MiddaySectionTop = HourRowHeight * 7
        MiddaySectionHeight = HourRowHeight * 12
        BottomSectionTop = HourRowHeight * 18
        BottomSectionHeight = HourRowHeight * 6
    End Sub

    ''' <summary>
    ''' Recomputes column geometry from the canvas width. For example, width 1460 gives _dayWidth
    ''' 200 and lefts 60, 260, … 1260. Then it moves the now markers and rectangles to match.
    ''' </summary>
    Private Sub OnResize()
        _canvasResizing = True

        _dayWidth = (MainCanvas.ActualWidth - 60) / 7
        For day As Integer = 0 To 6
            _dayColumnLefts(day) = 60 + _dayWidth * day
        Next
        Day0LineX = _dayColumnLefts(0)
        Day1LineX = _dayColumnLefts(1)
        Day2LineX = _dayColumnLefts(2)
        Day3LineX = _dayColumnLefts(3)
        Day4LineX = _dayColumnLefts(4)
        Day5LineX = _dayColumnLefts(5)
        Day6LineX = _dayColumnLefts(6)

        MoveNowImages()

        ResizeItemRectangles()

        _canvasResizing = False
    End Sub

    Private Sub APTimeView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Uses the current thread culture for the view's language, which affects culture-sensitive
        ' formatting in bindings.
        Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
        DataContext = Me
    End Sub

    Private Sub MainCanvas_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles MainCanvas.SizeChanged
        ' Restarting on every size change delays OnResize until 200 ms after the last change.
        _resizeTimer.Stop()
        _resizeTimer.Start()

        ' Scrolling to now is not delayed and runs on every size change until it succeeds once.
        If _doScrollToNow Then
            ScrollListToNow()
        End If
    End Sub

    ''' <summary>
    ''' Places the now markers: Y is the fraction of the day elapsed times canvas height (12:00 at
    ''' 100% gives 4800), and X is today's column. Dispatched because engine ticks may arrive off
    ''' the UI thread; exceptions are swallowed.
    ''' </summary>
    Private Sub MoveNowImages()
        If ViewModel?.Context IsNot Nothing Then
            Try
                DispatchService.Invoke(Sub()
                                           ' Move now images
                                           NowVerticalOffset = MainCanvas.Height * (Now.TimeOfDay.TotalSeconds / 86400)
                                           Dim xOffset As Double = 60 + (_nowDayIndex * _dayWidth)
                                           NowImageLeftLeft = xOffset - 50
                                           NowImageRightLeft = xOffset + _dayWidth
                                       End Sub)

            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Refreshes today's column index on each tick, then moves the markers unless OnResize is
    ''' rewriting the geometry.
    ''' </summary>
    Private Sub OnEngineTick(sender As Object, e As EventArgs)
        If ViewModel.Context?.AutoPlayerEngine IsNot Nothing Then
            _nowDayIndex = ViewModel.Context.GetIndexOfDay(Now.DayOfWeek)
        End If
        If Not _canvasResizing Then
            MoveNowImages()
        End If
    End Sub
#End Region

#Region "Mouse events"
    ''' <summary>
    ''' Converts a canvas point to a second in the week. For example, X 470 and Y 1000 with day
    ''' width 200 at 100% give day Int(2.05) = 2 and 3600 × 2.5 = 9000, so 181800. The Integer
    ''' assignment rounds fractional seconds.
    ''' </summary>
    Private Function StartSecondFromCoord(pt As Point) As Integer
        Dim day As Integer = Int((pt.X - 60) / _dayWidth)
        Dim sec As Integer = 3600 * (pt.Y / HourRowHeight)
        Return (day * 86400) + sec
    End Function

    Private Function GetLineLength(pt1 As Point, pt2 As Point) As Double
        Return Math.Sqrt((Math.Abs(pt1.X - pt2.X) ^ 2) + (Math.Abs(pt1.Y - pt2.Y) ^ 2))
    End Function

#Region "Mouse button down"
    Private Sub ItemBorder_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        Dim b = TryCast(sender, Border)
        If b IsNot Nothing Then
            Dim rect = TryCast(b.DataContext, APItemRectangle)
            ' An item that is already selected keeps the selection unchanged, so pressing on it to
            ' start a drag does not reset other state.
            If rect IsNot Nothing AndAlso Not rect.ItemViewModel.IsSelected Then
                For Each vm In ViewModel.ItemViewModels
                    vm.Item.IsSelected = False
                Next
                rect.ItemViewModel.Item.IsSelected = True
                ViewModel.SelectedItemViewModel = rect.ItemViewModel
            End If
        End If
    End Sub
#End Region

#Region "Mouse button up"

#End Region

#Region "Mouse move"

#End Region

#End Region

#Region "IDragSource implementation"
    ''' <summary>
    ''' Existing items can only be moved, not copied.
    ''' </summary>
    Public Sub StartDrag(dragInfo As IDragInfo) Implements IDragSource.StartDrag
        dragInfo.Effects = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Hit-tests the drag start point against each rectangle's bounds; the first hit supplies its
    ''' item view model as the drag data, which DragOver treats as a move.
    ''' </summary>
    Public Function CanStartDrag(dragInfo As IDragInfo) As Boolean Implements IDragSource.CanStartDrag
        For Each rect In Rectangles
            If (New Rect(rect.X, rect.Y, rect.Width, rect.Height)).Contains(dragInfo.DragStartPosition) Then
                dragInfo.Data = rect.ItemViewModel
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub Dropped(dropInfo As IDropInfo) Implements IDragSource.Dropped
    End Sub

    Public Sub DragDropOperationFinished(operationResult As DragDropEffects, dragInfo As IDragInfo) Implements IDragSource.DragDropOperationFinished
    End Sub

    ''' <summary>
    ''' Clearing both caches makes the next drag classify its data and fetch insert points again.
    ''' </summary>
    Public Sub DragCancelled() Implements IDragSource.DragCancelled
        _insertPoints = Nothing
        _dragInfo = Nothing
    End Sub

    ''' <summary>
    ''' Only the insert points are cleared here; _dragInfo is kept.
    ''' </summary>
    Public Function TryCatchOccurredException(exception As Exception) As Boolean Implements IDragSource.TryCatchOccurredException
        _insertPoints = Nothing
        Return False
    End Function
#End Region

#Region "IDropTarget implementation"
    ''' <summary>
    ''' Called repeatedly during a drag. The first call classifies the data into _dragInfo and later
    ''' calls reuse it. Each call snaps the cursor to the nearest insert point by start time and
    ''' updates the arrows and scrolling.
    ''' </summary>
    Private Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If dropInfo IsNot Nothing Then
            If dropInfo.Data Is Nothing Then
                dropInfo.NotHandled = True
                Exit Sub
            End If

            Dim dropPoint As Point = dropInfo.DropPosition
            ' The leftmost 60 px is the time-label gutter, where dropping is refused.
            If dropPoint.X < 60 Then
                dropInfo.Effects = DragDropEffects.None
                Exit Sub
            End If

            If _dragInfo Is Nothing Then
                If TypeOf dropInfo.Data Is MediaItemViewModel Then
                    _dragInfo = New AutoPlayerInsertItemInfo
                    _dragInfo.ItemType = AutoPlayerInsertItemInfo.ItemTypeEnum.MediaItem
                    Dim media = DirectCast(dropInfo.Data, MediaItemViewModel)
                    ' A media view model with no media item is refused, and _dragInfo is reset so
                    ' the next DragOver classifies the data again.
                    If media.MediaItem Is Nothing Then
                        _dragInfo = Nothing
                        dropInfo.Effects = DragDropEffects.None
                        Exit Sub
                    Else
                        _dragInfo.MediaItemViewModel = media
                    End If
                    _dragInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToInsert
                    dropInfo.Effects = DragDropEffects.Copy
                ElseIf TypeOf dropInfo.Data Is AutoPlayerPlaylistInfo Then
                    _dragInfo = New AutoPlayerInsertItemInfo
                    _dragInfo.ItemType = AutoPlayerInsertItemInfo.ItemTypeEnum.Playlist
                    Dim pl = DirectCast(dropInfo.Data, AutoPlayerPlaylistInfo)
                    _dragInfo.PadFilename = pl.Path
                    _dragInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToInsert
                    dropInfo.Effects = DragDropEffects.Copy
                ElseIf TypeOf dropInfo.Data Is AutoPlayer.AutoPlayerItemViewModel Then
                    ' Dragging an existing item is a move, and its current group is recorded as
                    ' the source.
                    _dragInfo = New AutoPlayerInsertItemInfo
                    Dim item = DirectCast(dropInfo.Data, AutoPlayer.AutoPlayerItemViewModel)
                    _dragInfo.ItemType = AutoPlayerInsertItemInfo.ItemTypeEnum.AutoPlayerItem
                    _dragInfo.APItem = item.Item
                    _dragInfo.SourceGroup = item.Item.ItemGroup
                    _dragInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToMove
                    dropInfo.Effects = DragDropEffects.Move
                Else
                    dropInfo.Effects = DragDropEffects.None
                    Exit Sub
                End If
            End If
            ' Fetched once per drag. For a move the dragged item is passed in; for an insert,
            ' Nothing.
            If _insertPoints Is Nothing Then
                If _dragInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToInsert Then
                    _insertPoints = ViewModel.Context.ScheduleItems.GetInsertItemInfos(Nothing)
                Else
                    _insertPoints = ViewModel.Context.ScheduleItems.GetInsertItemInfos(_dragInfo.APItem)
                End If
            End If

            ' Nearest insert point by absolute difference in seconds. Strict < keeps the earlier
            ' listed point on ties: with sec 181800, points at 180000 and 183600 are both 1800
            ' away and the first wins.
            Dim sec = StartSecondFromCoord(dropInfo.DropPosition)
            Dim nearest As AutoPlayerInsertItemInfo = Nothing
            Dim nearestDistance As Double = Double.MaxValue
            For Each pt In _insertPoints
                Dim distance As Double = Math.Abs(pt.StartTime.TotalSeconds - sec)
                If distance < nearestDistance Then
                    nearestDistance = distance
                    nearest = pt
                End If
            Next

            ' With no insert points nothing is updated, and the effect from classification stays.
            If nearest IsNot Nothing Then
                dropInfo.DropTargetAdorner = DropTargetAdorners.Insert
                dropInfo.Effects = If(_dragInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToMove, DragDropEffects.Move, DragDropEffects.Copy)
                IsDragging = True

                ' The snapped target is stored so Drop inserts or moves to exactly this position.
                _dragInfo.StartTime = nearest.StartTime
                _dragInfo.DestinationGroup = nearest.DestinationGroup
                _dragInfo.IndexInDestinationGroup = nearest.IndexInDestinationGroup

                MoveDragArrows(dropInfo.DropPosition)
                ScrollView(dropPoint)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrows go to the cursor's day column and to the snapped time's row. For example, 181800 mod
    ''' 86400 = 9000 s, which is 9000/86400 × 9600 = 1000 px at 100%, so the top is 985. A cursor
    ''' left of the gutter moves them off-screen to −1000.
    ''' </summary>
    Private Sub MoveDragArrows(position As Point)
        Dim xDay As Double = Math.Floor((position.X - 60) / _dayWidth)

        If xDay < 0 Then
            DragImageLeftLeft = -1000
            DragImageRightLeft = -1000
            Exit Sub
        Else
            DragImageLeftLeft = _dayColumnLefts(xDay) - 50
            DragImageRightLeft = _dayColumnLefts(xDay) + _dayWidth
        End If

        DragImageTop = (_dragInfo.StartTime.TotalSeconds Mod 86400) / 86400 * CanvasHeight - 15
    End Sub

    ''' <summary>
    ''' Scrolls when the cursor is within 30 px of the viewport's top or bottom edge, by the depth
    ''' inside that band. For example, offset 1000 and cursor Y 1010 give 30 − 10 = 20, scrolling to
    ''' 980.
    ''' </summary>
    Private Sub ScrollView(ByRef cursorPoint As Point)
        If IsMoving OrElse IsDragging Then
            Try
                If cursorPoint.Y < MainScrollViewer.VerticalOffset + 30 Then
                    Dim offsetIn As Double = 30 - (cursorPoint.Y - Math.Abs(MainScrollViewer.VerticalOffset))
                    MainScrollViewer.ScrollToVerticalOffset(MainScrollViewer.VerticalOffset - offsetIn)
                ElseIf cursorPoint.Y > MainScrollViewer.VerticalOffset + MainScrollViewer.ActualHeight - 30 Then
                    Dim offsetIn As Double = cursorPoint.Y - Math.Abs(MainScrollViewer.VerticalOffset) - (MainScrollViewer.ActualHeight - 30)
                    MainScrollViewer.ScrollToVerticalOffset(MainScrollViewer.VerticalOffset + offsetIn)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub APTimeView_PreviewDragLeave(sender As Object, e As DragEventArgs) Handles Me.PreviewDragLeave
        ' Only the flag is cleared; _dragInfo and _insertPoints remain, so re-entering continues
        ' the same drag.
        IsDragging = False
    End Sub

    ''' <summary>
    ''' State is cleared only after the insert or move finishes, because InsertOrMoveItemAsync reads
    ''' _dragInfo.
    ''' </summary>
    Private Async Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If dropInfo IsNot Nothing AndAlso dropInfo.Data IsNot Nothing Then
            IsDragging = False

            Await InsertOrMoveItemAsync(_dragInfo)

            _insertPoints = Nothing
            _dragInfo = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Performs the schedule change and selects the resulting item. Move failures are shown in a
    ''' warning box and leave nothing selected; a Nothing result also changes no selection.
    ''' </summary>
    Private Async Function InsertOrMoveItemAsync(dragItem As AutoPlayerInsertItemInfo) As Task
        Dim newitem As AutoPlayerItem = Nothing
        If dragItem.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToInsert Then
            newitem = Await ViewModel.Context.ScheduleItems.AddItemAsync(dragItem)
        ElseIf dragItem.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToMove Then
            Try
                newitem = Await ViewModel.Context.ScheduleItems.MoveItemAsync(dragItem)
            Catch ex As Exception
                MessageBox.Show(ex.Message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End If

        If newitem IsNot Nothing Then
            DeselectAllItems(newitem)
            newitem.IsSelected = True
            ViewModel.SelectedItemViewModel = ViewModel.ItemViewModels _
                .Where(Function(vm) vm.Item Is newitem) _
                .FirstOrDefault()
        End If
    End Function

    ''' <summary>
    ''' Deselects every item view model except the one wrapping except, compared by reference.
    ''' </summary>
    Private Sub DeselectAllItems(except As AutoPlayerItem)
        For Each it In ViewModel.ItemViewModels
            If Not Object.ReferenceEquals(it.Item, except) Then
                it.IsSelected = False
            End If
        Next
    End Sub
#End Region

#Region "Item behaviour"
    ''' <summary>
    ''' Puts the item's start one third of the way down the viewport. For example, 06:00 at 100%
    ''' with a 600 px viewport gives 0.25 × 9600 − 200 = 2200, limited by ToRange to the scrollable
    ''' range.
    ''' </summary>
    Public Sub ScrollToItem(item As AutoPlayerItem)
        If item IsNot Nothing Then
            Dim seconds = ToRange(item.StartTime.SecondsFromMidnight, 0, 86400) / 86400
            MainScrollViewer.ScrollToVerticalOffset(
                ToRange((CanvasHeight * seconds) - (MainScrollViewer.ActualHeight / 3), 0, MainCanvas.Height - MainScrollViewer.ActualHeight))
        End If
    End Sub

    Public ReadOnly Property DeleteItemCommand As DelegateCommand = _
        New DelegateCommand(AddressOf DeleteSelectedItem, AddressOf CanDeleteSelectedItem)
    ''' <summary>
    ''' Refused for items in the group the engine is currently playing.
    ''' </summary>
    Private Function CanDeleteSelectedItem() As Boolean
        Return ViewModel?.SelectedItemViewModel?.Item?.StartTime IsNot Nothing _
            AndAlso ViewModel.SelectedItemViewModel.Item.ItemGroup IsNot ViewModel.Context.AutoPlayerEngine.CurrentItem?.ItemGroup
    End Function
    ''' <summary>
    ''' Removes only after the user confirms; rectangles update through the engine's group
    ''' callbacks.
    ''' </summary>
    Private Sub DeleteSelectedItem()
        If ViewModel.SelectedItemViewModel?.Item IsNot Nothing Then
            If MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.AreYouSureYouWantToDeleteValueQuestionText,
                                             ViewModel.SelectedItemViewModel.Title),
                               GetApplicationTitle(),
                               MessageBoxButton.YesNo,
                               MessageBoxImage.Question) = MessageBoxResult.Yes Then
                ViewModel.Context.ScheduleItems.RemoveItem(ViewModel.SelectedItemViewModel.Item)
            End If
        End If
    End Sub

    Public ReadOnly Property EditItemCommand As DelegateCommand = _
        New DelegateCommand(AddressOf EditSelectedItem, AddressOf CanEditItem)
    ''' <summary>
    ''' Only the first item of a group (IndexInGroup 0) that is not playing can be edited.
    ''' </summary>
    Private Function CanEditItem() As Boolean
        Return ViewModel?.SelectedItemViewModel?.Item?.StartTime IsNot Nothing _
            AndAlso ViewModel.SelectedItemViewModel.Item.StartTime.IndexInGroup = 0 _
            AndAlso ViewModel.SelectedItemViewModel.Item.PlayedStatus <> AutoPlayerItem.ItemPlayStateEnum.Playing
    End Function
    ''' <summary>
    ''' The dialog edits a clone, so cancelling leaves the live item untouched. On OK the chosen
    ''' day, hour and minute become a week second; for example, day index 3 at 14:30 gives 259200 +
    ''' 50400 + 1800 = 311400. That value is written to the live item and then a move is requested
    ''' with no destination group.
    ''' </summary>
    Public Async Sub EditSelectedItem()
        Dim insertItemInfo As AutoPlayerInsertItemInfo
        Dim dlg As New APItemPropertiesWindow(ViewModel.Context) With {.Owner = FindParent(Of Window)(Me)}

        dlg.Item = ViewModel.SelectedItemViewModel?.Item.Clone()
        CenterOverElement(dlg, Me)

        If dlg.ShowDialog() Then
            Dim pt = TimeSpan.FromSeconds((dlg.Days.IndexOf(dlg.SelectedDay) * 86400) + (dlg.SelectedHour * 3600) + (dlg.SelectedMinute * 60))
            ViewModel.SelectedItemViewModel.Item.StartTime.SecondInWeek = pt.TotalSeconds
            insertItemInfo = New AutoPlayerInsertItemInfo
            insertItemInfo.Action = AutoPlayerInsertItemInfo.DragActionEnum.DragToMove
            insertItemInfo.APItem = ViewModel.SelectedItemViewModel.Item
            insertItemInfo.StartTime = pt
            insertItemInfo.DestinationGroup = Nothing
            insertItemInfo.SourceGroup = ViewModel.SelectedItemViewModel.Item.ItemGroup
            insertItemInfo.ItemType = AutoPlayerInsertItemInfo.ItemTypeEnum.AutoPlayerItem
            ' This second assignment replaces the earlier one, so the source group passed on is
            ' the clone's group.
            insertItemInfo.SourceGroup = dlg.Item.ItemGroup

            Try
                Await ViewModel.Context.ScheduleItems.MoveItemAsync(insertItemInfo)
            Catch ex As Exception
                MessageBox.Show(ex.Message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Playback callbacks with empty bodies follow; this view reacts only to group added, changed
    ''' and removed.
    ''' </summary>
    Public Sub EngineItemStarted(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemStarted
    End Sub

    Public Sub EngineItemPaused(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemPaused
    End Sub

    Public Sub EngineItemEnded(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemEnded
    End Sub

    Public Sub EnginePadListAdded(item As Object) Implements IAutoPlayerEngineCallback.EnginePadListAdded
    End Sub

    Public Sub EnginePositionChanged() Implements IAutoPlayerEngineCallback.EnginePositionChanged
    End Sub

    Public Sub EngineLevelsChanged(levels As AutoPlayerEngine.LevelChangedEventArgs) Implements IAutoPlayerEngineCallback.EngineLevelsChanged
    End Sub

    ''' <summary>
    ''' A group change may alter which item is first or playing, so Edit's enabled state is
    ''' re-evaluated.
    ''' </summary>
    Public Sub ItemGroupChanged(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupChanged
        UpdateItemRectangles(group)
        EditItemCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Only the group's rectangles are dropped; selection and commands are left alone.
    ''' </summary>
    Public Sub ItemGroupRemoved(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupRemoved
        Dim rects = Rectangles.Where(Function(r) r.ItemViewModel?.Item.ItemGroup Is group).ToList
        For Each r In rects
            Rectangles.Remove(r)
        Next
    End Sub

    Public Sub ItemGroupAdded(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupAdded
        UpdateItemRectangles(group)
        EditItemCommand.RaiseCanExecuteChanged()
    End Sub

    Public Sub PlaylistCreated() Implements IAutoPlayerEngineCallback.PlaylistCreated
    End Sub

    Public Sub PlaylistDeleted() Implements IAutoPlayerEngineCallback.PlaylistDeleted
    End Sub

    Public Sub PlaylistRenamed() Implements IAutoPlayerEngineCallback.PlaylistRenamed
    End Sub

    Public Sub EngineListItemStarted(e As AutoPlayerEngine.PlayListItemEventArgs) Implements IAutoPlayerEngineCallback.EngineListItemStarted
    End Sub

    ''' <summary>
    ''' Finds a selected item across all groups. Exit For only leaves the inner loop, so a later
    ''' group's selected item replaces an earlier one. It is used only as a presence check; the edit
    ''' acts on SelectedItemViewModel.
    ''' </summary>
    Private Sub ItemsControl_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim it As AutoPlayerItem = Nothing
        For Each group In ViewModel.Context.ScheduleItems.Groups
            For Each item In group.Items
                If item.IsSelected Then
                    it = item
                    Exit For
                End If
            Next
        Next
        If it IsNot Nothing AndAlso EditItemCommand.CanExecute() Then
            EditItemCommand.Execute()
        End If
    End Sub
End Class
