' Hosts the segue editor view in a window and routes window-level events to it. DisplaySegue
' initialises the editor on first use and loads a log item with its related items. The Closing
' handler guards against losing work, and PreviewKeyDown maps keys to the editor's commands.
' Closing and saving cooperate through _closeAfterSave, which lets a second, programmatic close
' skip the prompts after a successful save.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6.UI

''' <summary>
''' Interaction logic for SegueEditorWindow.xaml
''' </summary>
Partial Public Class SegueEditorWindow
    ''' <summary>
    ''' Set only after a save succeeds inside the Closing handler. It lets the re-queued Close pass
    ''' straight through.
    ''' </summary>
    Private _closeAfterSave As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Only in the dark theme is the window hooked for its background colour.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub SegEditWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

    ''' <summary>
    ''' As an Async Sub this cannot be awaited by callers, and Task.Yield hands control back to the
    ''' caller before any editor work starts. Initialisation runs only when the view reports it has
    ''' not happened yet; the segue is then shown using the tile preferences' waveform setting.
    ''' </summary>
    Public Async Sub DisplaySegue(ByVal item As LogItem, ByVal relatedItems As IEnumerable(Of LogItem))
        Await Task.Yield()
        If Not SegEditView.IsSegueEditorInitialized Then Await SegEditView.InitializeSegueEditorAsync()
        Await SegEditView.SegueEditor.DisplaySegueAsync(item, relatedItems, CType(SegEditView.TilePreferences, SegEditTilePreferences).ShowWaveforms, True)
    End Sub

    Private Async Sub SegueEditorWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        ' A close issued after a successful save skips every check below.
        If _closeAfterSave Then Exit Sub
        With SegEditView
            If .SegueEditor Is Nothing Then Exit Sub
            With .SegueEditor
                'Cancel closing if the editor is doing something.
                If .IsBusy Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.SegueeditorCurrentlyBusyNeedToWaitBeforeYouCanCloseItText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    e.Cancel = True
                    Exit Sub
                End If

                ' Playback is stopped before the unsaved-changes prompt, so nothing keeps playing
                ' while the user decides.
                .StopSegueCommand.Execute()
                If .IsEdited Then
                    'If there are unsaved changes, save them before closing.
                    Select Case MessageBox.Show(My.Resources.PlayoutStringResources.ThisSegueHasBeenEditedDoYouWantToSaveItQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                        Case Is = MessageBoxResult.No
                            Exit Sub
                        Case Is = MessageBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        ' The close must be cancelled before the first Await, because this handler
                        ' returns to the caller there and the event's outcome is read at that
                        ' point. Saving then finishes asynchronously. If it succeeds, a fresh
                        ' Close is queued on the dispatcher with _closeAfterSave set; a failed
                        ' save leaves the window open.
                        Case Else
                            'Save the segue and close the editor
                            e.Cancel = True
                            If Await .SaveSegueAsync Then
                                _closeAfterSave = True
                                Dispatcher.BeginInvoke(New Action(AddressOf Close))
                            End If
                            Exit Sub
                    End Select
                End If
            End With
        End With
        ' Returns focus to the owner window, if there is one; any exception from this is
        ' swallowed.
        Try
            Owner?.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handled in the preview phase so these shortcuts act before child controls consume the keys.
    ''' Keys are ignored until the editor exists.
    ''' </summary>
    Private Sub SegueEditorWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.PreviewKeyDown
        If SegEditView.SegueEditor IsNot Nothing Then
            With SegEditView.SegueEditor
                Select Case e.Key
                    Case Key.Space
                        ' Shift+Space runs the secondary action and plain Space the primary one;
                        ' both are marked handled.
                        If e.KeyboardDevice.Modifiers And ModifierKeys.Shift Then
                            'Stop playback.
                            .SecondaryActionCommand.Execute()
                            e.Handled = True
                        Else
                            'Start/stop playback
                            .PrimaryActionCommand.Execute()
                            e.Handled = True
                        End If
                    Case Key.Enter
                        'Confirm whatever prompt may be shown.
                        If .ShowConfirmActions Then
                            .ConfirmActionCommand.Execute()
                            e.Handled = True
                        End If
                    Case Key.N
                        ' N starts the next item only when no confirmation prompt is showing and
                        ' the editor allows it.
                        If Not .ShowConfirmActions And .CanStartNextItem Then
                            .StartNextItemCommand.Execute()
                            e.Handled = True
                            Exit Sub
                        End If
                    Case Key.S
                        ' Ctrl+S saves only when there are edits and the save command can run; the
                        ' key is not marked handled.
                        If e.KeyboardDevice.Modifiers And ModifierKeys.Control Then
                            If .IsEdited AndAlso .SaveSegueCommand.CanExecute() Then
                                .SaveSegueCommand.Execute()
                            End If
                        End If
                    ' Escape resolves in priority order: decline an open prompt, otherwise stop
                    ' playback or recording, otherwise close the window, which runs the Closing
                    ' checks above.
                    Case Key.Escape
                        If .ShowConfirmActions Then
                            'Close whatever prompt may be shown.
                            .DeclineActionCommand.Execute()
                            e.Handled = True
                        Else
                            Select Case .Status
                                Case SegueEditor.StatusEnum.Playing
                                    'Stop playback. 
                                    .StopSegueCommand.Execute()
                                Case SegueEditor.StatusEnum.Recording
                                    .StopSegueRecordingCommand.Execute()
                                Case Else
                                    'Close the window.
                                    Me.Close()
                            End Select
                        End If
                        ' Escape is marked handled whichever branch ran.
                        e.Handled = True
                End Select
            End With
        End If
    End Sub

End Class
