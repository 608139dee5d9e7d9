Imports System.Windows

Namespace SecurityUi
    ''' <summary>
    ''' Asks for a login name and password (and the one-time PIN when the user needs one), and logs the user in.
    ''' </summary>
    Partial Public Class LoginWindow

        Private ReadOnly _DirectoryDatabase As DirectoryDatabase

        Public Sub New(directoryDb As DirectoryDatabase)
            InitializeComponent()
            _DirectoryDatabase = directoryDb
        End Sub

        Public Property LoginName As String
            Get
                Return LoginNameBox.Text
            End Get
            Set(value As String)
                LoginNameBox.Text = value
            End Set
        End Property

        Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            HelperWpf.SetFrameworkElementCulture(Me)
            If LoginNameBox.Text > "" Then PasswordBox.Focus() Else LoginNameBox.Focus()
        End Sub

        Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            OkButton.IsEnabled = False
            Try
                Dim code = CodeBox.Text.Trim
                Await _DirectoryDatabase.LoginAsync(LoginNameBox.Text, PasswordBox.Password, code > "", code)
                If _DirectoryDatabase.IsLoggedIn Then DialogResult = True
            Catch ex As OTPCodeNeededException
                CodeLabel.Visibility = Visibility.Visible
                CodeBox.Visibility = Visibility.Visible
                MessageText.Text = ex.Message
                CodeBox.Focus()
            Catch ex As Exception
                MessageText.Text = ex.Message
                PasswordBox.Clear()
                PasswordBox.Focus()
            Finally
                OkButton.IsEnabled = True
            End Try
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            DialogResult = False
        End Sub
    End Class
End Namespace
