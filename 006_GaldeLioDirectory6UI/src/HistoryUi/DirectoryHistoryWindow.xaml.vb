' Code-behind for a history window that hands searches to its view model and closes itself when
' Escape is pressed or when its directory database reports that the directory was closed or the
' contact logged out. Setting ViewModel also sets DirectoryDatabase from it. The WithEvents field
' then routes the database's events to the close handlers until the window's Closed event drops
' the reference.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6.UI
Imports Telerik.Windows.Controls
Imports Prism.Commands

Namespace HistoryUi
Partial Public Class DirectoryHistoryWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    'Will be Data Binded
    Public Property SearchCommand As New DelegateCommand(AddressOf SearchDirectory)
    Private Sub SearchDirectory()
        If ViewModel Is Nothing Then Exit Sub
        ViewModel.SearchDirectory()
    End Sub

    Private WithEvents _DirectoryDatabase As DirectoryDatabase
    Private Sub _DirectoryDatabase_DirectoryClosed(sender As Object, e As EventArgs) Handles _DirectoryDatabase.DirectoryClosed
        Me.Close()
    End Sub
    Private Sub _DirectoryDatabase_ContactLogout(sender As Object, e As EventArgs) Handles _DirectoryDatabase.ContactLogout
        Me.Close()
    End Sub
    Private Sub DirectoryHistoryWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Assigning Nothing to a WithEvents field unhooks both handlers, so the database no longer
        ' refers to this closed window through its events.
        _DirectoryDatabase = Nothing
    End Sub

    Public Property DirectoryDatabase As DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(ByVal value As DirectoryDatabase)
            ' When the field is Nothing, any value is stored and announced, even Nothing.
            ' Otherwise only a different instance is.
            If (_DirectoryDatabase Is Nothing) OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    Private _ViewModel As DirectoryHistoryViewModel
    Public Property ViewModel As DirectoryHistoryViewModel
        Get
            Return _ViewModel
        End Get
        Set(ByVal value As DirectoryHistoryViewModel)
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value
                NotifyPropertyChanged("ViewModel")
                ' Keeps the event source in step with the view model. A Nothing view model clears
                ' DirectoryDatabase through the ?. operator.
                DirectoryDatabase = _ViewModel?.DirectoryDatabase
            End If
        End Set
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub
    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call HelperWpf.SetFrameworkElementCulture(Me)
    End Sub
    'For Keyboard shortcuts invoking
    Private Sub DirectoryHistoryWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case Key.Escape
                e.Handled = True
                Me.Close()
        End Select
    End Sub
End Class
End Namespace
