Imports System.Windows

Namespace ContactsUi
    ''' <summary>
    ''' Shows a contact in a ContactView and saves it to the Directory on OK.
    ''' </summary>
    Partial Public Class ContactWindow

        Private ReadOnly _DirectoryDatabase As DirectoryDatabase

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(directoryDb As DirectoryDatabase)
            Me.New()
            _DirectoryDatabase = directoryDb
        End Sub

        ''' <summary>
        ''' Loads the contact with the pick lists of categories and security groups; the delegates
        ''' let the program edit the permissions and allowed station hours it owns.
        ''' </summary>
        Public Async Function InitialiseAsync(contact As Contact,
                                              editPermissions As ContactView.EditPermissionFunction,
                                              populateViewModel As ContactView.PopulateViewModelMethod,
                                              editVoiceSettings As ContactView.EditVoiceSettingsFunction,
                                              populateAllowedStationHours As ContactView.PopulateAllowedStationHoursMethod,
                                              addAllowedStationHours As ContactView.AddAllowedStationHoursFunction,
                                              editAllowedStationHours As ContactView.EditAllowedStationHoursFunction) As Task
            Dim viewModel As New ContactViewModel(If(contact, New Contact)) With {.DirectoryDatabase = _DirectoryDatabase}
            Dim categories As New List(Of BrComboBoxItem)
            For Each category In Await _DirectoryDatabase.ReadContactCategoriesAsync(True)
                viewModel.AddCategoryToList(categories, category)
            Next
            viewModel.ContactCategories = categories
            viewModel.SecurityGroups = If(Await _DirectoryDatabase.ReadSecurityGroupsAsync(True), New List(Of SecurityGroup))

            With TheContactView
                .EditPermissionsDelegate = editPermissions
                .PopulateViewModelDelegate = populateViewModel
                .EditVoiceSettingsDelegate = editVoiceSettings
                .PopulateAllowedStationHoursDelegate = populateAllowedStationHours
                .AddAllowedStationHoursDelegate = addAllowedStationHours
                .EditAllowedStationHoursDelegate = editAllowedStationHours
                .ViewModel = viewModel
            End With
            Title = viewModel.Contact.ToString
        End Function

        Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            HelperWpf.SetFrameworkElementCulture(Me)
        End Sub

        Private Async Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
            Dim contact = TheContactView.ViewModel?.Contact
            If contact Is Nothing Then Exit Sub
            Dim result = Await _DirectoryDatabase.WriteContactAsync(contact, New DirectoryDatabase.WriteParams)
            If result.Result Then
                Close()
            Else
                MessageBox.Show(result.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            Close()
        End Sub
    End Class
End Namespace
