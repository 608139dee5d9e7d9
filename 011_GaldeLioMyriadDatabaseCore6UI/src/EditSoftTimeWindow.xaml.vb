' A modal WPF dialog for editing a time of day and an early duration, both held as TimeSpan fields
' of an EditSoftTimeWindowParams object. The shared Show functions turn each TimeSpan into a
' DateTime on DateTime.MinValue's date. They then build and show the window on the application
' dispatcher, and on OK write each value's TimeOfDay back into the params. Inside the window,
' SelectedTime, SelectedHour and SelectedDateTime mirror one another: setting one updates the
' other backing fields and raises a notification for each. Loaded attaches a selection listener to
' the time control's template list, and Unloaded removes it.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports Xceed.Wpf.Toolkit
Imports Xceed.Wpf.Toolkit.Primitives

Public Class EditSoftTimeWindow
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given name, so each name passed must match a property name
    ''' exactly for listeners to refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The background hook is installed only when the dark theme is active.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' Told about OK and Cancel clicks by the button handlers below.
    ''' </summary>
    Private ReadOnly _WindowWatcher As WindowWatcher = New WindowWatcher(Me)

    Private _DialogTitle As String = ""

    ''' <summary>
    ''' Both fields are read before the dialog opens and overwritten only when the user confirms.
    ''' </summary>
    Public Class EditSoftTimeWindowParams
        Public SelectedTime As TimeSpan
        Public EarlyDuration As TimeSpan
    End Class

    Public Shared Function Show(ByVal params As EditSoftTimeWindowParams,
                                Optional ByVal promptText As String = "",
                                Optional dialogTitle As String = Nothing) As Boolean
        ' Passes Nothing as the element, so the window is centred without an element to centre
        ' over.
        Return Show(Nothing, params, promptText, dialogTitle)
    End Function

    Public Shared Function Show(ByVal centerOverElement As FrameworkElement,
                                ByVal params As EditSoftTimeWindowParams,
                                Optional ByVal promptText As String = "",
                                Optional dialogTitle As String = Nothing) As Boolean
        ' A null params object returns False without showing any window.
        If params Is Nothing Then
            Return False
        Else
            If String.IsNullOrWhiteSpace(dialogTitle) Then
                dialogTitle = My.Resources.DatabaseResources.EditSoftTimeText
            End If
            ' Adding a span to MinValue gives day one with that time, e.g. 01:30 becomes
            ' 0001-01-01 01:30; a span of a day or more spills into the date and is dropped by
            ' TimeOfDay on return, so 1.02:00 comes back as 02:00.
            Dim timeResult As DateTime = DateTime.MinValue.Add(params.SelectedTime)
            Dim earlyDuration As DateTime = DateTime.MinValue.Add(params.EarlyDuration)
            ' Invoke runs the lambda synchronously on the UI thread, so Show can be called from
            ' any thread, and the captured locals written inside are read after it returns.
            If Application.Current.Dispatcher.Invoke(Function()
                                                         Dim wind As EditSoftTimeWindow = New EditSoftTimeWindow
                                                         Dim res As Boolean = False
                                                         Using New HelperWpf.WindowCenterer(wind, centerOverElement)

                                                             With wind
                                                                 .TimeControl.Format = DateTimeFormat.Custom
                                                                 ' Adds milliseconds to the culture's long time
                                                                 ' pattern, e.g. HH:mm:ss becomes HH:mm:ss.fff and
                                                                 ' shows 14:05:09.250.
                                                                 .TimeControl.FormatString = CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern & ".fff"
                                                                 ' An empty prompt keeps the default resource text
                                                                 ' set by the field initialiser.
                                                                 If promptText > "" Then
                                                                     .PromptText = promptText
                                                                 End If
                                                                 ' This setter also fills SelectedTime and
                                                                 ' SelectedHour.
                                                                 .SelectedDateTime = timeResult
                                                                 .EarlyDurationDateTime = earlyDuration
                                                                 .DialogTitle = dialogTitle
                                                                 ' Assigned after the time values, so hour edits made
                                                                 ' while the dialog is open keep the current minutes
                                                                 ' (see SelectedHour).
                                                                 .Parameters = params
                                                                 .Topmost = True
                                                                 .ShowDialog()
                                                                 ' DialogResult is nullable; Nothing or False both
                                                                 ' leave res False.
                                                                 If .DialogResult Then
                                                                     timeResult = .SelectedDateTime
                                                                     earlyDuration = .EarlyDurationDateTime

                                                                     res = True
                                                                 End If

                                                             End With
                                                         End Using
                                                         wind.Close()
                                                         Return res
                                                     End Function) Then
                ' TimeOfDay strips the placeholder date, returning plain spans to the caller.
                params.SelectedTime = timeResult.TimeOfDay
                params.EarlyDuration = earlyDuration.TimeOfDay
                Return True
            Else
                Return False
            End If

        End If
    End Function

    Public Property DialogTitle() As String
        Get
            Return _DialogTitle
        End Get
        Set(value As String)
            ' The equality guard avoids raising notifications when the value has not changed.
            If _DialogTitle Is Nothing OrElse Not _DialogTitle.Equals(value) Then
                _DialogTitle = value
                NotifyPropertyChanged("DialogTitle")
            End If
        End Set
    End Property

    Private _PromptText As String = My.Resources.DatabaseResources.EditSoftTimeText

    Public Property PromptText() As String
        Get
            Return _PromptText
        End Get
        Set(value As String)
            If _PromptText Is Nothing OrElse Not _PromptText.Equals(value) Then
                _PromptText = value
                NotifyPropertyChanged("PromptText")
                ' HasPromptText is derived from the prompt text, so it is announced too.
                NotifyPropertyChanged("HasPromptText")
            End If
        End Set
    End Property

    Public ReadOnly Property HasPromptText() As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(_PromptText)
        End Get
    End Property

    Private _SelectedTime As DateTime
    Private _SelectedHour As Integer
    Private _SelectedDateTime As DateTime
    Public Property SelectedTime() As DateTime
        Get
            Return _SelectedTime
        End Get
        Set(value As DateTime)
            If Not _SelectedTime.Equals(value) Then
                _SelectedTime = value
                NotifyPropertyChanged("SelectedTime")
                ' Rebases onto MinValue's date keeping only time-of-day ticks, so 09:15 on any
                ' date becomes 09:15 on day one.
                _SelectedDateTime = DateTime.MinValue.AddTicks(_SelectedTime.TimeOfDay.Ticks)
                NotifyPropertyChanged("SelectedDateTime")
                _SelectedHour = _SelectedTime.Hour
                NotifyPropertyChanged("SelectedHour")
            End If
        End Set
    End Property

    Public Property SelectedHour() As Integer
        Get
            Return _SelectedHour
        End Get
        Set(value As Integer)
            If Not _SelectedHour.Equals(value) Then
                _SelectedHour = value
                NotifyPropertyChanged("SelectedHour")
                ' An hour value of 24 or more rolls into the next day of the result.
                Dim h = DateTime.MinValue.AddHours(value)
                If _Parameters IsNot Nothing Then
                    '' +  Hours setting should be on minute offsets only - not full time
                    _SelectedTime = h.AddMinutes(_SelectedTime.Minute)
                Else
                    ' Without parameters the time becomes the whole hour, e.g. hour 7 gives
                    ' 07:00:00. With parameters, hour 7 over 09:42:30 gives 07:42:00, because
                    ' seconds and milliseconds are dropped.
                    _SelectedTime = h
                End If
                NotifyPropertyChanged("SelectedTime")
                _SelectedDateTime = DateTime.MinValue.AddTicks(_SelectedTime.TimeOfDay.Ticks)
                NotifyPropertyChanged("SelectedDateTime")
            End If
        End Set
    End Property

    Public Property SelectedDateTime() As DateTime
        Get
            Return _SelectedDateTime
        End Get
        Set(value As DateTime)
            If Not _SelectedDateTime.Equals(value) Then
                _SelectedDateTime = value
                NotifyPropertyChanged("SelectedDateTime")
                ' Unlike the SelectedTime setter, the value is stored as given, date included.
                _SelectedTime = value
                NotifyPropertyChanged("SelectedTime")
                _SelectedHour = value.Hour
                NotifyPropertyChanged("SelectedHour")
            End If
        End Set
    End Property

    Private _EarlyDurationDateTime As DateTime
    Public Property EarlyDurationDateTime() As DateTime
        Get
            Return _EarlyDurationDateTime
        End Get
        Set(value As DateTime)
            ' Independent of the selected-time fields; changing it notifies only itself.
            If Not _EarlyDurationDateTime.Equals(value) Then
                _EarlyDurationDateTime = value
                NotifyPropertyChanged("EarlyDurationDateTime")
            End If
        End Set
    End Property

    Private _Parameters As EditSoftTimeWindowParams

    Public Property Parameters() As EditSoftTimeWindowParams
        Get
            Return _Parameters
        End Get
        Set(value As EditSoftTimeWindowParams)
            ' The params class does not override Equals, so this compares references.
            If _Parameters Is Nothing OrElse
                Not _Parameters.Equals(value) Then
                _Parameters = value
                NotifyPropertyChanged("Parameters")
            End If
        End Set
    End Property

    Private Sub OkButton_Click(sender As Object,
                               e As RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult on a modal window closes it and makes Show report True.
        DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object,
                                   e As RoutedEventArgs) Handles CancelButton.Click
        ' DialogResult is not set here, so Show reports False once the window closes.
        _WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub EditSoftTimeWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' Makes WPF formatting inside the window use the thread's current culture.
        Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        ' Relies on the time control's template containing a ListBox named PART_TimeListItems.
        Dim listItems As ListBox = DirectCast(TimeControl.Template.FindName("PART_TimeListItems", TimeControl), ListBox)
        AddHandler listItems.SelectionChanged, AddressOf TimeListSelectionChanged
    End Sub

    Private Sub TimeListSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim item As TimeItem = TryCast(CType(sender, ListBox).SelectedItem, TimeItem)
        If item IsNot Nothing Then
            ' Keeps the selected value's date and swaps in the picked item's time, e.g. item 10:30
            ' gives 0001-01-01 10:30.
            TimeControl.Value = SelectedDateTime.Date + item.Time
        End If
    End Sub

    Private Sub EditSoftTimeWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Unloaded
        Dim listItems As ListBox = DirectCast(TimeControl.Template.FindName("PART_TimeListItems", TimeControl), ListBox)
        ' Detaches the same handler added in Loaded, so the template list stops calling into this
        ' window.
        RemoveHandler listItems.SelectionChanged, AddressOf TimeListSelectionChanged
    End Sub
End Class
