' Dialog that edits one hardware line assignment: the user picks a device connection, then a line
' on that device, and the line's type flags narrow the assignment types that can be chosen.
' Choosing a type replaces the assignment's action object and carries the old settings over
' through its Xml. Properties raise PropertyChanged so the XAML bindings refresh. A flag set
' inside the LineAssignment setter stops the line handler from auto-selecting a sub-type while
' bindings are still updating. OK closes the dialog only when the assignment reports itself valid.
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6.UI
Imports System.Windows

Namespace Hardware

  Public Class HWLineAssignmentWindow
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Raises the event that the XAML bindings listen to for the named property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Given this window, and told whether the user closed it with OK or Cancel.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New Common6.Metrics.WindowWatcher(Me)
    ''' <summary>
    ''' One combo item for every LineAssignmentTypeEnum value, sorted and built once in the
    ''' constructor; it is the source that each line selection filters.
    ''' </summary>
    Private _AllLineAssignments As List(Of EnumComboItem)
    Private _ValidLineAssignments As List(Of EnumComboItem)

    Private _DeviceConnections As ObservableCollection(Of HardwareManagerBase.DeviceConnection)
    ''' <summary>
    ''' True only while the LineAssignment setter raises its notifications, which can fire the line
    ''' selection handler.
    ''' </summary>
    Private _SettingLineAssignment As Boolean = False
    Private _LineAssignment As HardwareManagerBase.LineAssignment


    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property ValidLineAssignments As List(Of EnumComboItem)
      Get
        Return _ValidLineAssignments
      End Get
      Set(value As List(Of EnumComboItem))
        ' Equals is used, so assigning the same list does nothing; assigning Nothing when the
        ' field is already Nothing still raises the event.
        If _ValidLineAssignments Is Nothing OrElse Not _ValidLineAssignments.Equals(value) Then
          _ValidLineAssignments = value
          NotifyPropertyChanged("ValidLineAssignments")
        End If
      End Set
    End Property

    Public Property DeviceConnections As ObservableCollection(Of HardwareManagerBase.DeviceConnection)
      Get
        Return _DeviceConnections
      End Get
      Set(value As ObservableCollection(Of HardwareManagerBase.DeviceConnection))
        If _DeviceConnections Is Nothing OrElse Not _DeviceConnections.Equals(value) Then
          _DeviceConnections = value
          NotifyPropertyChanged("DeviceConnections")
        End If
      End Set
    End Property

    Public Property LineAssignment As HardwareManagerBase.LineAssignment
      Get
        Return _LineAssignment
      End Get
      Set(value As HardwareManagerBase.LineAssignment)
        If _LineAssignment Is Nothing OrElse Not _LineAssignment.Equals(value) Then
          _SettingLineAssignment = True
          _LineAssignment = value
          NotifyPropertyChanged("LineAssignment")
          ' LineAssignmentType is derived from this object, so its binding must refresh too.
          NotifyPropertyChanged("LineAssignmentType")
          _SettingLineAssignment = False
          ' After the bindings settle, the first sub-type is selected if the list has items but
          ' nothing is selected.
          If AssignmentSubTypeComboBox.SelectedIndex < 0 And AssignmentSubTypeComboBox.Items.Count > 0 Then
            AssignmentSubTypeComboBox.SelectedIndex = 0
          End If
        End If
      End Set
    End Property

    Public Property LineAssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
      Get
        If _LineAssignment Is Nothing OrElse _LineAssignment.Assignment Is Nothing Then
          ' Nothing to show, so -1 is returned as the enum value.
          Return -1
        Else
          Return _LineAssignment.Assignment.AssignmentType
        End If
      End Get
      Set(value As HardwareManagerBase.LineAssignmentTypeEnum)


        ' Choosing the type already in place keeps the existing assignment object and its
        ' settings.
        If _LineAssignment IsNot Nothing AndAlso _LineAssignment.Assignment IsNot Nothing AndAlso _LineAssignment.Assignment.AssignmentType.Equals(value) Then
          Return
        End If

        ' Save any configuration settings as they may apply to the new sub type
        Dim oldConfig As LineAssignmentBase = Nothing
        ' With no LineAssignment yet, a new one is created and there are no old settings to carry.
        If _LineAssignment IsNot Nothing Then
          oldConfig = _LineAssignment.Assignment
        Else
          _LineAssignment = New HardwareManagerBase.LineAssignment
        End If

        ' The result may be Nothing, which the next check allows for.
        _LineAssignment.Assignment = HardwareManager.GetHardwareActionClass(value)

        If _LineAssignment.Assignment IsNot Nothing AndAlso oldConfig IsNot Nothing Then
          ' Settings pass from the old object to the new one by assigning its Xml.
          _LineAssignment.Assignment.Xml = oldConfig.Xml
        End If
        NotifyPropertyChanged("LineAssignmentType")
        ' Forces the content presenter to re-read its binding, so the template selector picks a
        ' template for the replaced Assignment.
        AssignmentTypeContentPresenter.GetBindingExpression(System.Windows.Controls.ContentPresenter.ContentProperty).UpdateTarget()

      End Set
    End Property

    Public ReadOnly Property NotificationEnumItems As List(Of GaldeLio.MyriadDatabaseCore6.Notifications.NotificationTypeEnum)
      Get
        ' Keeps values that are not multiples of 1000 and whose class is not 200000; for example,
        ' 2000 is dropped, while 2001 is kept unless its class is 200000.
        Return System.Enum.GetValues(GetType(GaldeLio.MyriadDatabaseCore6.Notifications.NotificationTypeEnum)).Cast(Of Object)().Select(Function(n) CType(n, GaldeLio.MyriadDatabaseCore6.Notifications.NotificationTypeEnum)).Where(Function(n) n Mod 1000 <> 0 AndAlso GaldeLio.MyriadDatabaseCore6.Notifications.Subscription.GetNotificationClassForType(n) <> 200000).ToList()
      End Get
    End Property

    ''' <summary>
    ''' Fills the line list from the selected device's configuration. It first tries to reselect the
    ''' assignment's current line, falls back to the first line, and clears the list on any
    ''' exception.
    ''' </summary>
    Private Sub FillDeviceLines()
      If DevicesCombobox.SelectedIndex < 0 Then
        DeviceLinesCombobox.ItemsSource = Nothing
        Exit Sub
      End If

      Try

        ' The combobox index is used as a position in _DeviceConnections, so both must list
        ' devices in the same order.
        Dim deviceConnection As HardwareManagerBase.DeviceConnection = _DeviceConnections.Item(DevicesCombobox.SelectedIndex)

        If deviceConnection.DeviceConfiguration IsNot Nothing Then

          ' An index outside the Short range throws, and the outer Catch then clears the line
          ' list.
          Dim currentLineIndex As Short = CShort(_LineAssignment.Address.LineIndex)
          DeviceLinesCombobox.ItemsSource = deviceConnection.DeviceConfiguration.Lines

          Try
            ' Failure to match is ignored, and the fallback below handles it.
            DeviceLinesCombobox.SelectedValue = currentLineIndex
          Catch ex As Exception

          End Try

          If DeviceLinesCombobox.SelectedIndex < 0 And DeviceLinesCombobox.Items.Count > 0 Then
            DeviceLinesCombobox.SelectedIndex = 0
          End If

        Else
          DeviceLinesCombobox.ItemsSource = Nothing
        End If
      Catch ex As Exception
        DeviceLinesCombobox.ItemsSource = Nothing
      End Try
    End Sub


    Private Sub OkButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles OkButton.Click

      ' An incomplete assignment leaves the dialog open after the warning.
      If Not _LineAssignment.IsValid Then
        Windows.MessageBox.Show(My.Resources.PlayoutStringResources.YouHaveNotFullyConfiguredThisHardwareLineAssignmentText, Me.Title, MessageBoxButton.OK, MessageBoxImage.Warning)
        Exit Sub
      End If

      _WindowWatcher.UserClickedOk()
      ' Setting DialogResult closes the dialog and makes ShowDialog return True.
      Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
      _WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub DevicesCombobox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles DevicesCombobox.SelectionChanged
      ' Refilling the lines changes the line selection, which recomputes the valid assignment
      ' types.
      FillDeviceLines()
    End Sub

    Private Sub DeviceLinesCombobox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles DeviceLinesCombobox.SelectionChanged

      If DeviceLinesCombobox.Items.Count < 0 Then Exit Sub

      ' With no line selected, the address is reset to 0 and no assignment types are offered.
      If DeviceLinesCombobox.SelectedItem Is Nothing Then
        LineAssignment.Address.LineIndex = 0
        ValidLineAssignments = New List(Of EnumComboItem)
        Exit Sub
      End If


      Dim selectedLine As HardwareLineInformation = CType(DeviceLinesCombobox.SelectedItem, HardwareLineInformation)

      LineAssignment.Address.LineIndex = selectedLine.Index

      ' A type is kept when its required line type shares a bit with the line's type; for example,
      ' line type 3 with requirement 2 gives 2 and is kept, while requirement 4 gives 0 and is
      ' dropped.
      Dim lineAssignments As New List(Of EnumComboItem)((From lineItem In _AllLineAssignments Where (selectedLine.Type And HardwareManager.GetAssignmentTypeRequiresLineType(lineItem.EnumValue)) <> 0).ToList)

      ValidLineAssignments = (From i In lineAssignments Order By i).ToList

      ' Skipped during the LineAssignment setter, which selects the sub-type itself once its
      ' notifications finish.
      If _SettingLineAssignment = False AndAlso (AssignmentSubTypeComboBox.SelectedIndex < 0 And AssignmentSubTypeComboBox.Items.Count > 0) Then
        AssignmentSubTypeComboBox.SelectedIndex = 0
      End If

    End Sub

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

      Dim AllAssigns As New ObservableCollection(Of EnumComboItem)
      ' Every enum value becomes a combo item before the sorted copy is stored.
      For Each At As HardwareManagerBase.LineAssignmentTypeEnum In System.Enum.GetValues(GetType(HardwareManagerBase.LineAssignmentTypeEnum))
        AllAssigns.Add(New EnumComboItem(At))
      Next

      _AllLineAssignments = New List(Of EnumComboItem)(From x In AllAssigns Order By x)

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
      ' The background hook is applied only for the dark theme, once the window's native source
      ' exists.
      If TelerikMethods.Current.IsDarkTheme Then
        BackgroundColourManager.HookWindowForBackground(Me)
      End If
    End Sub

  End Class
End Namespace
