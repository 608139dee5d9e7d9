Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI

Namespace Schedule
''' <summary>
''' Interaction logic for EditClockSimulcastSettingsWindow.xaml
''' </summary>
Public Class EditClockSimulcastSettingsWindow
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Lets the user know that something in their dictionary has changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Event PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The name passed must match the property name exactly, or bindings to that property will not
    ''' refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The server window watcher
    ''' </summary>
    ''' <remarks></remarks>
    Dim _WindowWatcher As New WindowWatcher(Me)

    ''' <summary>
    ''' The current Myriad database
    ''' </summary>
    ''' <remarks></remarks>
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' The current Myriad database
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            ' Raises only when the value changes. While the field is Nothing, every assignment
            ' raises, even assigning Nothing again.
            If (_MyriadDatabase Is Nothing) OrElse (Not _MyriadDatabase.Equals(value)) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Used to travers all locations
    ''' </summary>
    ''' <remarks></remarks>
    Private _Location As LogFilesLocation
    ''' <summary>
    ''' Used to travers all locations
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Location As LogFilesLocation
        Get
            Return _Location
        End Get
        Set(ByVal value As LogFilesLocation)
            ' Same rule as MyriadDatabase: raises only on change, and always while the field is
            ' Nothing.
            If (_Location Is Nothing) OrElse (Not _Location.Equals(value)) Then
                _Location = value
                NotifyPropertyChanged("Location")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Create a new simulcast settings window for a given clock
    ''' </summary>
    ''' <param name="database"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal database As MyriadDatabase, ByVal location As LogFilesLocation)
        InitializeComponent()
        ' Assigned through the properties after InitializeComponent, so PropertyChanged fires for
        ' the new values.
        MyriadDatabase = database
        Me.Location = location
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is applied only under the dark theme. It runs here because the
        ' window handle exists by this point.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If

    End Sub
    Private Sub Me_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Without this, WPF formats bound dates and numbers as en-US. With it, they follow the
        ' thread's current culture.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub
    ''' <summary>
    ''' The user clicked the cancel button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        ' IsCancel already closes a modal dialog with DialogResult False. This handler only
        ' records the cancel with the watcher.
        _WindowWatcher.UserClickedCancel()
    End Sub
    ''' <summary>
    ''' User clicked OK button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OkButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles OkButton.Click
        ' The OK is recorded before DialogResult is set, because setting DialogResult closes a
        ' modal dialog.
        _WindowWatcher.UserClickedOk()
        Me.DialogResult = True
    End Sub
End Class
End Namespace
