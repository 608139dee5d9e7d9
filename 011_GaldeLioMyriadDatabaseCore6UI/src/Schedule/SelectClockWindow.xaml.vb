' Dialog in which the user chooses how to get a clock for one station: manually, from an existing
' clock, or as a new clock. The constructor stores the database and station id; LoadClocks then
' fills the existing-clock list and preselects a recommended clock. Every public property raises
' PropertyChanged when assigned a new value, so XAML bindings stay in step. OK checks that an
' existing clock is chosen when that mode is active, then sets DialogResult; double-clicking a row
' acts as OK. The choice is left in ClockSelectionType and SelectedClock.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI


Namespace Schedule

Partial Public Class SelectClockWindow
   Implements System.ComponentModel.INotifyPropertyChanged

   Dim _WindowWatcher As New WindowWatcher(Me)
   Dim _MyriadDatabase As MyriadDatabase
   ''' <summary>
   ''' Station whose clocks LoadClocks reads.
   ''' </summary>
   Dim _StationId As Integer = 0

   Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
   End Sub

   ''' <summary>
   ''' One row of the existing-clock list. Recommended holds marker text for the recommended clock
   ''' only and stays Nothing for the others.
   ''' </summary>
   Class ClockItem
      Public Property ClockReference As Integer
      Public Property ClockName As String
      Public Property Recommended As String
   End Class

   Public Enum ClockSelectionTypeEnum
      Manual
      ExistingClock
      NewClock
   End Enum

   Dim _AvailableClocks As List(Of ClockItem)
   ''' <summary>
   ''' Starts as ExistingClock, so the OK check for a selected clock applies unless the user
   ''' switches mode.
   ''' </summary>
   Dim _ClockSelectionType As ClockSelectionTypeEnum = ClockSelectionTypeEnum.ExistingClock
   Dim _SelectedClock As ClockItem

   Dim _DestinationHourDateTimeUtc As Date?

   Public Property MyriadDatabase As MyriadDatabase
      Get
         Return _MyriadDatabase
      End Get
      Set(value As MyriadDatabase)
         If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
            _MyriadDatabase = value
            NotifyPropertyChanged("MyriadDatabase")
         End If
      End Set
   End Property

   Public Property AvailableClocks As List(Of ClockItem)
      Get
         Return _AvailableClocks
      End Get
      Set(value As List(Of ClockItem))
         ' List equality is by reference, so assigning a new list with the same contents still
         ' replaces it and notifies.
         If _AvailableClocks Is Nothing OrElse Not _AvailableClocks.Equals(value) Then
            _AvailableClocks = value
            NotifyPropertyChanged("AvailableClocks")
         End If
      End Set
   End Property

   Public Property ClockSelectionType As ClockSelectionTypeEnum
      Get
         Return _ClockSelectionType
      End Get
      Set(value As ClockSelectionTypeEnum)
         If Not _ClockSelectionType.Equals(value) Then
            _ClockSelectionType = value
            NotifyPropertyChanged("ClockSelectionType")
         End If
      End Set
   End Property

   Public Property SelectedClock As ClockItem
      Get
         Return _SelectedClock
      End Get
      Set(value As ClockItem)
         ' ClockItem does not override Equals, so this compares references and not reference
         ' numbers.
         If _SelectedClock Is Nothing OrElse Not _SelectedClock.Equals(value) Then
            _SelectedClock = value
            NotifyPropertyChanged("SelectedClock")
         End If
      End Set
   End Property

   Public Property DestinationHourDateTimeUtc As Date?
      Get
         Return _DestinationHourDateTimeUtc
      End Get
      Set(value As Date?)
         ' Also raises the caption notification because DestinationDateTimeLocalCaption is derived
         ' from this value.
         If Not _DestinationHourDateTimeUtc.HasValue OrElse Not _DestinationHourDateTimeUtc.Equals(value) Then
            _DestinationHourDateTimeUtc = value
            NotifyPropertyChanged("DestinationHourDateTimeUtc")
            NotifyPropertyChanged("DestinationDateTimeLocalCaption")
         End If
      End Set
   End Property

   Public ReadOnly Property DestinationDateTimeLocalCaption As String
      Get
         ' "f" gives the long date with short time in the current culture, after UTC-to-local
         ' conversion; e.g. 14:00 UTC shows as 15:00 on a machine at UTC+1.
         Return If(_DestinationHourDateTimeUtc.HasValue, _DestinationHourDateTimeUtc.Value.ToLocalTime.ToString("f"), Nothing)
      End Get
   End Property

   Public ReadOnly Property HasDestinationHourDateTimeUtc As Boolean
      Get
         Return _DestinationHourDateTimeUtc.HasValue
      End Get
   End Property

   ''' <summary>
   ''' Fills AvailableClocks and preselects a clock for _StationId. Any exception while reading is
   ''' shown to the user, and both properties then keep their earlier values because they are only assigned
   ''' after the whole read completes.
   ''' </summary>
   Public Sub LoadClocks(recommendedClockReference As Integer)
      Using conn = _MyriadDatabase.GetNewDbConnection(False)
         ' Ordering by name makes the list alphabetical, so the FirstOrDefault fallback below
         ' picks the alphabetically first clock.
         Using cmd As New SqlCommand("SELECT ClockReference,ClockName FROM Clocks WHERE StationId=@StationId ORDER BY ClockName", conn)
            cmd.Parameters.AddWithValue("@StationId", _StationId)
            Dim clocks As New List(Of ClockItem)
            Dim recommendedClock As ClockItem = Nothing
            Try
               Using reader = DatabaseMethods.ExecuteReaderRetry(cmd, 5, 250)
                  While reader.Read
                     Dim item As New ClockItem With {
                        .ClockReference = DatabaseMethods.SafeItem(Of Integer)(reader, "ClockReference", 0),
                        .ClockName = DatabaseMethods.SafeItem(reader, "ClockName", "")}
                     ' If several rows match, the last one becomes the preselection.
                     If item.ClockReference.Equals(recommendedClockReference) Then
                        item.Recommended = Localisation.My.Resources.GeneralResources.RecommendedWithBracketsText
                        recommendedClock = item
                     End If
                     clocks.Add(item)
                  End While
               End Using
               AvailableClocks = clocks
               ' With no recommended match, the first clock is chosen; an empty list leaves
               ' SelectedClock Nothing, which OK then rejects in ExistingClock mode.
               SelectedClock = If(recommendedClock, clocks.FirstOrDefault)
            Catch ex As Exception
               System.Windows.MessageBox.Show(ex.Message, GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
         End Using
      End Using
   End Sub

   ''' <summary>
   ''' The station id and database are both set here, so LoadClocks can be called as soon as
   ''' construction finishes.
   ''' </summary>
   Public Sub New(ByVal database As MyriadDatabase, stationId As Integer)
      InitializeComponent()

      '' Add any initialization after the InitializeComponent() call.

      _StationId = stationId
      Me.MyriadDatabase = database
   End Sub

   Protected Overrides Sub OnSourceInitialized(e As EventArgs)
      MyBase.OnSourceInitialized(e)
      ' Runs in OnSourceInitialized because the native window handle exists by then.
      If TelerikMethods.Current.IsDarkTheme Then
         BackgroundColourManager.HookWindowForBackground(Me)
      End If
   End Sub

   Private Sub Me_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
      ' WPF formats bound dates and numbers as en-US unless Language is set, so this applies the
      ' thread's culture.
      Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
   End Sub

   Private Sub CancelButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
      _WindowWatcher.UserClickedCancel()
   End Sub

   Private Sub OkButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles OkButton.Click
      _WindowWatcher.UserClickedOk()

      ' Only the existing-clock mode needs a selection; Manual and NewClock pass straight through.
      If ClockSelectionType = ClockSelectionTypeEnum.ExistingClock AndAlso SelectedClock Is Nothing Then
         System.Windows.MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectAnExistingClockToUseText, GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
         Return
      End If

      Me.OkButton.IsEnabled = False
      Me.OkButton.IsEnabled = True

      ' Setting DialogResult closes a window shown with ShowDialog and returns True to the caller.
      Me.DialogResult = True
   End Sub

   Private Sub ExistingClocksGridView_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ExistingClocksGridView.MouseDoubleClick
      Dim radGridView = TryCast(sender, Telerik.Windows.Controls.RadGridView)
      ' A double-click only counts as OK when a row is selected; the handler's arguments are
      ' unused, so Nothing is passed.
      If radGridView IsNot Nothing AndAlso radGridView.SelectedItem IsNot Nothing Then
         Me.OkButton_Click(Nothing, Nothing)
      End If
   End Sub


End Class
End Namespace
