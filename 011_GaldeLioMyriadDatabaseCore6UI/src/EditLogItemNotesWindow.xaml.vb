' Lets the user edit one log item's presenter note text, and offers live-read scripts as
' replacement text. The constructor copies the text of the item's first presenter note, or first
' type 501 note, into FirstPresenterNote. That is a separate ItemNote the window binds to, so
' edits do not touch the log item until OK. ProcessOk writes the result back in one of three ways:
' it adds the buffer as a new note, updates the existing note, or removes presenter and
' listener-request notes when the text is empty. Picking a script, either from the list or through
' SelectFileCommand, asks for confirmation and then replaces the buffer text with the script's
' Reference.
Imports System.ComponentModel
Imports System.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadDatabaseCore6.Admin
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.VisualBasic.ApplicationServices
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.ToastNotifications
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Common6.Metrics

Public Class EditLogItemNotesWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Private _WindowWatcher As New WindowWatcher(Me)
    Private _LogItem As LogItem
    Private _LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
    Private _ShowLargeFonts As Boolean

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
        Get
            Return _LiveReadScripts
        End Get
        Set(value As List(Of MyriadDatabaseBase.LiveReadScriptInfo))
            ' List does not override Equals, so this compares references. A different list with
            ' equal contents still notifies, and assigning Nothing over Nothing also notifies
            ' because the first test passes.
            If _LiveReadScripts Is Nothing OrElse Not _LiveReadScripts.Equals(value) Then
                _LiveReadScripts = value
                NotifyPropertyChanged("LiveReadScripts")
            End If
        End Set
    End Property

    Public Property ShowLargeFonts As Boolean
        Get
            Return _ShowLargeFonts
        End Get
        Set(value As Boolean)
            If Not _ShowLargeFonts.Equals(value) Then
                _ShowLargeFonts = value
                NotifyPropertyChanged("ShowLargeFonts")
            End If
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' theItem must not be Nothing because its Notes are read at once. A Nothing or empty Notes
    ''' list leaves the buffer with empty text.
    ''' </summary>
    Public Sub New(ByVal theItem As LogItem, liveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo), ByVal showLargeFonts As Boolean)
        Me.New()
        Me._LogItem = theItem
        Me.LiveReadScripts = liveReadScripts
        Me.ShowLargeFonts = showLargeFonts
        If Me._LogItem.Notes IsNot Nothing AndAlso Me._LogItem.Notes.Count > 0 Then
            ' Only the first note of either type is copied. Later matching notes are left as they
            ' are.
            Dim firstNote = Me._LogItem.Notes.FirstOrDefault(Function(i) i.NoteType = MyriadMediaEngineCore6.NoteType.NotesTypeEnum.NotesPresenterNotes OrElse i.NoteType = 501)
            If firstNote IsNot Nothing Then
                Me.FirstPresenterNote.Notes = firstNote.Notes
            End If
        End If
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            Call BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' Working copy for the window's bindings. It starts empty and is attached to the log item only
    ''' if OK finds no matching note.
    ''' </summary>
    Public ReadOnly Property FirstPresenterNote As New ItemNote("", MyriadMediaEngineCore6.NoteType.NotesTypeEnum.NotesPresenterNotes)

    Public ReadOnly Property OkCommand As DelegateCommand = New DelegateCommand(AddressOf ProcessOk)

    Private Sub ProcessOk()
        ' VB string comparison treats Nothing as empty, so this is true only for text of at least
        ' one character.
        If FirstPresenterNote.Notes > "" Then
            Dim firstNote = Me._LogItem.Notes.FirstOrDefault(Function(i) i.NoteType = MyriadMediaEngineCore6.NoteType.NotesTypeEnum.NotesPresenterNotes OrElse i.NoteType = 501)
            If firstNote Is Nothing Then
                ' The buffer object itself is added, so the log item and this window then share
                ' it.
                Me._LogItem.Notes.Add(Me.FirstPresenterNote)
            Else
                firstNote.Notes = Me.FirstPresenterNote.Notes
            End If
        Else
            ' ToList takes a snapshot of the matches first, because removing from Notes while
            ' enumerating the live query would throw.
            For Each n In Me._LogItem.Notes.Where(Function(i) i.NoteType = MyriadMediaEngineCore6.NoteType.NotesTypeEnum.NotesPresenterNotes OrElse i.NoteType = MyriadMediaEngineCore6.NoteType.NotesTypeEnum.ListenerRequest).ToList
                Me._LogItem.Notes.Remove(n)
            Next
        End If

        Call Me._WindowWatcher.UserClickedOk()
        ' Setting DialogResult closes the dialog and makes ShowDialog return True.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Call Me._WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub EditTextWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF bindings format numbers and dates by the element's Language, which defaults to
        ' en-US. Setting it here makes them follow the thread's culture.
        Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        Call HelperWpf.RemoveWindowControlBoxes(Me)
    End Sub

    Private Sub ListBox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            ' Clearing the selection in Finally raises this event again with nothing added. These
            ' checks make that second call do nothing.
            If e.AddedItems Is Nothing OrElse e.AddedItems.Count = 0 Then
                Exit Sub
            End If
            Dim info = TryCast(e.AddedItems(0), MyriadDatabaseBase.LiveReadScriptInfo)
            If info Is Nothing Then
                Exit Sub
            End If
            ' No is the default answer, so choosing it keeps the current text.
            If MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText, info.Header), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                Exit Sub
            End If
            Me.FirstPresenterNote.Notes = info.Reference
        Catch ex As Exception
        Finally
            ' Deselecting lets the same script be picked again, because selecting an already
            ' selected item raises no SelectionChanged.
            DirectCast(sender, System.Windows.Controls.ListBox).SelectedItem = Nothing
        End Try
    End Sub

    Public ReadOnly Property SelectFileCommand As New DelegateCommand(Of Object)(AddressOf SelectFile)

    ''' <summary>
    ''' The parameter is late-bound, so Header and Reference are looked up at run time. If they are
    ''' missing, the exception falls into the empty Catch and the text stays unchanged.
    ''' </summary>
    Private Sub SelectFile(e As Object)
        Try
            If MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText, e.Header),
                               GetApplicationTitle,
                               MessageBoxButton.YesNo,
                               MessageBoxImage.Question,
                               MessageBoxResult.No) = MessageBoxResult.No Then
                Exit Sub
            End If
            FirstPresenterNote.Notes = e.Reference
        Catch ex As Exception
        End Try
    End Sub

End Class
