' Code-behind for a dialog that edits one Mixcloud upload section, which is either a named chapter
' or an artist and track entry with a start date. Edits stay in the bound view model until OK
' passes validation. Only then are they copied into the view model's Section, and the dialog
' closes with a True result.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Publishing6.Mixcloud

Namespace Publishing6
Public Class MixcloudSectionWindow
    Implements INotifyPropertyChanged

#Region "Data Bound Items"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _ViewModel As MixcloudUploadSectionViewModel
    Public Property ViewModel As MixcloudUploadSectionViewModel
        Get
            Return Me._ViewModel
        End Get
        Set(ByVal value As MixcloudUploadSectionViewModel)
            If Me._ViewModel Is Nothing OrElse Me._ViewModel.Equals(value) = False Then
                Me._ViewModel = value
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property

#End Region


    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Try
            ' Check that the values are sufficient.
            Dim Section As New MixcloudUploadSection()
            Section.IsChapter = Me.ViewModel.IsChapter
            Section.ChapterName = Me.ViewModel.ChapterName
            Section.ArtistName = Me.ViewModel.ArtistName
            Section.TrackTitle = Me.ViewModel.TrackTitle
            Section.StartDate = Me.ViewModel.StartDate
            Section.Validate()

            ' If we got here, then there are no errors
            If Me.ViewModel.IsChapter = True Then
                Me.ViewModel.Section.ChapterName = Me.ViewModel.ChapterName
                Me.ViewModel.Section.ArtistName = ""
                Me.ViewModel.Section.TrackTitle = ""
            Else
                Me.ViewModel.Section.ChapterName = ""
                Me.ViewModel.Section.ArtistName = Me.ViewModel.ArtistName
                Me.ViewModel.Section.TrackTitle = Me.ViewModel.TrackTitle
            End If
            Me.ViewModel.Section.IsChapter = Me.ViewModel.IsChapter
            Me.ViewModel.Section.StartDate = Me.ViewModel.StartDate

            ' Setting DialogResult closes a window shown with ShowDialog and hands True back to
            ' the caller. This line is reached only when nothing above threw.
            Me.DialogResult = True

        Catch ex As Exception
            ' Any exception, including a failed Validate, is shown as a warning, and the dialog
            ' stays open so the entry can be corrected.
            MessageBox.Show(ex.Message, ___BRGeneral.GetApplicationTitle(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Me.DialogResult = False
    End Sub

    Private Sub MixcloudSectionWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Set the icon
        If Me.Owner IsNot Nothing Then
            ' The dialog takes its owner's icon; with no owner it keeps its own.
            Me.Icon = Me.Owner.Icon
        End If
    End Sub

    Private Sub ChapterRadioButton_Click(sender As Object, e As RoutedEventArgs)
        ' Picking a kind moves focus to the first field that kind uses.
        Me.ChapterNameTextBox.Focus()
    End Sub

    Private Sub TrackRadioButton_Click(sender As Object, e As RoutedEventArgs)
        Me.ArtistNameTextbox.Focus()
    End Sub

End Class

End Namespace
