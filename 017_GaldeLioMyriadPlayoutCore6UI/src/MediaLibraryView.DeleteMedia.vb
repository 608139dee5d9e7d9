' Deletes the media item selected in the library view after the user confirms, with a docked
' progress bar shown while the database delete runs. The steps run in a fixed order: record a
' metric, read the selection, confirm, show progress, await the delete, report any failure,
' release the progress bar, then remove the item from the filtered list only on success. A small
' argument class holding a media item view model is also declared.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.ExportRules
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPublicData.Core
Imports Telerik.Windows.Controls
Imports System.Windows.Shell
Imports System.Windows.Threading

Partial Public Class MediaLibraryView
    Inherits System.Windows.Controls.UserControl

#Region " Used Class Variables "

#End Region

#Region " Public Classes "

    Public Class MediaItemLeftDoubleClickedArgs

        Public MediaItemViewModel As MediaItemViewModel

    End Class

#End Region

#Region " Protected Routed Events "

#End Region

#Region " Used in this User Control "

    ''' <summary>
    ''' Delete Media List
    ''' </summary>
    Private Async Sub ExecuteDeleteMediaAsync()

        ' The caller type is worked out from the current stack trace, so the metric records how
        ' the delete command was invoked.
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim properties As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()}}
        MetricsWatcher.TrackEvent("DeleteItem", properties, Nothing)

        ' The null-conditional chain gives Nothing when the view model or its filtered list is
        ' missing, so the method returns without prompting.
        Dim viewModelItem As MediaItemViewModel = _ViewModel?.FilteredDisplayItems?.SelectedItem
        If viewModelItem Is Nothing Then
            Return
        End If

        Dim item As MediaItemViewModel = viewModelItem
        ' No is the default button, so pressing Enter cancels the delete.
        If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToDeleteItem01Text, item.MediaId, item.ItemTitle), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question,
            MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        ' progress may be Nothing; it is still passed to the delete and release calls.
        Dim progress As ProgressClass = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.IndeterminateStriped)
        If progress IsNot Nothing Then
            progress.MultiLineCaption = String.Format(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.DatabaseResources.DeletingMediaItemValueText, item.MediaId.ToString())
            AppCallback.DisplayDockedProgressBar(Me, progress)
        End If

        Dim r As BooleanResult = Await MyriadDatabase.Media.DeleteItemAsync(item.MediaId, progress, New DeleteItemParams(MyriadMedia.WriteMediaItemFlags.OnlineStatus))

        ' If r is Nothing, the comparison gives Nothing and no message is shown; the check on
        ' success below also fails, so the list is left as it is.
        If r?.Result = False Then
            MessageBox.Show($"{r?.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If

        ' MessageBox.Show blocks, so after a failure the progress bar stays docked until the user
        ' closes the message.
        AppCallback.ReleaseDockedProgressBar(Me, progress)

        If r?.Result = True Then
            Try
                Dim source = _ViewModel.FilteredDisplayItems
                ' Any exception from the removal is swallowed, so the database delete stands even
                ' if the list is not updated.
                source.Remove(viewModelItem)

            Catch ex As Exception
            End Try

        End If

        item = Nothing

    End Sub

#End Region

End Class
