' Lets the user edit one Mixcloud upload section, which is either a named chapter or an
' artist/track entry with a start time. The view model copies the section's fields into its own
' bindable properties, so edits touch only that copy until the user confirms. On OK, the window
' validates a new section built from the edited values and writes them back into the wrapped
' Section only if validation passes. Cancel sets the dialog result and leaves the section as it
' was. ViewModel must be set before OK is clicked, because the write-back goes through
' ViewModel.Section.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Publishing6.Mixcloud

Namespace Mixcloud
''' <summary>
''' Wrapper class around the UploadSection to allow WPF binding
''' </summary>
Public Class MixcloudUploadSectionViewModel
  Implements INotifyPropertyChanged

  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Public Sub New(theSection As MixcloudUploadSection)
    Me.Section = theSection
  End Sub

  Private _Section As MixcloudUploadSection
  Public Property Section As MixcloudUploadSection
    Get
      Return _Section
    End Get
    Set(ByVal value As MixcloudUploadSection)
      ' While the field is Nothing, any assignment goes through, including Nothing itself.
      ' Otherwise an equal section is ignored, so the copied fields are not reloaded.
      If _Section Is Nothing OrElse Not _Section.Equals(value) Then
        _Section = value
        If _Section IsNot Nothing Then
          ' Each assignment goes through the property setter, so bound controls are notified field
          ' by field before the Section notification.
          ChapterName = _Section.ChapterName
          ArtistName = _Section.ArtistName
          TrackTitle = _Section.TrackTitle
          StartTime = _Section.StartTime
          IsChapter = _Section.IsChapter
        Else
          ChapterName = ""
          ArtistName = ""
          TrackTitle = ""
          StartTime = TimeSpan.Zero
        End If
        NotifyPropertyChanged("Section")
      End If
    End Set
  End Property

  Private _ChapterName As String
  Public Property ChapterName As String
    Get
      Return _ChapterName
    End Get
    Set(ByVal value As String)
      ' A Nothing field always accepts the value and raises the event, even when the value is also
      ' Nothing.
      If _ChapterName Is Nothing OrElse Not _ChapterName.Equals(value) Then
        _ChapterName = value
        NotifyPropertyChanged("ChapterName")
      End If
    End Set
  End Property
  Private _ArtistName As String
  Public Property ArtistName As String
    Get
      Return _ArtistName
    End Get
    Set(ByVal value As String)
      If _ArtistName Is Nothing OrElse Not _ArtistName.Equals(value) Then
        _ArtistName = value
        NotifyPropertyChanged("ArtistName")
      End If
    End Set
  End Property

  Private _TrackTitle As String
  Public Property TrackTitle As String
    Get
      Return _TrackTitle
    End Get
    Set(ByVal value As String)
      If _TrackTitle Is Nothing OrElse Not _TrackTitle.Equals(value) Then
        _TrackTitle = value
        NotifyPropertyChanged("TrackTitle")
      End If
    End Set
  End Property

  Private _StartTime As TimeSpan
  Public Property StartTime As TimeSpan
    Get
      Return _StartTime
    End Get
    Set(ByVal value As TimeSpan)
      ' TimeSpan is a value type and cannot be Nothing, so only a real change raises the event.
      If Not _StartTime.Equals(value) Then
        _StartTime = value
        NotifyPropertyChanged("StartTime")
      End If
    End Set
  End Property

  Private _IsChapter As Boolean
  Public Property IsChapter As Boolean
    Get
      Return _IsChapter
    End Get
    Set(ByVal value As Boolean)
      If Not _IsChapter.Equals(value) Then
        _IsChapter = value
        NotifyPropertyChanged("IsChapter")
      End If
    End Set
  End Property
End Class

Partial Public Class MixcloudSectionWindow
  Inherits Window
  Implements INotifyPropertyChanged

  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
    ' Validation runs on a throwaway section, so a failed check leaves the wrapped Section
    ' unchanged.
    Dim validateResult = New MixcloudUploadSection With {.IsChapter = ViewModel.IsChapter, .ChapterName = ViewModel.ChapterName, .ArtistName = ViewModel.ArtistName, .TrackTitle = ViewModel.TrackTitle, .StartTime = ViewModel.StartTime}.Validate
    ' VB string comparison treats Nothing as "", so only a non-empty message stops the save.
    If validateResult.FailOrExceptionMessage > "" Then
      MessageBox.Show(validateResult.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Return
    End If

    ' Only the fields for the chosen mode are kept. For example, saving a chapter called "Intro"
    ' stores "Intro" and blanks ArtistName and TrackTitle, so no stale values from the other mode
    ' remain.
    If ViewModel.IsChapter Then
      ViewModel.Section.ChapterName = ViewModel.ChapterName
      ViewModel.Section.ArtistName = ""
      ViewModel.Section.TrackTitle = ""
    Else
      ViewModel.Section.ChapterName = ""
      ViewModel.Section.ArtistName = ViewModel.ArtistName
      ViewModel.Section.TrackTitle = ViewModel.TrackTitle
    End If
    ViewModel.Section.IsChapter = ViewModel.IsChapter
    ViewModel.Section.StartTime = ViewModel.StartTime
    ' Setting DialogResult closes a window opened with ShowDialog and returns True to the caller.
    Me.DialogResult = True
  End Sub

  Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
    Me.DialogResult = False
  End Sub

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub MixcloudSectionWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    HelperWpf.SetFrameworkElementCulture(Me)
    HelperWpf.RemoveWindowControlBoxes(Me)
  End Sub

  Private _ViewModel As MixcloudUploadSectionViewModel
  Public Property ViewModel As MixcloudUploadSectionViewModel
    Get
      Return _ViewModel
    End Get
    Set(ByVal value As MixcloudUploadSectionViewModel)
      ' The same guard as in the view model: the first assignment always notifies, and after that
      ' an equal view model is ignored.
      If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
        _ViewModel = value
        NotifyPropertyChanged("ViewModel")
      End If
    End Set
  End Property

  Private Sub ChapterRadioButton_Click(sender As Object, e As RoutedEventArgs)
    ' Moves focus to the text box for the mode just chosen, so the user can type straight away.
    ChapterNameTextBox.Focus()
  End Sub
  Private Sub TrackRadioButton_Click(sender As Object, e As RoutedEventArgs)
    ArtistNameTextbox.Focus()
  End Sub
  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    ' The window handle exists once the source is initialized, so the background hook runs here
    ' and only under the dark theme.
    If TelerikMethods.Current.IsDarkTheme Then
      BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub
End Class
End Namespace
