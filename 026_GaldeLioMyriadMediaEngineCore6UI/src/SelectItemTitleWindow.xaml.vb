' Shows a modal dialog where the user picks one item title from a supplied list and returns the
' chosen name to the caller. The shared Show function prepares a parameters object and opens the
' window through the application dispatcher. It reads SelectedItemTitleName back from that same
' object after ShowDialog returns. Only the OK button sets DialogResult; Cancel clears the
' selection and closes, so Show then returns Nothing. The window must receive Parameters before it
' is shown, because the Cancel handler dereferences it.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.My.Resources
Imports Telerik.Windows.Controls

''' <summary>
''' Prompts the user to select an item title from a list.
''' </summary>
Partial Public Class SelectItemTitleWindow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Instantiates the item titles selector.
    ''' </summary>
    ''' <param name="itemTitleInfos">The item titles to choose from.</param>
    Public Sub New(itemTitleInfos As List(Of ItemTitleInfo))
        InitializeComponent()
        Me.ItemTitleInfos = itemTitleInfos
    End Sub

#Region "INotifyPropertyChanged support"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Public properties"

    Private _ItemTitleInfos As List(Of ItemTitleInfo)
    Public Property ItemTitleInfos As List(Of ItemTitleInfo)
        Get
            Return _ItemTitleInfos
        End Get
        Set(value As List(Of ItemTitleInfo))
            ' List.Equals compares references, so assigning another list with identical titles
            ' still raises PropertyChanged. The first assignment always raises it because the
            ' field starts as Nothing.
            If _ItemTitleInfos Is Nothing OrElse (Not _ItemTitleInfos.Equals(value)) Then
                _ItemTitleInfos = value
                NotifyPropertyChanged("ItemTitleInfos")
            End If
        End Set
    End Property

    Private _Parameters As SelectItemTitleParams
    Public Property Parameters As SelectItemTitleParams
        Get
            Return _Parameters
        End Get
        Set(value As SelectItemTitleParams)
            If _Parameters Is Nothing OrElse (Not _Parameters.Equals(value)) Then
                _Parameters = value
                NotifyPropertyChanged("Parameters")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shared between Show and the open window: Show fills in the prompt and title, and the
    ''' selection made in the dialog comes back through SelectedItemTitleName.
    ''' </summary>
    Public Class SelectItemTitleParams
        Implements INotifyPropertyChanged

        Public Sub New()
            PromptText = MediaResources.PleaseSelectTheItemTitleFromTheFollowingListColonText
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _SelectedItem As String
        Private _SelectedItemTitleName As String
        Public Property SelectedItemTitleName As String
            Get
                Return _SelectedItemTitleName
            End Get
            Set(value As String)
                ' If the current name is Nothing, any assignment notifies, including assigning
                ' Nothing again.
                If _SelectedItemTitleName Is Nothing OrElse (Not _SelectedItemTitleName.Equals(value)) Then
                    _SelectedItemTitleName = value
                    NotifyPropertyChanged("SelectedItemTitleName")
                End If
            End Set
        End Property

        Public DialogTitle As String
        Public Property AllowFreeText As Boolean
        Public Property PromptText As String

    End Class

    ''' <summary>
    ''' Presents the user with a modal window to select a item title.
    ''' </summary>
    Public Shared Function Show(centerOverElement As FrameworkElement, itemTitleInfos As List(Of ItemTitleInfo), Optional params As SelectItemTitleParams = Nothing) As String
        ___BRDebug.EnterMethod2(DebugMode.Trace, "")
        ' A missing list skips the dialog and returns Nothing, the same result a cancel gives.
        If itemTitleInfos Is Nothing Then ___BRDebug.ExitMethod2(DebugMode.Trace, "No ItemTitleInfos supplied") : Return Nothing
        If params Is Nothing Then params = New SelectItemTitleParams()
        ' An empty or Nothing prompt fails the > "" test and is left untouched. For example,
        ' "Title" becomes "Title:", while "Title: " is unchanged because the check runs on the
        ' trimmed text. The change is written into the caller's params object.
        If params.PromptText > "" AndAlso (Not params.PromptText.Trim.EndsWith(":", StringComparison.InvariantCultureIgnoreCase)) Then params.PromptText += ":"
        ' Dispatcher.Invoke blocks the calling thread until the lambda has run on the UI thread
        ' and the dialog has closed, then passes its Boolean back.
        Dim result = Application.Current.Dispatcher.Invoke(
            Function()
                'Guarantees that the window's `Loaded` etc. events get raised.
                Dim w As New SelectItemTitleWindow(itemTitleInfos)
                Dim success As Boolean = False
                Using New HelperWpf.WindowCenterer(w, centerOverElement)
                    If params.DialogTitle > "" Then w.Title = params.DialogTitle
                    w.Parameters = params
                    w.ShowDialog()
                    ' GetValueOrDefault turns a Nothing DialogResult into False, so only an OK
                    ' press counts as success.
                    If w.DialogResult.GetValueOrDefault Then success = True
                End Using
                w.Close()
                Return success
            End Function)
        If result Then
            ___BRDebug.ExitMethod2(DebugMode.Trace, $"SelectedItemTitleName:{params?.SelectedItemTitleName}")
            Return params.SelectedItemTitleName
        Else
            ___BRDebug.ExitMethod2(DebugMode.Trace, "None selected")
            Return Nothing
        End If
    End Function

#End Region

#Region "Private members"

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Without this, WPF formats bound values as en-US regardless of the user's culture.
        MyBase.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
        ' Reset so a caller reading params after a cancel sees no title. Close leaves DialogResult
        ' unset, so ShowDialog returns False.
        Me.Parameters.SelectedItemTitleName = Nothing
        Me.Close()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()
        ' On a window opened with ShowDialog, this assignment also closes it.
        Me.DialogResult = True
    End Sub

#End Region

#Region "Subs overridden in derived class"

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is applied only under a dark Telerik theme, once the window's native
        ' handle exists.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

#End Region

End Class
