Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Lists the profiles found in the given locations and lets the user pick one, or create a new
''' one when the options allow editing.
''' </summary>
Public Class SelectProfileWindow

    Private _LocationTypes As ProfileDescription.LocationTypeFlags
    Private _Params As New SelectProfileParams

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the name of the profile chosen, or "" when the user cancels.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByVal locationTypes As ProfileDescription.LocationTypeFlags, ByVal title As String, ByVal params As SelectProfileParams) As String
        Dim win As New SelectProfileWindow With {.Title = title}
        win._LocationTypes = locationTypes
        win._Params = If(params, New SelectProfileParams)
        win.NewButton.Visibility = If(win._Params.AllowEditing, Visibility.Visible, Visibility.Collapsed)
        If Not win._Params.ShowOkCancelButtons Then
            win.OkButton.Visibility = Visibility.Collapsed
            win.CancelButton.Content = "Close"
        End If
        win.LoadProfiles(win._Params.SelectedProfileName)
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            Dim selected = TryCast(win.ProfilesListBox.SelectedItem, ProfileDescription)
            win._Params.SelectedProfileName = selected.ProfileName
            Return selected.ProfileName
        End If
        Return ""
    End Function

    Public Overloads Shared Function Show(ByVal locationTypes As ProfileDescription.LocationTypeFlags, ByVal title As String, ByVal params As SelectProfileParams) As String
        Return Show(Nothing, locationTypes, title, params)
    End Function

    Private Sub LoadProfiles(ByVal selectName As String)
        ProfilesListBox.ItemsSource = Profiles.ReadAllProfiles(_LocationTypes)
        ProfilesListBox.SelectedItem = ProfilesListBox.Items.Cast(Of ProfileDescription).FirstOrDefault(Function(p) String.Equals(p.ProfileName, selectName, StringComparison.InvariantCultureIgnoreCase))
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If ProfilesListBox.SelectedItem Is Nothing Then Return
        DialogResult = True
    End Sub

    Private Sub ProfilesListBox_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles ProfilesListBox.MouseDoubleClick
        If _Params.ShowOkCancelButtons AndAlso ProfilesListBox.SelectedItem IsNot Nothing Then DialogResult = True
    End Sub

    Private Sub NewButton_Click(sender As Object, e As RoutedEventArgs) Handles NewButton.Click
        Dim newName As String = ""
        If Not GoodInputbox.Show(Me, "What is the name of the new profile?", newName, "", Title, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.FilenameOnly, 64)) Then Return
        If String.IsNullOrWhiteSpace(newName) Then Return
        If Profiles.CreateProfile(newName.Trim(), newName.Trim()) Then LoadProfiles(newName.Trim())
    End Sub

End Class
