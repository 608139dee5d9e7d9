' Provides a WPF dialog for editing two linked lists: connections to hardware servers, each
' wrapped in a view model, and line assignments that refer to a device by its position in that
' list. Device edits go through HardwareServerDeviceWindow and line assignment edits through
' HWLineAssignmentWindow. In both cases the work is done on a copy or a fresh object, which is
' committed only when the child dialog returns True. Before a line dialog opens, each server is
' contacted in turn to refresh its device configuration. AssignDeviceIndexes keeps each view
' model's Index equal to its list position and moves line addresses along with it.
Imports System.Windows
Imports GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase
Imports GaldeLio.HardCoreClient6

Namespace Hardware
Public Class HardwareSettingsWindow
    Implements MyriadDatabaseCore6.UI.ILoadingWindow
    Implements ComponentModel.INotifyPropertyChanged

#Region "Member variables"

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Raised through NotifyPropertyChanged so that bindings to DeviceConnections and
    ''' LineAssignments pick up a replaced collection.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Declared without a type, so it is Object and the UserClickedOk and UserClickedCancel calls
    ''' on it are late-bound; it records how the window was dismissed.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New Common6.Metrics.WindowWatcher(Me)

    ''' <summary>
    ''' WithEvents is what lets _DeviceConnections_CollectionChanged handle additions to whichever
    ''' collection is currently assigned.
    ''' </summary>
    Private WithEvents _DeviceConnections As ObjectModel.ObservableCollection(Of DeviceConnectionViewModel)
    ''' <summary>
    ''' the list of device connections
    ''' </summary>
    Public Property DeviceConnections() As ObjectModel.ObservableCollection(Of DeviceConnectionViewModel)
        Get
            Return _DeviceConnections
        End Get
        Private Set(ByVal value As ObjectModel.ObservableCollection(Of DeviceConnectionViewModel))
            ' ObservableCollection does not override Equals, so this is a reference check:
            ' assigning the same instance again does nothing, while the first assignment always
            ' notifies.
            If _DeviceConnections Is Nothing OrElse Not _DeviceConnections.Equals(value) Then
                _DeviceConnections = value
                NotifyPropertyChanged("DeviceConnections")
                ' A new device list renumbers at once. In the constructor the list is empty, so
                ' the loop body never runs, even though _LineAssignments is still Nothing at that
                ' point.
                If _DeviceConnections IsNot Nothing Then AssignDeviceIndexes()
            End If
        End Set
    End Property

    Private _LineAssignments As ObjectModel.ObservableCollection(Of LineAssignment)

    ''' <summary>
    ''' the list of physical line assignments
    ''' </summary>
    Public Property LineAssignments() As ObjectModel.ObservableCollection(Of LineAssignment)
        Get
            Return _LineAssignments
        End Get
        Private Set(ByVal value As ObjectModel.ObservableCollection(Of LineAssignment))
            If _LineAssignments Is Nothing OrElse Not _LineAssignments.Equals(value) Then
                _LineAssignments = value
                NotifyPropertyChanged("LineAssignments")
            End If
        End Set
    End Property

#End Region

    Private Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult to True closes the modal dialog and reports success to the caller;
        ' Cancel below only records the click and does not set it.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DeviceConnections = New ObjectModel.ObservableCollection(Of DeviceConnectionViewModel)
        ' Assigned after DeviceConnections, so the AssignDeviceIndexes call triggered above sees
        ' no line assignments yet.
        LineAssignments = New ObjectModel.ObservableCollection(Of LineAssignment)

    End Sub

