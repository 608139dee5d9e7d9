' A dialog for choosing one device on a hardware server, editing the server address, port, chosen
' device and a description for it. UpdateDevicesList connects to the server, fetches its devices
' and fills DevicesCombobox. Selecting a device drives DeviceReference and, while auto mode is on,
' regenerates Description from the device and address. OkButton_Click checks each field in turn
' before closing with a True result. IsBusy is set for the whole fetch; while it is set the window
' shows a wait cursor and refuses to close.
Imports System.ComponentModel
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6


Namespace Hardware
Public Class HardwareServerDeviceWindow : Implements INotifyPropertyChanged

#Region " Property Change Notifications "

    '######################################################################################################################################################

    Public Event PropertyChanged(Sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    '###########################################################################

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' Every bound property setter below calls this only after the value has actually changed,
        ' so bindings are not refreshed for repeated identical assignments.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Define Class Variables"

    '######################################################################################################################################################

    Private ReadOnly _WindowWatcher As Object = New Common6.Metrics.WindowWatcher(Me)
    ''' <summary>
    ''' When True, a device selection change rewrites Description. ResetDeviceName turns it on and
    ''' any key press in the description box turns it off, so a typed description is kept.
    ''' </summary>
    Private _AutoDescription As Boolean
    ''' <summary>
    ''' Replaced wholesale by the fetched list in UpdateDevicesList and searched by
    ''' GetSelectedDeviceConfiguration.
    ''' </summary>
    Private _ServerDevices As New List(Of HardwareDeviceInformation)

#End Region

#Region "Define Class Properties"

    '######################################################################################################################################################

    Private _ServerAddress As String = ""
    Public Property ServerAddress As String
        Get
            Return _ServerAddress
        End Get
        Set(value As String)
            ' The field can hold Nothing after an assignment, and calling Equals on Nothing would
            ' throw, so the comparison is skipped and the new value is always stored in that case.
            If _ServerAddress IsNot Nothing Then
                If _ServerAddress.Equals(value) Then Exit Property
            End If
            _ServerAddress = value
            NotifyPropertyChanged("ServerAddress")
        End Set
    End Property

    '#########################################################################################################

    Private _ServerPort As Integer = 9180
    Public Property ServerPort As Integer
        Get
            Return _ServerPort
        End Get
        Set(value As Integer)
            If _ServerPort.Equals(value) Then Exit Property
            _ServerPort = value
            NotifyPropertyChanged("ServerPort")
        End Set
    End Property

    '###########################################################################

    Private _DeviceReference As Integer
    Public Property DeviceReference As Integer
        Get
            Return _DeviceReference
        End Get
        Set(value As Integer)
            If _DeviceReference.Equals(value) Then Exit Property
            _DeviceReference = value
            If _ServerDevices IsNot Nothing Then
                If _DeviceReference >= 0 And _DeviceReference < _ServerDevices.Count Then

                End If
            End If
            NotifyPropertyChanged("DeviceReference")
        End Set
    End Property

    '###########################################################################

    Private _Description As String = ""
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            If _Description IsNot Nothing Then
                If _Description.Equals(value) Then Exit Property
            End If
            _Description = value
            NotifyPropertyChanged("Description")
        End Set
    End Property

    '###########################################################################

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If _IsBusy.Equals(value) Then Exit Property
            _IsBusy = value
            NotifyPropertyChanged("IsBusy")
            ' The wait cursor is shown over the window for as long as a device fetch is running.
            If _IsBusy = True Then
                Cursor = Cursors.Wait
            Else
                Cursor = Nothing
            End If
        End Set
    End Property

#End Region

#Region "Custom Subs"

    '######################################################################################################################################################

    Public Function GetSelectedDeviceConfiguration() As HardwareDeviceInformation
        ' Matches on each device's Reference field, not its list position, and returns Nothing
        ' when nothing matches, for example after a failed fetch has set DeviceReference to -1.
        Return (From d In _ServerDevices Where d.Reference = _DeviceReference).FirstOrDefault()
    End Function

    '###############################################################################################################

    Public Sub ResetDeviceName()
        ' Turns auto mode back on, so later selection changes keep regenerating the description
        ' until the user types again.
        _AutoDescription = True
        If DevicesCombobox.SelectedItem IsNot Nothing Then
            Dim device As HardwareDeviceInformation = TryCast(DevicesCombobox.SelectedItem, HardwareDeviceInformation)
            If device IsNot Nothing Then
                ' Builds the text from the resource format with the device's own description and
                ' the current server address.
                Description = String.Format(MyriadDatabaseCore6.My.Resources.RemoteResources.ItemOnValueText, device.Description, ServerAddress)
            End If
        End If
    End Sub

#End Region

#Region "Control Events"

    '######################################################################################################################################################

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click

        ' With no devices loaded, the user is offered a fetch; the dialog stays open whichever
        ' answer is given, so OK must be pressed again once the list is filled.
        If DevicesCombobox.Items.Count <= 0 Then
            DevicesCombobox.Focus()
            If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.YouMustSelectDeviceToUseListCurrentlyEmptyDoYouWantListToBeUpdatedNowQuestionText, vbLf), Me.Title, MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then
                UpdateDevicesList()
            End If
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(ServerAddress) Then
            ServerAddressTextbox.Focus()
            MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.YouMustEnterComputerNameOrIpAddressToConnectToText, Me.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        If ServerPort <= 0 Then
            ' The resource text takes the default port, 9180, as its only argument.
            MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.YouMustEnterPortToConnectOnDefaultIs0Text, 9180), Me.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Both conditions are tested; a valid DeviceReference alone is not enough when nothing is
        ' selected in the combobox.
        If DeviceReference < 0 Or DevicesCombobox.SelectedIndex < 0 Then
            DevicesCombobox.Focus()
            MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.YouMustSelectWhichDeviceToUseOnHardwareServerText), Me.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Setting DialogResult to True closes the dialog and hands the True result back to the
        ' code that showed it.
        _WindowWatcher.UserClickedOk()
        DialogResult = True

    End Sub

    '###########################################################################

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
    End Sub

    '###########################################################################

    Private Sub UpdateDevicesButton_Click(sender As Object, e As RoutedEventArgs) Handles UpdateDevicesButton.Click
        UpdateDevicesList()
    End Sub

    '###############################################################################################################

    Private Sub DevicesCombobox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles DevicesCombobox.SelectionChanged
        ' Also regenerates when the description is empty, so a description the user cleared is
        ' refilled on the next selection even though auto mode is off.
        If _AutoDescription = True OrElse Description = "" Then
            ResetDeviceName()
        End If
    End Sub

    '###############################################################################################################

    Private Sub DescriptionTextbox_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles DescriptionTextbox.KeyDown
        ' Fires for any key, including navigation keys, so even moving the caret switches auto
        ' mode off.
        _AutoDescription = False
    End Sub

    '###############################################################################################################

    Private Sub HardwareServerDeviceWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Keeps the window open until UpdateDevicesList finishes and clears IsBusy in its Finally
        ' block.
        If IsBusy Then e.Cancel = True
    End Sub

    '###############################################################################################################

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Only the dark theme needs the background hook.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If

    End Sub

