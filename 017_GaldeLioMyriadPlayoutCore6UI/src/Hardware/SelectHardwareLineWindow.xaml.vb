' A WPF dialog for choosing one hardware line on a device known to the hardware manager. Picking a
' device fills the line list with that device's lines whose type matches the required line type.
' Picking a line writes its index into Params.LineIndex. ReturnLineCommand then checks that index,
' records a tracking event and closes the dialog with a True result. Params is the shared state:
' its LineIndex is read to restore the selection and written back on each line change.
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Controls
Imports System.Windows.Controls
Imports GaldeLio.HardCoreClient6
Imports Prism.Commands
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6


Namespace Hardware
Partial Public Class SelectHardwareLineWindow
    Implements INotifyPropertyChanged

    Private Sub New()
        InitializeComponent()
    End Sub

    Sub New(database As MyriadDatabaseBase, hardwareManager As HardwareManagerBase, currentUser As MyriadUser, params As SelectHardwareLineParams)
        ' This call is required by the designer.
        InitializeComponent()

        Me.HardwareManager = hardwareManager
        Me.CurrentUser = currentUser
        ' A missing params object becomes a default instance, so later reads of Params.LineIndex
        ' and Params.RequiredLineType need no null checks.
        If params Is Nothing Then params = New SelectHardwareLineParams
        Me.Params = params

    End Sub

#Region "Properties"
    ''' <summary>
    ''' The watcher is built around this window and later gets the tracking event and the OK or
    ''' cancel notice.
    ''' </summary>
    Private _WindowWatcher As WindowWatcher = New WindowWatcher(Me)

    Private _HardwareManager As HardwareManagerBase
    Public Property HardwareManager() As HardwareManagerBase
        Get
            Return _HardwareManager
        End Get
        Set(value As HardwareManagerBase)
            ' Change is raised only when the value differs; while the field is still null, any
            ' assignment raises it.
            If _HardwareManager Is Nothing OrElse Not _HardwareManager.Equals(value) Then
                _HardwareManager = value
                NotifyPropertyChanged("HardwareManager")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser() As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _Params As SelectHardwareLineParams
    Public Property Params As SelectHardwareLineParams
        Get
            Return _Params
        End Get
        Set
            If _Params Is Nothing OrElse Not _Params.Equals(Value) Then
                _Params = Value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

#End Region

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Names are passed as literal strings, so they must match the property names exactly for
    ''' bindings to refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        Dim e As New PropertyChangedEventArgs(propName)
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    Private Sub Show()
        MyBase.Show()
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

#Region "Commands"

    ''' <summary>
    ''' The command's parameter is not passed on, because ReturnLine takes no arguments.
    ''' </summary>
    Public ReadOnly Property ReturnLineCommand As New DelegateCommand(Of MediaItemViewModel)(AddressOf ReturnLine)

    Private Sub ReturnLine()
        ' An index of 0 means nothing was chosen, since the line selection handler stores 0 for an
        ' empty selection; the dialog then stays open with a warning.
        If Params.LineIndex <= 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouMustSelectEitherAnOutputOrInputoutputHardwareLineText, ___BrGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' Both dictionaries are empty, so the event carries only its name.
        Dim properties As New Dictionary(Of String, String)
        Dim metrics As New Dictionary(Of String, Double)

        _WindowWatcher.TrackEvent("ReturnLine", properties, metrics)

        _WindowWatcher.UserClickedOk()

        ' Setting DialogResult to True closes a window opened with ShowDialog, and ShowDialog
        ' returns True.
        Me.DialogResult = True
    End Sub


#End Region

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' Only the watcher is told; this handler does not set DialogResult.
        _WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetFrameworkElementCulture(Me)
    End Sub

    Private Sub DevicesCombobox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles DevicesCombobox.SelectionChanged
        FillDeviceLines()
    End Sub

    Private Sub FillDeviceLines()
        If DevicesCombobox.SelectedIndex < 0 Then
            DeviceLinesCombobox.ItemsSource = Nothing
            Return
        End If

        Try
            ' The combo's position is used directly as an index into DeviceConnections, so the
            ' devices list must keep the same order.
            Dim device As HardwareManagerBase.DeviceConnection = _HardwareManager.DeviceConnections(DevicesCombobox.SelectedIndex)

            If Not device.DeviceConfiguration Is Nothing Then
                ' The saved index is copied first because replacing ItemsSource can clear the
                ' selection, which fires the selection handler and resets Params.LineIndex to 0.
                Dim lineIndex As Int16 = _Params.LineIndex
                ' A line qualifies only if its Type holds every bit of RequiredLineType. For
                ' example, with required 2, type 3 passes (3 And 2 = 2) but type 1 fails (1 And 2
                ' = 0); a required value of 0 lets every line through.
                DeviceLinesCombobox.ItemsSource = device.DeviceConfiguration.Lines.Where(Function(l As HardwareLineInformation) (l.Type And Params.RequiredLineType) = Params.RequiredLineType)
                Try
                    DeviceLinesCombobox.SelectedValue = lineIndex
                Catch ex As Exception
                End Try

                ' If the saved line isn't in the filtered list, the first line is chosen, and the
                ' selection handler then stores its index.
                If DeviceLinesCombobox.SelectedIndex < 0 And DeviceLinesCombobox.Items.Count > 0 Then DeviceLinesCombobox.SelectedIndex = 0
            Else
                DeviceLinesCombobox.ItemsSource = Nothing
            End If

        Catch ex As Exception
            ' Any failure, such as an out-of-range device position, leaves the line list empty.
            DeviceLinesCombobox.ItemsSource = Nothing
        End Try
    End Sub

    Private Sub DeviceLinesCombobox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles DeviceLinesCombobox.SelectionChanged
        If Not DeviceLinesCombobox.Items.Count < 0 Then

            If DeviceLinesCombobox.SelectedItem Is Nothing Then
                Params.LineIndex = 0
            Else
                Dim line As HardwareLineInformation = CType(DeviceLinesCombobox.SelectedItem, HardwareLineInformation)
                ' The line's own Index is stored, not its position in the filtered list.
                Params.LineIndex = line.Index
            End If
        End If
    End Sub

End Class
End Namespace
