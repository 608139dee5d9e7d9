' Runs a dialog for editing a list of strings. The constructor copies the caller's list into an
' observable collection, and the Add and Remove commands change it. Every change marks the window
' edited and re-evaluates the commands' enabled state. Add accepts only names that are new,
' compared case-insensitively, and free of path-invalid characters and slashes. OK and Cancel set
' DialogResult, and the caller then reads Items and IsEdited.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports Prism.Commands

Public Class StringListWindow
  Implements ComponentModel.INotifyPropertyChanged

  Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
  End Sub

  Sub New(items As List(Of String))
    Me.InitializeComponent()
    ' A null or empty list keeps the initial empty collection, so Items is not Nothing after
    ' construction.
    If Not items Is Nothing AndAlso items.Any Then
      Me.Items = New ObservableCollection(Of String)(items)
    End If
    ' Reset last so the window starts unedited even if the setter's Clear raised
    ' CollectionChanged.
    Me.IsEdited = False

  End Sub

  ''' <summary>
  ''' WithEvents moves the CollectionChanged handler to each newly assigned collection, so edits to
  ''' the current list are tracked.
  ''' </summary>
  Private WithEvents _Items As New ObservableCollection(Of String)

  Property Items As ObservableCollection(Of String)
    Get
      Return _Items
    End Get
    Set(value As ObservableCollection(Of String))
      ' The previous collection is emptied before it is replaced, so any other holder of that
      ' instance sees it cleared.
      If _Items Is Nothing OrElse Not _Items.Equals(value) Then
        If _Items IsNot Nothing Then
          _Items.Clear()
        End If
        _Items = value
        NotifyPropertyChanged("Items")
      End If
    End Set
  End Property

  Private _IsEdited As Boolean

  Property IsEdited As Boolean
    Get
      Return _IsEdited
    End Get
    Set(value As Boolean)
      If Not _IsEdited.Equals(value) Then
        _IsEdited = value
        NotifyPropertyChanged("IsEdited")
      End If
    End Set
  End Property

  Private _AddCommand As DelegateCommand = New DelegateCommand(AddressOf AddWord, AddressOf CanAddWord)

  ReadOnly Property AddCommand As DelegateCommand
    Get
      Return _AddCommand
    End Get
  End Property

  Private Sub AddWord()

    ' A duplicate is ignored without a message, so "News" is not added when "news" exists, and the
    ' text stays in the box.
    If Items.Contains(AddTextbox.Text, StringComparer.InvariantCultureIgnoreCase) Then Return

    Dim aReservedChars As List(Of Char) = IO.Path.GetInvalidPathChars.ToList
    aReservedChars.Add(Chr(92))    '\
    aReservedChars.Add(Chr(47))    '/

    ' Intersect yields distinct characters, so "a/b/c" reports a single "/".
    Dim aBadChars() As Char = AddTextbox.Text.ToCharArray.Intersect(aReservedChars).ToArray

    If aBadChars.Any Then

      MessageBox.Show(String.Format("The name entered contains the following characters which are not allowed:{0}{1}{2}",
      Environment.NewLine, Environment.NewLine, New String(aBadChars)),
      GetApplicationTitle,
      MessageBoxButton.OK, MessageBoxImage.Exclamation)

      Return

    End If

    Items.Add(AddTextbox.Text)
    AddTextbox.Text = ""

    RaiseAllDelegateCommandCanExecutes(Me)

  End Sub

  Private Function CanAddWord() As Boolean

    ' Whitespace-only text cannot be added; TextChanged re-evaluates this on each edit.
    Return Not String.IsNullOrWhiteSpace(AddTextbox.Text)

  End Function

  Private _RemoveCommand As DelegateCommand = New DelegateCommand(AddressOf RemoveWord, AddressOf CanRemoveWord)

  ReadOnly Property RemoveCommand As DelegateCommand
    Get
      Return _RemoveCommand
    End Get
  End Property

  Private Sub RemoveWord()

    If ItemsListbox.SelectedIndex < 0 Then Return
    Items.Remove(ItemsListbox.SelectedItem)
    RaiseAllDelegateCommandCanExecutes(Me)

  End Sub

  Private Function CanRemoveWord() As Boolean

    ' Removal needs a non-empty list and a selection; SelectionChanged refreshes this guard.
    Return Items.Any() AndAlso Not ItemsListbox.SelectedIndex < 0

  End Function

  Private Sub AddTextbox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles AddTextbox.TextChanged

    RaiseAllDelegateCommandCanExecutes(Me)

  End Sub

  Private Sub _Items_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _Items.CollectionChanged

    RaiseAllDelegateCommandCanExecutes(Me)
    ' Any add, remove or clear on the current collection marks the list as edited.
    IsEdited = True

  End Sub

  Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click

    ' Setting DialogResult closes a window shown with ShowDialog and hands this value to the
    ' caller.
    Me.DialogResult = True

  End Sub

  Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click

    Me.DialogResult = False

  End Sub

  Private Sub AddTextbox_KeyUp(sender As Object, e As Input.KeyEventArgs) Handles AddTextbox.KeyUp

    ' Enter acts like the Add button, but only when the command's guard passes.
    If e.Key = Input.Key.Enter AndAlso AddCommand.CanExecute Then
      AddCommand.Execute()
    End If

  End Sub

  Private Sub ItemsListbox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ItemsListbox.SelectionChanged

    RemoveCommand.RaiseCanExecuteChanged()

  End Sub

  Private Sub StringListWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    ' Bindings in this window format with the current thread culture.
    Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

    HelperWpf.RemoveWindowControlBoxes(Me)

  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)

    If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)

  End Sub

End Class
