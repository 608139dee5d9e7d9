' A modal dialog that lets the user tick artist groups from a list the caller supplies through
' ArtistGroups. It returns DialogResult True only when at least one group is selected. The
' select-all and deselect-all buttons change IsSelected on every item. On load it adopts the
' current thread culture and removes the window control boxes, and in the dark theme it hooks the
' window background.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics

Public Class SelectArtistGroupsWindow
  Implements INotifyPropertyChanged

#Region "Interface Implementations"

  Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#End Region 'Interface Implementations

#Region "Fields"

  Private ReadOnly _WindowWatcher As WindowWatcher = New WindowWatcher(Me)
  Private _ArtistGroups As List(Of SelectableArtistGroup)

#End Region 'Fields

#Region "Methods"

  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  Private Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click
    ' Keeps the dialog open with a warning when nothing is ticked, so a caller that sees True can
    ' rely on a non-empty selection.
    If Not ArtistGroups.Any(Function(group As SelectableArtistGroup) group.IsSelected) Then
      MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectAtLeastOneGroupToAddOrUpdateFromListText,
                      GetApplicationTitle(),
                      MessageBoxButton.OK,
                      MessageBoxImage.Exclamation)
      Return
    End If
    ' Setting DialogResult closes a window opened with ShowDialog and makes ShowDialog return this
    ' value.
    Me.DialogResult = True
  End Sub

  Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click
    Me.DialogResult = False
  End Sub

  Private Sub SelectAllButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles SelectAllButton.Click
    ' Items are changed in place rather than the list being replaced, so the ArtistGroups setter
    ' raises no notice here.
    For Each _Group As SelectableArtistGroup In ArtistGroups
      _Group.IsSelected = True
    Next _Group
  End Sub

  Private Sub DeselectAllButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles DeselectAllButton.Click
    For Each _Group As SelectableArtistGroup In ArtistGroups
      _Group.IsSelected = False
    Next _Group
  End Sub

  Private Sub SelectArtistGroupsWindow_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
    ' WPF bindings format numbers and dates by the element's Language rather than the thread
    ' culture, so Language is set from the thread culture.
    Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    HelperWpf.RemoveWindowControlBoxes(Me)
  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    If Common6.UI.TelerikMethods.Current.IsDarkTheme Then Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
  End Sub

#End Region 'Methods

#Region "Properties"

  Public Property ArtistGroups As List(Of SelectableArtistGroup)
    Get
      Return Me._ArtistGroups
    End Get
    Set(value As List(Of SelectableArtistGroup))
      ' List equality is by reference, so assigning the same list again does nothing, while the
      ' first assignment always notifies, even when it assigns Nothing.
      If Me._ArtistGroups Is Nothing OrElse Not Me._ArtistGroups.Equals(value) Then
        Me._ArtistGroups = value
        NotifyPropertyChanged(NameOf(ArtistGroups))
      End If
    End Set
  End Property

#End Region 'Properties

End Class 'SelectArtistGroupsWindow
