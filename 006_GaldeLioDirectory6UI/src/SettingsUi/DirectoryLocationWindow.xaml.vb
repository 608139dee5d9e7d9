' A WPF dialog that holds SQL Server connection settings in a view model and closes with a true or
' false result. OK awaits validation of those settings and sets DialogResult to True only if no
' exception is thrown; otherwise the message is shown and the dialog stays open. Cancel sets
' DialogResult to False.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Directory6.UI.SettingsUi

Namespace SettingsUi
    Public Class DirectoryLocationWindow
        Inherits Window
        Implements INotifyPropertyChanged

        '########################################################################################################################

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        '########################################################################################################################

        Private Sub DirectoryLocationWindow_SourceInitialized(sender As Object, e As EventArgs) Handles Me.SourceInitialized
            HelperWpf.RemoveWindowControlBoxes(Me)
        End Sub

        Private Sub DirectoryLocationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' WPF formats bound values as en-US by default, so the current thread culture is
            ' applied here.
            Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            Me.DialogResult = False
        End Sub

        Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            ' In an Async Sub an uncaught exception would escape to the dispatcher, so every
            ' failure is caught and reported here.
            Try
                Await DirectoryDatabase.ValidateSqlServerSettingsAsync(Me.ViewModel.SqlConnectionSettings)
                Me.DialogResult = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


        ''' <summary>
        ''' Setting this raises PropertyChanged so bindings on the window reread it.
        ''' </summary>
        Public Property ViewModel() As DirectoryLocationViewModel
            Get
                Return _ViewModel
            End Get
            Set
                _ViewModel = Value
                NotifyPropertyChanged(NameOf(ViewModel))
            End Set
        End Property
        Private _ViewModel As DirectoryLocationViewModel
    End Class
End Namespace
