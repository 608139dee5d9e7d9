' Code-behind for a details panel that lets the user choose an external audio file for the media
' item held by a SmoothEditViewModel, either by typing a path or through a browse prompt. The
' ViewModel dependency property is copied into a WithEvents field, so the panel follows the events
' of whichever view model is current. Path edits flow from the text box into
' SetNewExternalAudioFile. The view model's ExternalAudioFileChanged event flows back into the
' text box, and string comparisons on each side stop the two from echoing. Time picker spins are
' also reduced to single-unit steps.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands
Imports TimeSpanPicker = Telerik.Windows.Controls.TimeSpanPicker

''' <summary>
''' Interaction logic for MediaEditorExternalAudioDetailsControl.xaml
''' </summary>
Public Class MediaEditorExternalAudioDetailsControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Passing Nothing as propName tells WPF bindings that every property may have changed.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Makes spinning the seconds or minutes section step by exactly one of that unit from the
    ''' current value. Typed edits (SpinAction None) and other sections keep the picker's own value.
    ''' For example, spinning up the minutes at 00:04:30 gives 00:05:30.
    ''' </summary>
    Private Sub TimeSpanPicker_ValueEditing(sender As Object, e As Telerik.Windows.Controls.TimeSpanPicker.ValueEditingEventArgs)
        If e.NewValue.HasValue = False OrElse e.SpinAction = TimeSpanPicker.SpinAction.None Then
            Return
        End If

        Dim direction As Integer = If(e.SpinAction = TimeSpanPicker.SpinAction.SpinUp OrElse e.SpinAction = TimeSpanPicker.SpinAction.PageUp, 1, -1)

        Select Case e.SectionType
            Case TimeSpanPicker.EditSectionType.Second
                e.NewValue = e.CurrentValue.Value.Add(TimeSpan.FromSeconds(direction))
            Case TimeSpanPicker.EditSectionType.Minute
                e.NewValue = e.CurrentValue.Value.Add(TimeSpan.FromMinutes(direction))
        End Select
    End Sub

    Private Sub FilePathTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles FilePathTextBox.TextChanged
        If ViewModel?.MediaItem Is Nothing Then
            Return
        End If

        ' This check is case-sensitive, so text written back by the view model handler normally
        ' matches and is not sent again.
        If Not String.Equals(Me.FilePathTextBox.Text, ViewModel?.MediaItem?.MediaLocation) Then
            ViewModel.SetNewExternalAudioFile(Me.FilePathTextBox.Text, True)
        End If
    End Sub

    Private Sub ThisDetailsControl_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ThisDetailsControl.IsVisibleChanged
    End Sub


    Public ReadOnly Property BrowseForFileCommand As DelegateCommand = New DelegateCommand(AddressOf BrowseForFile)
    Private Sub BrowseForFile()
        Dim files = DbCoreUIShared.PromptForMediaToImport(ViewModel?.CurrentUser, False, True, ViewModel?.MediaItem?.MediaLocation)
        Dim file = files?.FirstOrDefault

        ' A cancelled prompt, a missing view model, or picking the current file again changes
        ' nothing.
        If String.IsNullOrWhiteSpace(file) OrElse ViewModel Is Nothing OrElse String.Equals(ViewModel.MediaItem?.MediaLocation, file) Then
            Return
        End If

        ViewModel.SetNewExternalAudioFile(file, True)
    End Sub

    Public Property ViewModel As SmoothEditViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get

        Set(value As SmoothEditViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(SmoothEditViewModel), GetType(MediaEditorExternalAudioDetailsControl), New PropertyMetadata(AddressOf ViewModelUpdated))
    Private Shared Sub ViewModelUpdated(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim vm As MediaEditorExternalAudioDetailsControl = d
        ' Copying into the WithEvents field moves the event handlers below from the old view model
        ' to the new one.
        vm._ViewModel = e.NewValue

        Call HelperWpf.RaiseAllDelegateCommandCanExecutes(vm)
        vm.NotifyPropertyChanged(Nothing)
    End Sub

    Private WithEvents _ViewModel As SmoothEditViewModel

    Private Sub _ViewModel_ExternalAudioFileChanged(sender As SmoothEditViewModel, newInfo As MediaItem) Handles _ViewModel.ExternalAudioFileChanged
        ' Setting Text here raises TextChanged, which returns without calling the view model when
        ' the text equals MediaLocation.
        If Not String.Equals(Me.FilePathTextBox.Text, ViewModel?.MediaItem?.MediaLocation, StringComparison.OrdinalIgnoreCase) Then
            If String.IsNullOrWhiteSpace(ViewModel?.MediaItem?.MediaLocation) Then
                Me.FilePathTextBox.Text = ""
            Else
                Me.FilePathTextBox.Text = ViewModel?.MediaItem?.MediaLocation
            End If
        End If
    End Sub
    Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        Select Case e.PropertyName
            Case "MyriadDatabase"
                Call HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
                Call NotifyPropertyChanged(Nothing)
        End Select
    End Sub

End Class