#Region "Devices"
    Private Sub HardwareSettingsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)

        ' The list view shows items sorted by line reference, so a displayed position is not a
        ' collection index; EditLineAssignment looks the item up with IndexOf for this reason.
        LineAssignmentsListView.Items.SortDescriptions.Add(New System.ComponentModel.SortDescription("Address.LineReference", System.ComponentModel.ListSortDirection.Ascending))

        HelperWpf.RemoveWindowControlBoxes(Me)

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        MyBase.OnSourceInitialized(e)
        ' The hook runs here rather than in the constructor because the window's native handle
        ' only exists once the source is initialised.
        If Common6.UI.TelerikMethods.Current.IsDarkTheme Then
            GaldeLio.Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub EditSelectedDevice()
        ' Edits go into a copy so that a cancelled dialog leaves the listed connection untouched;
        ' the copy replaces the view model's connection only on success.
        Dim Connection = CType(ListDevices.SelectedItem, DeviceConnectionViewModel).DeviceConnection.GetCopy
        Dim DeviceWindow As New HardwareServerDeviceWindow
        With DeviceWindow
            .Owner = Me

            .ServerAddress = Connection.ServerAddress
            .ServerPort = Connection.ServerPort

            ' Called once the address and port are in place and before the description and
            ' reference are restored into the dialog.
            .UpdateDevicesList()

            .Description = Connection.Description
            .DeviceReference = Connection.DeviceReference
            If .ShowDialog = True Then
                Connection.ServerAddress = .ServerAddress
                Connection.ServerPort = .ServerPort
                Connection.Description = .Description
                Connection.DeviceReference = .DeviceReference
                Connection.DeviceConfiguration = DeviceWindow.GetSelectedDeviceConfiguration
                CType(ListDevices.SelectedItem, DeviceConnectionViewModel).DeviceConnection = Connection
            End If

            .Close()
        End With
    End Sub



    Public Sub AddDevice()

        ' Starting values for a new connection: localhost, port 9180, device reference 0.
        Dim Connection As New GaldeLio.MyriadPlayoutCore6.Hardware.HardwareManagerBase.DeviceConnection With {
            .ServerAddress = "localhost",
            .ServerPort = 9180,
            .DeviceReference = 0,
            .Description = My.Resources.PlayoutStringResources.HardwareDeviceOnLocalhostText
        }
        Dim DeviceWindow As New HardwareServerDeviceWindow
        With DeviceWindow
            .Owner = Me

            .ServerAddress = Connection.ServerAddress
            .ServerPort = Connection.ServerPort

            .Description = Connection.Description
            ' Used in place of UpdateDevicesList, which only the edit path calls.
            .ResetDeviceName()
            If .ShowDialog = True Then
                Connection.ServerAddress = .ServerAddress
                Connection.ServerPort = .ServerPort
                Connection.Description = .Description
                Connection.DeviceReference = .DeviceReference
                Connection.DeviceConfiguration = DeviceWindow.GetSelectedDeviceConfiguration
                ' The index is the count before the add. With two devices, the new one gets 2, its
                ' list position. The Add also raises CollectionChanged, which reruns
                ' AssignDeviceIndexes.
                DeviceConnections.Add(New DeviceConnectionViewModel(DeviceConnections.Count, Connection))
            End If

            .Close()
        End With
    End Sub

    Public Sub RemoveSelectedDevice()
        If ListDevices.SelectedItem IsNot Nothing Then
            Dim Device As DeviceConnectionViewModel = ListDevices.SelectedItem
            Dim Index = Device.Index
            ' Dependency is by index only. Any line assignment whose address points at this
            ' device's index blocks the removal and shows the count in a warning.
            Dim DependentLineAssignments = (From l In _LineAssignments Where l.Address.DeviceConnectionIndex = Device.Index).ToList
            If DependentLineAssignments.Count > 0 Then
                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouCannotRemoveThisDeviceAsBeingUsedBy0LineAssignmentsText, DependentLineAssignments.Count), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            _DeviceConnections.Remove(ListDevices.SelectedItem)
            ' Needed because removal raises CollectionChanged with no NewItems, which the handler
            ' ignores. For example, removing index 1 of 0, 1, 2 renumbers the last device to 1 and
            ' moves its line addresses from 2 to 1.
            AssignDeviceIndexes()
        End If
    End Sub

    Private Sub ListDevices_MouseDoubleClick(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles ListDevices.MouseDoubleClick
        If ListDevices.SelectedItem IsNot Nothing Then EditSelectedDevice()
    End Sub

    Private Sub EditDeviceButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles EditDeviceButton.Click
        If ListDevices.SelectedItem IsNot Nothing Then EditSelectedDevice()
    End Sub

    Private Sub AddDeviceButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles AddDeviceButton.Click
        AddDevice()
    End Sub

    Private Sub RemoveDeviceButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles RemoveDeviceButton.Click
        RemoveSelectedDevice()
    End Sub

#End Region

#Region "Line Assignments"
    ''' <summary>
    ''' Both commands share CanEditLineAssignment, which only requires a non-null assignment.
    ''' </summary>
    Public Property EditLineAssignmentCommand As Prism.Commands.DelegateCommand(Of LineAssignment) = New Prism.Commands.DelegateCommand(Of LineAssignment)(AddressOf EditLineAssignment, AddressOf CanEditLineAssignment)
    Private Function CanEditLineAssignment(lineAssignment As LineAssignment) As Boolean
        Return lineAssignment IsNot Nothing
    End Function

    Public Property RemoveLineAssignmentCommand As Prism.Commands.DelegateCommand(Of LineAssignment) = New Prism.Commands.DelegateCommand(Of LineAssignment)(AddressOf RemoveLineAssignment, AddressOf CanEditLineAssignment)

    Public Sub RemoveLineAssignment(ByVal lineAssignment As LineAssignment)
        If lineAssignment IsNot Nothing Then
            ' Removing an assignment needs no renumbering, because device indexes are unaffected.
            _LineAssignments.Remove(lineAssignment)
        End If
    End Sub

    ''' <summary>
    ''' Async Sub: callers do not wait for it, and an exception here is raised on the UI dispatcher
    ''' rather than returned.
    ''' </summary>
    Private Async Sub EditLineAssignment(lineAssignment As LineAssignment)
        If lineAssignment IsNot Nothing Then
            ' The slot is found before any await, so a successful edit is written back into the
            ' same position; an item no longer in the list is ignored.
            Dim Index = _LineAssignments.IndexOf(lineAssignment)
            If Index >= 0 Then
                Dim LineAssignmentCopy = MyriadPlayoutCore6.Hardware.HardwareManager.GetCopyOfLineAssignment(lineAssignment)

                ' Refreshes each device's configuration from its server before the dialog shows
                ' it.
                Await UpdateDeviceConnectionsFromServerAsync()

                Dim LineWindow As New HWLineAssignmentWindow
                With LineWindow
                    .Owner = Me
                    ' A new collection of the same connection objects in view-model order, so a
                    ' position in it matches a line address's DeviceConnectionIndex.
                    .DeviceConnections = New ObjectModel.ObservableCollection(Of DeviceConnection)(DeviceConnections.Select(Function(vm) vm.DeviceConnection))
                    .LineAssignment = LineAssignmentCopy
                    If .ShowDialog = True Then
                        LineAssignmentCopy = .LineAssignment
                        ' Replacing by index raises a Replace notification, which the list view
                        ' re-sorts.
                        _LineAssignments(Index) = LineAssignmentCopy
                    End If

                    .Close()
                End With
            End If
        End If
    End Sub

    Public Async Sub AddLineAssignment()
        Await UpdateDeviceConnectionsFromServerAsync()

        Dim NewLineAssignment As New LineAssignment
        Dim LineWindow As New HWLineAssignmentWindow
        With LineWindow
            .Owner = Me
            .DeviceConnections = New ObjectModel.ObservableCollection(Of DeviceConnection)(DeviceConnections.Select(Function(vm) vm.DeviceConnection))
            .LineAssignment = NewLineAssignment
            If .ShowDialog = True Then
                NewLineAssignment = .LineAssignment
                LineAssignments.Add(NewLineAssignment)
            End If

            .Close()
        End With
    End Sub

    Private Sub AddAssignmentButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles AddAssignmentButton.Click
        AddLineAssignment()
    End Sub

    Private Sub LineAssignmentsListView_MouseDoubleClick(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles LineAssignmentsListView.MouseDoubleClick
        ' SelectedItem may be Nothing or converted implicitly from Object; EditLineAssignment
        ' ignores Nothing.
        EditLineAssignment(LineAssignmentsListView.SelectedItem)
    End Sub

    Private Sub LineAssignmentsListView_SelectionChanged(sender As Object, e As Telerik.Windows.Controls.SelectionChangeEventArgs) Handles LineAssignmentsListView.SelectionChanged
        ' Lets controls bound to the commands re-query CanExecute after the selection changes.
        EditLineAssignmentCommand.RaiseCanExecuteChanged()
        RemoveLineAssignmentCommand.RaiseCanExecuteChanged()
    End Sub
#End Region


    Private Sub _DeviceConnections_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _DeviceConnections.CollectionChanged
        ' Only changes that carry new items, such as Add or Replace, renumber here; removals are
        ' renumbered by RemoveSelectedDevice.
        If e.NewItems IsNot Nothing Then
            AssignDeviceIndexes()
        End If
    End Sub

    ''' <summary>
    ''' For each position, the view model's previous Index is replaced by that position, and every
    ''' line address holding the previous index is moved to it. Afterwards, any address pointing
    ''' past the last device is reset to a new LineAddress. With devices previously indexed 0 and 2,
    ''' the second becomes 1 and its lines follow.
    ''' </summary>
    Private Sub AssignDeviceIndexes()
        For oldIndex = 0 To DeviceConnections.Count - 1
            Dim d = DeviceConnections(oldIndex)
            Dim previousIndex As Integer = d.Index
            d.Index = oldIndex
            For Each l In _LineAssignments
                If l.Address.DeviceConnectionIndex = previousIndex Then
                    l.Address.DeviceConnectionIndex = oldIndex
                End If
            Next
        Next

        If _LineAssignments IsNot Nothing Then
            For Each l In _LineAssignments
                ' With two devices, any address index of 2 or more is reset.
                If l.Address.DeviceConnectionIndex > DeviceConnections.Count - 1 Then
                    l.Address = New LineAddress
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Servers are handled one at a time. A device without a connection gets one; it is connected
    ''' if needed and its device list is fetched. The entry whose Reference matches DeviceReference
    ''' becomes the configuration, or Nothing if none matches, and the connection is then closed. If
    ''' the connection never reaches Connected, the existing configuration is kept.
    ''' </summary>
    Private Async Function UpdateDeviceConnectionsFromServerAsync() As Task
        For Each DeviceViewModel In DeviceConnections
            Dim Device = DeviceViewModel.DeviceConnection
            If Device.ServerConnection Is Nothing Then
                Dim Server As New ServerInfo
                Server.Address = Device.ServerAddress
                Server.Port = Device.ServerPort
                ' The connection is stored on the device and reused by later calls. Its client
                ' name joins the upper-cased machine name with a new GUID, so each connection gets
                ' a different name.
                Device.ServerConnection = New Connection(Server, String.Format("{0}-EditHardwareSettingsWindow.{1}", My.Computer.Name.ToUpper, Guid.NewGuid.ToString), "", "")
            End If

            If Device.ServerConnection.ConnectionState <> HardwareCommunicationState.Connected Then
                Await Device.ServerConnection.ConnectAsync()
            End If

            If Device.ServerConnection.ConnectionState = HardwareCommunicationState.Connected Then
                Dim DeviceList = Await Device.ServerConnection.GetDevicesAsync()
                Device.DeviceConfiguration = DeviceList.Where(Function(info) info.Reference = Device.DeviceReference).FirstOrDefault
                Await Device.ServerConnection.DisconnectAsync()
            End If
        Next
    End Function

    Public Property MyriadDatabase As MyriadDatabaseCore6.MyriadDatabase Implements MyriadDatabaseCore6.UI.ILoadingWindow.MyriadDatabase

    Public Sub InitialiseWindowContent() Implements MyriadDatabaseCore6.UI.ILoadingWindow.InitialiseWindowContent

    End Sub
End Class
End Namespace