#End Region

#Region "Custom Functions"

    '######################################################################################################################################################

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Async Sub, so callers cannot await it; every exception is caught and reported inside. It
    ''' returns silently without touching the list when the address is blank or the port is zero or
    ''' negative.
    ''' </summary>
    Public Async Sub UpdateDevicesList()
        If String.IsNullOrWhiteSpace(ServerAddress) Or ServerPort <= 0 Then Exit Sub

        IsBusy = True

        ' Cleared before connecting, so a failed connection leaves no stale devices behind.
        _ServerDevices.Clear()
        Try
            Dim configuration As New ServerInfo()
            configuration.Address = ServerAddress
            configuration.Port = ServerPort
            configuration.OpenTimeout = TimeSpan.FromSeconds(20)

            ' The client name is the upper-cased machine name plus "-TestConnection." and a fresh
            ' GUID, so each attempt connects under a distinct name.
            Dim connection As New Connection(configuration, $"{My.Computer.Name.ToUpper}-TestConnection." & Guid.NewGuid.ToString, "", "")
            Dim connectReturnCode = Await connection.ConnectAsync()
            If connectReturnCode = HardwareReturnCodeEnum.ConnectionSuccessful Then
                Dim fetchError As Exception = Nothing
                Try
                    _ServerDevices = Await connection.GetDevicesAsync
                Catch fetchEx As Exception
                    fetchError = fetchEx
                End Try
                ' Disconnects before any fetch error is rethrown, so the connection is closed
                ' whether or not the fetch succeeded.
                Await connection.DisconnectAsync
                ' Rethrows with the original stack trace intact, sending the failure to the outer
                ' Catch.
                If fetchError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fetchError).Throw()
            End If

            ' The combobox is bound to a new copy of the list.
            DevicesCombobox.ItemsSource = (From d In _ServerDevices Select d).ToList
            If DevicesCombobox.Items.Count > 0 Then
                ' Only a positive reference is matched through SelectedValue; zero or below
                ' selects the first item. For example, DeviceReference 0 with three devices loaded
                ' selects index 0.
                If DeviceReference > 0 Then
                    DevicesCombobox.SelectedValue = DeviceReference
                Else
                    DevicesCombobox.SelectedIndex = 0
                End If
            Else
                DevicesCombobox.SelectedIndex = -1
            End If

            ' A refused connection throws nothing, so it is handled here: the list is empty, the
            ' reference becomes -1, and the return code's enum description is shown as the error
            ' detail.
            If connectReturnCode <> HardwareReturnCodeEnum.ConnectionSuccessful Then
                DeviceReference = -1
                ReportError(Me, String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.ConnectingToHardwareServerToGetDevicesErrorText, ServerAddress, ServerPort), EnumFunctions.GetEnumDescription(connectReturnCode), False)
            End If
        Catch ex As Exception
            ' Any exception, including a rethrown fetch error, unbinds the combobox and
            ' invalidates the reference before reporting.
            DevicesCombobox.ItemsSource = Nothing
            DeviceReference = -1
            ReportError(Me, String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.ConnectingToHardwareServerToGetDevicesErrorText, ServerAddress, ServerPort), ex, False, True)
        Finally
            ' Always cleared, which restores the cursor and allows the window to close again.
            IsBusy = False
        End Try
    End Sub

#End Region

End Class
End Namespace
