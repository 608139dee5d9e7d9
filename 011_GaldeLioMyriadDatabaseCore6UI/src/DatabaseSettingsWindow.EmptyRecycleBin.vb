' Empties the media recycle folder from the database settings window when its button is clicked,
' but only after the user confirms twice, then reports success in a message box.
Imports Microsoft.Win32
Imports System.Windows.Threading
Imports System.ComponentModel
Imports System.Xml.Serialization

Imports GaldeLio.Common6

Imports Telerik.Windows.Controls
Imports Telerik.Windows.PropertyGrid

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Windows
Imports ___BRGeneral
Imports GaldeLio.MyriadDatabaseCore6.UI.Managers.PrismManagers

Partial Friend Class DatabaseSettingsWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Element Control Handlers, could possibly be moved..."

#Region "DeleteScriptButton"

    Private Async Sub EmptyRecycleBinButton_Click(sender As Object, e As RoutedEventArgs) Handles EmptyRecycleBinButton.Click
        ' String.Format puts a line feed wherever the resource text has a {0} placeholder. No is
        ' the default button, so pressing Enter cancels.
        If MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.AreYouSureYouWantToEmptyMediaRecyleBinRightNowCannotBeUndoneQuestionText, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        ' The second prompt must also be answered Yes before any cleanup runs.
        If MessageBox.Show(String.Format(My.Resources.DatabaseSettingsResources.AreYouAbsolutelySureYouWantToEmptyMediaRecyleBinRightNowImportantThisWillRemoveAllPreviousVersionsMediaItemsQuestionText, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        ' The current Azure connection state is passed into the cleanup call. Awaiting it keeps
        ' the window responsive while the folder is emptied.
        If Await _MyriadDatabase.Media.CleanupMediaRecycleFolderAsync(AzureMethods.AzureStorage.IsConnected, True, Nothing) = True Then
            ' The success message appears only for a True result, and a False result shows
            ' nothing.
            MessageBox.Show(My.Resources.DatabaseSettingsResources.MediaRecycleBinHasBeenEmptiedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)

        End If
    End Sub


#End Region


#End Region


End Class
