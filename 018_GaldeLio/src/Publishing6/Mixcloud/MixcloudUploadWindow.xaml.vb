' Code-behind for the Mixcloud upload dialog. It exposes bound commands and delegates to a
' publisher passed to the constructor and a view model assigned afterwards. The section commands
' open MixcloudSectionWindow as an owned modal dialog and change the PublishItem's Sections
' collection. OK closes the dialog only when both validation calls finish without throwing.
' Because the constructor does not create a view model, ViewModel must be set before the section
' or OK actions run, since they dereference it.
Imports Prism.Commands
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports System.Windows.Markup
Imports System.Threading

Namespace Publishing6.Mixcloud

Partial Public Class MixcloudUploadWindow
    Implements INotifyPropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        Dim e As New PropertyChangedEventArgs(propName)
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private _ViewModel As MixcloudUploadViewModel

    Public Sub New(publisher As MixcloudPublisher)

        Me.InitializeComponent()
        Me.MixcloudPublisher = publisher
    End Sub
    Public Property MixcloudPublisher As MixcloudPublisher
    Public Property ViewModel As MixcloudUploadViewModel
        Get
            Return _ViewModel
        End Get
        Set(ByVal value As MixcloudUploadViewModel)
            _ViewModel = value
            ' A Nothing property name signals that all properties changed, so every binding on the
            ' window re-reads.
            NotifyPropertyChanged(Nothing)
        End Set
    End Property

    Public Property ChangeAccountCommand As DelegateCommand = New DelegateCommand(AddressOf ChangeAccountAsync)
    Public Property AddSectionCommand As DelegateCommand(Of MixcloudUploadSection) = New DelegateCommand(Of MixcloudUploadSection)(AddressOf AddItemSection)
    Public Property EditSectionCommand As DelegateCommand(Of MixcloudUploadSection) = New DelegateCommand(Of MixcloudUploadSection)(AddressOf EditItemSection)
    Public Property DeleteSectionCommand As DelegateCommand(Of MixcloudUploadSection) = New DelegateCommand(Of MixcloudUploadSection)(AddressOf DeleteItemSection)

    ''' <summary>
    ''' Edits a copy: the fields are copied into newSec, the dialog edits newSec, and they are
    ''' copied back only on confirmation, so cancelling leaves the original section unchanged.
    ''' </summary>
    Private Sub EditItemSection(section As MixcloudUploadSection)
        If section Is Nothing Then
            Exit Sub
        End If

        Dim sw As New MixcloudSectionWindow With {.Owner = Me}
        Dim newSec As New MixcloudUploadSection With {.ArtistName = section.ArtistName,
                              .ChapterName = section.ChapterName,
                              .TrackTitle = section.TrackTitle,
                              .StartDate = section.StartDate,
                              .IsChapter = section.IsChapter}
        sw.ViewModel = New MixcloudUploadSectionViewModel(newSec)

        If sw.ShowDialog Then
            section.ArtistName = newSec.ArtistName
            section.ChapterName = newSec.ChapterName
            section.TrackTitle = newSec.TrackTitle
            section.StartDate = newSec.StartDate
            section.IsChapter = newSec.IsChapter
        End If
    End Sub

    ''' <summary>
    ''' The confirmation prompt names the chapter or the track depending on IsChapter; answering No
    ''' keeps the section.
    ''' </summary>
    Private Sub DeleteItemSection(section As MixcloudUploadSection)
        If section Is Nothing Then
            Exit Sub
        End If
        Dim tx As String
        If section.IsChapter Then
            tx = String.Format("Do you want to delete the Chapter '{0}' ?", section.ChapterName)
        Else
            tx = String.Format("Do you want to delete the Track '{0}' ?", section.TrackTitle)
        End If

        If MessageBox.Show(tx, Common6.___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Me.ViewModel.PublishItem.Sections.Remove(section)
        End If
    End Sub

    ''' <summary>
    ''' Adds the section held by the dialog's view model only when the dialog is confirmed.
    ''' </summary>
    Private Sub AddItemSection()
        Dim sw As New MixcloudSectionWindow With {.Owner = Me}
        sw.ViewModel = New MixcloudUploadSectionViewModel(New MixcloudUploadSection)
        If sw.ShowDialog Then
            Me.ViewModel.PublishItem.Sections.Add(sw.ViewModel.Section)
        End If
    End Sub

    ''' <summary>
    ''' Validate runs first, then ValidateAudioFile(False). If either throws, its message is shown
    ''' as a warning and DialogResult stays unset, so the dialog remains open for correction.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Try
            Me.ViewModel.PublishItem.Validate()
            Me.ViewModel.PublishItem.ValidateAudioFile(False)
            DialogResult = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Common6.___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Try
            ' Setting DialogResult on a modally shown window closes it.
            DialogResult = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dropping onto the picker resets its range. Called at any time on day D, the minimum becomes
    ''' midnight at the start of D+1 and the maximum becomes midnight on day D one year later.
    ''' </summary>
    Private Sub PublishDatePicker_Drop(sender As Object, e As DragEventArgs) Handles PublishDatePicker.Drop
        Dim tomorrow As Date = Now.AddDays(1)

        Me.PublishDatePicker.Minimum = New Date(tomorrow.Year, tomorrow.Month, tomorrow.Day, 0, 0, 0)
        Dim nextyear As Date = Now.AddYears(1)
        Me.PublishDatePicker.Maximum = New Date(nextyear.Year, nextyear.Month, nextyear.Day, 0, 0, 0)
    End Sub

    Private Sub MixcloudUploadWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Uses the current thread's culture so bound dates and numbers are formatted for the user.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
        HelperWpf.RemoveWindowControlBoxes(Me)
    End Sub

    ''' <summary>
    ''' An Async Sub is used because it serves as a command callback. No is the default button, and
    ''' any answer other than No proceeds. Stored authentication is cleared only when the settings
    ''' are MixcloudSettings. This window is set as ParentElement before
    ''' CheckIsAuthorisedAsync(False) is awaited, and any exception from it is shown as a warning
    ''' rather than propagated.
    ''' </summary>
    Private Async Sub ChangeAccountAsync()
        If MessageBox.Show("Do you want to change which Mixcloud account you are publishing to ?", Common6.___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            Dim ms = TryCast(Me?.MixcloudPublisher?.Settings, MixcloudSettings)
            ms?.ClearAuthentication()
            Me.MixcloudPublisher.ParentElement = Me
            Try
                Await Me.MixcloudPublisher.CheckIsAuthorisedAsync(False)
            Catch ex As Exception
                MessageBox.Show(ex.Message, Common6.___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End If
    End Sub
End Class
End Namespace
