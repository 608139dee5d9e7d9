' Hosts a media browser control in a WPF window so the user can pick a media item, and exposes the
' chosen id as DialogResultMediaId. The constructors set the control up either from a database,
' station and user or from an in-memory media collection, then browse to a starting item. The
' ShowDialog overloads set IsModal before showing, while the Show overloads leave it False, so the
' Closing handler hides the window instead of closing it. Picking an item through the command or a
' double-click records its id and, only in modal use, sets DialogResult, which closes the window.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPublicData.Core
Imports Prism.Commands


Public Class MediaBrowserDialog
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Standard Notify raises a PropertyChanged event to let xaml Bindings know to update.
    ''' Use instead of RaisePropertyChanged as it does the null check for you.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Stays False until a ShowDialog overload runs, so a window opened with Show is treated as
    ''' non-modal.
    ''' </summary>
    Private _IsModal As Boolean
    'flag indicates whether the window is used modally or whether it is simply being used to show an instance if the media is available elsewhere and we just want to bring the instance to show. In non-modal usage, the window is hidden rather than closed when close button is clicked
    Public Property IsModal() As Boolean
        Get
            Return _IsModal
        End Get
        Set(ByVal value As Boolean)
            ' PropertyChanged is raised only when the value actually changes.
            If Not _IsModal.Equals(value) Then
                _IsModal = value
                NotifyPropertyChanged("IsModal")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Private so callers must use a constructor that sets up the browser control.
    ''' </summary>
    Private Sub New()

        MyBase.New()

        Me.InitializeComponent()

    End Sub


    Public Sub New(ByVal database As MyriadDatabaseBase, ByVal stationId As Integer, ByVal currentUser As MyriadUser, ByVal initialMediaId As Integer)

        MyBase.New()

        Me.InitializeComponent()

        MediaBrowserControl.MyriadDatabaseBasic = database
        MediaBrowserControl.StationId = stationId
        ' With no database, the station id itself stands in as the attributes station id.
        MediaBrowserControl.AttributesStationId = If(database IsNot Nothing, database.GetStationAttributesId(stationId), stationId)
        MediaBrowserControl.CurrentUser = currentUser


        ' A starting id is chosen only when none is given and permissions and a database exist.
        ' The start of the personal range is used unless preferences exist, which win. For
        ' example, with no initial id, a range start of 5000 and a last browsed id of 1234, the
        ' browser opens at 1234; without preferences it opens at 5000.
        If initialMediaId <= 0 AndAlso currentUser?.MyriadPermissions?.MediaItems IsNot Nothing AndAlso database IsNot Nothing Then

            Dim tempId As Integer = currentUser.MyriadPermissions.MediaItems.PersonalMediaRangeStartId
            If currentUser?.Preferences?.MediaItems IsNot Nothing Then
                tempId = currentUser.Preferences.MediaItems.LastBrowsedMediaId
            End If

            initialMediaId = tempId

        End If

        If MediaBrowserControl.ViewModel IsNot Nothing Then
            MediaBrowserControl.ViewModel.BrowseToId(initialMediaId)
        End If

    End Sub


    Public Sub New(ByVal database As MyriadDatabaseBase, ByVal stationId As Integer, ByVal currentUser As MyriadUser)
        Me.New(database, stationId, currentUser, 0)
    End Sub


    ''' <summary>
    ''' Browses a supplied collection with no database, using -1 as the station id; no current user
    ''' is set.
    ''' </summary>
    Public Sub New(ByVal mediaItems As GaldeLio.MyriadMediaEngineCore6.MediaItems)

        MyBase.New()

        Me.InitializeComponent()

        MediaBrowserControl.MyriadDatabaseBasic = Nothing
        MediaBrowserControl.StationId = -1
        MediaBrowserControl.ViewModel = New MediaBrowserViewModel(mediaItems, -1)

    End Sub


    ''' <summary>
    ''' Shadows rather than Overrides, so IsModal is set only when the call is made through a
    ''' MediaBrowserDialog reference.
    ''' </summary>
    Public Shadows Function ShowDialog() As Nullable(Of Boolean)

        Me.IsModal = True
        Return MyBase.ShowDialog

    End Function


    ''' <summary>
    ''' Browsing happens before MyBase.ShowDialog because that call blocks until the window closes.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal startId As Integer) As Nullable(Of Boolean)

        Me.IsModal = True

        If MediaBrowserControl.ViewModel IsNot Nothing Then
            MediaBrowserControl.ViewModel.BrowseToId(startId)
        End If

        ' and show the dialog
        Return MyBase.ShowDialog

    End Function


    Private _ReturnSelectedItemCommand As New DelegateCommand(Of MediaItemViewModel)(AddressOf ExecuteReturnSelectedItem)
    'return the currently selected item (derived from command)
    Public ReadOnly Property ReturnSelectedItemCommand() As DelegateCommand(Of MediaItemViewModel)
        Get
            Return _ReturnSelectedItemCommand
        End Get
    End Property
    Private Sub ExecuteReturnSelectedItem(ByVal item As MediaItemViewModel)

        ' A Nothing command parameter falls back to the view model's current selection.
        If item Is Nothing Then
            Me.DialogResultMediaId = MediaBrowserControl.ViewModel.SelectedMediaId
        Else
            Me.DialogResultMediaId = item.MediaId
        End If

        ' WPF accepts DialogResult only on a window shown with ShowDialog, and setting it closes
        ' the window; non-modal users can watch DialogResultMediaId instead.
        If Me.IsModal Then

            ' only hide dialog if it was shown by the ShowDialog method not Show
            Me.DialogResult = True

        End If

    End Sub


    Private _DialogResultMediaId As Integer
    Public Property DialogResultMediaId() As Integer
        Get
            Return _DialogResultMediaId
        End Get
        Private Set(ByVal value As Integer)
            If Not _DialogResultMediaId.Equals(value) Then
                _DialogResultMediaId = value
                NotifyPropertyChanged("DialogResultMediaId")
            End If
        End Set
    End Property


    Private Sub MediaBrowserDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Hiding instead of closing keeps this instance alive so it can be shown again.
        If Not Me.IsModal Then

            e.Cancel = True
            Me.Visibility = Visibility.Hidden

        End If

    End Sub


    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)


        ' The background hook needs the window handle, which exists once the source is
        ' initialized.
        If (TelerikMethods.Current.IsDarkTheme) Then

            BackgroundColourManager.HookWindowForBackground(Me)

        End If

    End Sub

    Private Sub MediaBrowserDialog_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

        ' WPF bindings format with en-US by default; this makes them follow the thread's current
        ' culture.
        Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        HelperWpf.RemoveWindowControlBoxes(Me)

    End Sub


    Private Sub MediaBrowserControl_MediaItemLeftDoubleClicked(ByVal item As MediaItemViewModel, ByVal e As EventArgs) Handles MediaBrowserControl.MediaItemLeftDoubleClicked

        ' A double-click takes the same path as the return command.
        ExecuteReturnSelectedItem(item)

    End Sub


    Private Sub MediaBrowserDialog_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub MediaBrowserControl_LostFocus(sender As Object, e As Windows.RoutedEventArgs) Handles MediaBrowserControl.LostFocus

    End Sub

    Private Sub MediaBrowserControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles MediaBrowserControl.GotFocus

    End Sub


    ''' <summary>
    ''' Async Sub returns to the caller at the first Await, so the window is visible before browsing
    ''' to the current selection completes.
    ''' </summary>
    Public Shadows Async Sub Show()

        MyBase.Show()
        If MediaBrowserControl.ViewModel IsNot Nothing Then
            Await MediaBrowserControl.ViewModel.BrowseToIdAsync(MediaBrowserControl.ViewModel.SelectedMediaId)
        End If

    End Sub


    ''' <summary>
    ''' Shows the window first, then browses to the given id asynchronously.
    ''' </summary>
    Public Shadows Async Sub Show(ByVal startId As Integer)

        MyBase.Show()

        If MediaBrowserControl.ViewModel IsNot Nothing Then
            Await MediaBrowserControl.ViewModel.BrowseToIdAsync(startId)
        End If

    End Sub


End Class
