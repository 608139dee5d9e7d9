Imports System.ComponentModel
Imports System.Windows

Namespace SettingsUi
    ''' <summary>
    ''' The Directory settings and its security groups; OK stores both.
    ''' </summary>
    Partial Public Class DirectorySettingsWindow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Lets the program edit a group's permissions (its own areas among them); True when edited.
        ''' </summary>
        Public Delegate Function EditSecurityGroupPermissionsFunction(sender As DirectorySettingsWindow, securityGroup As SecurityGroupViewModel) As Boolean
        Public Property EditSecurityGroupPermissionsDelegate As EditSecurityGroupPermissionsFunction

        Public ReadOnly Property ViewModel As DirectorySettingsViewModel

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(directoryDb As DirectoryDatabase)
            ViewModel = New DirectorySettingsViewModel(directoryDb)
            InitializeComponent()
        End Sub

        Private Async Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            HelperWpf.SetFrameworkElementCulture(Me)
            If ViewModel Is Nothing Then Exit Sub
            Dim database = ViewModel.DirectoryDatabase
            Dim groups As New TrulyObservableCollection(Of SecurityGroupViewModel)
            For Each group In If(Await database.ReadSecurityGroupsAsync(False), New List(Of SecurityGroup))
                groups.Add(New SecurityGroupViewModel(group, Await database.ReadSecurityGroupPermissionsAsync(group.Reference, False)))
            Next
            ViewModel.SecurityGroups = groups
            ViewModel.IsEdited = False
        End Sub

        Private Sub AddGroupButton_Click(sender As Object, e As RoutedEventArgs) Handles AddGroupButton.Click
            ViewModel.SecurityGroups.Add(New SecurityGroupViewModel(New SecurityGroup With {.Description = GaldeLio.Localisation.My.Resources.GeneralResources.NewText}, Nothing) With {.IsEdited = True})
        End Sub

        Private Sub RemoveGroupButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveGroupButton.Click
            Dim group = TryCast(SecurityGroupsList.SelectedItem, SecurityGroupViewModel)
            If group Is Nothing Then Exit Sub
            ViewModel.SecurityGroups.Remove(group)
            ViewModel.DeletedSecurityGroups.Add(group)
        End Sub

        Private Sub EditGroupPermissionsButton_Click(sender As Object, e As RoutedEventArgs) Handles EditGroupPermissionsButton.Click
            Dim group = TryCast(SecurityGroupsList.SelectedItem, SecurityGroupViewModel)
            If group IsNot Nothing Then EditSecurityGroupPermissionsDelegate?.Invoke(Me, group)
        End Sub

        Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            Dim database = ViewModel.DirectoryDatabase
            Try
                Dim settingsResult = database.WriteSettings(ViewModel.Model)
                If Not settingsResult.Result Then
                    MessageBox.Show(settingsResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
                Dim groupsResult = Await database.WriteSecurityGroupsAsync(ViewModel.SecurityGroups.Select(Function(g) g.Model).ToList)
                If Not groupsResult.Result AndAlso ViewModel.SecurityGroups.Count > 0 Then
                    MessageBox.Show(groupsResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
                For Each group In ViewModel.SecurityGroups.Where(Function(g) g.IsEdited AndAlso g.Model.Reference > 0)
                    Await database.WriteSecurityGroupPermissionsAsync(group.Model.Reference, group.GroupPermissions, False)
                Next
                DialogResult = True
            Catch ex As Exception
                ReportError(Directory6.My.Resources.DirectoryStringResources.SavingDirectorySettingsErrorText, ex, False)
            End Try
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            DialogResult = False
        End Sub
    End Class
End Namespace
