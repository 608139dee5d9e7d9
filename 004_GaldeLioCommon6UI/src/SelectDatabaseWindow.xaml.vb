Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Lists the server's databases of one type and lets the user pick one, or create a new one when
''' the options allow editing.
''' </summary>
Public Class SelectDatabaseWindow

    Private _ConnectionString As String
    Private _DatabaseType As DatabaseDescription.DatabaseTypeEnum
    Private _Params As New SelectDatabaseParams

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the name of the database chosen, or "" when the user cancels.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByVal connectionString As String, ByVal databaseType As DatabaseDescription.DatabaseTypeEnum, ByVal title As String, ByVal params As SelectDatabaseParams) As String
        Dim win As New SelectDatabaseWindow With {.Title = title}
        win._ConnectionString = connectionString
        win._DatabaseType = databaseType
        win._Params = If(params, New SelectDatabaseParams)
        win.NewButton.Visibility = If(win._Params.AllowEditing, Visibility.Visible, Visibility.Collapsed)
        win.LoadDatabases(win._Params.SelectedDatabase)
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            Dim selected = TryCast(win.DatabasesListBox.SelectedItem, DatabaseDescription)
            win._Params.SelectedDatabase = selected.DBName
            Return selected.DBName
        End If
        Return ""
    End Function

    Private Sub LoadDatabases(ByVal selectName As String)
        Dim found As List(Of DatabaseDescription)
        Using New WaitCursor
            found = Databases.ReadAllDatabaseDescriptions(_ConnectionString, _DatabaseType)
        End Using
        DatabasesListBox.ItemsSource = If(found, New List(Of DatabaseDescription))
        DatabasesListBox.SelectedItem = DatabasesListBox.Items.Cast(Of DatabaseDescription).FirstOrDefault(Function(d) String.Equals(d.DBName, selectName, StringComparison.InvariantCultureIgnoreCase))
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If DatabasesListBox.SelectedItem Is Nothing Then Return
        DialogResult = True
    End Sub

    Private Sub DatabasesListBox_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles DatabasesListBox.MouseDoubleClick
        If DatabasesListBox.SelectedItem IsNot Nothing Then DialogResult = True
    End Sub

    Private Sub NewButton_Click(sender As Object, e As RoutedEventArgs) Handles NewButton.Click
        Dim newName As String = ""
        If Not GoodInputbox.Show(Me, "What is the name of the new database?", newName, "", Title, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.LettersNumbersHyphensUnderscores, 128)) Then Return
        If String.IsNullOrWhiteSpace(newName) Then Return
        Dim created As Boolean
        Using New WaitCursor
            created = Databases.CreateDatabase(_ConnectionString, newName.Trim(), _DatabaseType, False)
        End Using
        If created Then LoadDatabases(newName.Trim())
    End Sub

End Class
