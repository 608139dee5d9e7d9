' Dialog that shows one auto-player item's title, start time and duration and offers day, hour and
' minute pickers. The constructor keeps the context, and the caller then sets Item before the
' window loads. Loading then fills the day list from the context's day infos and the 0–23 and 0–59
' lists, and preselects them from the item's start time. Every bindable property raises
' PropertyChanged when its value changes. The OK and Cancel buttons set DialogResult, which closes
' the window when it was opened with ShowDialog.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.Common6.UI

''' <summary>
''' Interaction logic for APItemPropertiesWindow.xaml
''' </summary>
Partial Public Class APItemPropertiesWindow

	Implements System.ComponentModel.INotifyPropertyChanged
	''' <summary>
	''' Supplies DayInfos when the window loads.
	''' </summary>
	Private _context As AutoPlayerContext

	Private _item As AutoPlayerItem

#Region "INotifyPropertyChanged Methods"

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
	End Sub

#End Region

	Public Sub New(context As AutoPlayerContext)
		MyBase.New()
		InitializeComponent()

		Me._context = context

	End Sub

	''' <summary>
	''' Loaded reads Item.StartTime, so Item must be set before the window is shown.
	''' </summary>
	Public Property Item As AutoPlayerItem
		Get
			Return Me._item
		End Get
		Set
			If Me._item Is Nothing OrElse Not Me._item.Equals(Value) Then
				Me._item = Value
				NotifyPropertyChanged("Item")
				NotifyPropertyChanged("ItemTitle")
				NotifyPropertyChanged("ArtistIsVisible")
				NotifyPropertyChanged("MediaIdIsVisible")

				' Only single items show the artist separately, because other item types fold the
				' artist into ItemTitle.
				Me.ArtistIsVisible = (Me._item.Type = AutoPlayerItem.ItemTypeEnum.SingleItem)

			End If
		End Set
	End Property

	Public ReadOnly Property ItemTitle As String
		Get
			If Me.Item Is Nothing Then
				Return Nothing
			ElseIf Me.Item.Type = AutoPlayerItem.ItemTypeEnum.SingleItem Then
				Return Item.Title
			Else
				' For example, a non-single item titled "Drive" with artist "Jo" shows as "Drive
				' (Jo)".
				Return String.Format("{0} ({1})", Item.Title, Item.Artist)
			End If
		End Get
	End Property

	Private _ArtistIsVisible As Boolean
	Public Property ArtistIsVisible As Boolean
		Get
			Return Me._ArtistIsVisible
		End Get
		Set
			If Not Me._ArtistIsVisible.Equals(Value) Then
				Me._ArtistIsVisible = Value
				NotifyPropertyChanged("ArtistIsVisible")
			End If
		End Set
	End Property

	Private _MediaIdIsVisible As Boolean
	Public Property MediaIdIsVisible As Boolean
		Get
			Return Me._MediaIdIsVisible
		End Get
		Set
			If Not Me._MediaIdIsVisible.Equals(Value) Then
				Me._MediaIdIsVisible = Value
				NotifyPropertyChanged("MediaIdIsVisible")
			End If
		End Set
	End Property

	Public ReadOnly Property ItemStartTime As String
		Get
			If Me.Item IsNot Nothing Then
				' The day name comes first, then the start time's own text, separated by a space.
				Return String.Format("{0} {1}", Me.Item.StartTime.DayOfWeekString, Me.Item.StartTime.ToString())
			End If
			Return Nothing
		End Get
	End Property

	Public ReadOnly Property ItemDuration As String
		Get
			If Me.Item IsNot Nothing Then
				' The duration goes through RoundUpToSecond before it is turned into text.
				Return RoundUpToSecond(Me.Item.Duration).ToString()
			End If
			Return Nothing
		End Get
	End Property

	Private Sub APItemPropertiesWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

		' Strips the window's control boxes. The icon is then taken from the owner or, when there
		' is none, from the nearest parent Window. If neither exists, the default icon stays.
		HelperWpf.RemoveWindowControlBoxes(Me)

		Dim mainWindow As System.Windows.Window = Me.Owner
		If mainWindow Is Nothing Then
			mainWindow = HelperWpf.FindParent(Of Window)(Me)
		End If
		If mainWindow IsNot Nothing Then
			Me.Icon = mainWindow.Icon
		End If

		' Fixed ranges: hours 0 to 23 and minutes 0 to 59, matching the values read from the start
		' time below.
		Me.Hours = New List(Of Integer)(Linq.Enumerable.Range(0, 24))
		Me.Minutes = New List(Of Integer)(Linq.Enumerable.Range(0, 60))
		Dim di = Me._context.DayInfos
		' The day list takes its order from the context's DayInfos.
		Me.Days = di.Select(Function(d) d.DayOfWeek).ToList()
		' Picks the list entry whose position equals the start time's DayOfWeek value. For
		' example, a DayOfWeek of 2 selects Days(2), whatever day sits at that position.
		Me.SelectedDay = Me.Days(Me.Item.StartTime.DayOfWeek)
		' Hour and minute come from the start time's inner StartTime span, so they fall inside the
		' Hours and Minutes lists.
		Me.SelectedHour = Me.Item.StartTime.StartTime.Hours
		Me.SelectedMinute = Me.Item.StartTime.StartTime.Minutes

	End Sub

	Private Sub ThisWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles ThisWindow.Loaded
		Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

		HelperWpf.RemoveWindowControlBoxes(Me)
	End Sub


	Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
		' Setting DialogResult closes a window opened with ShowDialog and returns False to the
		' caller.
		Me.DialogResult = False
	End Sub

	Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
		Me.DialogResult = True
	End Sub

	Private _Days As List(Of DayOfWeek)
	Public Property Days As List(Of DayOfWeek)
		Get
			Return Me._Days
		End Get
		Set(value As List(Of DayOfWeek))
			If Me._Days Is Nothing OrElse Not Me._Days.Equals(value) Then
				Me._Days = value
				NotifyPropertyChanged("Days")
			End If
		End Set
	End Property

	Private _Hours As List(Of Integer)
	Public Property Hours As List(Of Integer)
		Get
			Return Me._Hours
		End Get
		Set(value As List(Of Integer))
			If Me._Hours Is Nothing OrElse Not Me._Hours.Equals(value) Then
				Me._Hours = value
				NotifyPropertyChanged("Hours")
			End If
		End Set
	End Property

	Private _Minutes As List(Of Integer)
	Public Property Minutes As List(Of Integer)
		Get
			Return Me._Minutes
		End Get
		Set(value As List(Of Integer))
			If Me._Minutes Is Nothing OrElse Not Me._Minutes.Equals(value) Then
				Me._Minutes = value
				NotifyPropertyChanged("Minutes")
			End If
		End Set
	End Property

	Private _SelectedDay As DayOfWeek
	Public Property SelectedDay As DayOfWeek
		Get
			Return Me._SelectedDay
		End Get
		Set(value As DayOfWeek)
			If Not Me._SelectedDay.Equals(value) Then
				Me._SelectedDay = value
				NotifyPropertyChanged("SelectedDay")
			End If
		End Set
	End Property

	Private _SelectedHour As Integer
	Public Property SelectedHour As Integer
		Get
			Return Me._SelectedHour
		End Get
		Set(value As Integer)
			If Not Me._SelectedHour.Equals(value) Then
				Me._SelectedHour = value
				NotifyPropertyChanged("SelectedHour")
			End If
		End Set
	End Property

	Private _SelectedMinute As Integer
	Public Property SelectedMinute As Integer
		Get
			Return Me._SelectedMinute
		End Get
		Set(value As Integer)
			If Not Me._SelectedMinute.Equals(value) Then
				Me._SelectedMinute = value
				NotifyPropertyChanged("SelectedMinute")
			End If
		End Set
	End Property

	Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
		MyBase.OnSourceInitialized(e)
		' Runs after the native window exists, and hooks the background only when the dark theme
		' is active.
		If TelerikMethods.Current.IsDarkTheme Then
			BackgroundColourManager.HookWindowForBackground(Me)
		End If
	End Sub

End Class
